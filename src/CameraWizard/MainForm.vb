' A camera-based learning and recognition wizard, built on the SentiSight engine. The constructor
' opens a camera device manager and configures the engine, then snapshots its settings into an
' Options object. It creates one controller per wizard page and shares the engine, the camera
' thread and the options among them. The user picks a camera, which starts the capture thread, and
' then steps through the holder background, holder, model background, model, save and recognition
' pages. The options dialog writes accepted settings back into the engine, and closing the form
' stops the camera thread.
Imports System.ComponentModel
Imports Neurotec.Samples.WizardPages
Imports Neurotec.Devices
Imports Neurotec.Samples.Controls
Imports Neurotec.Collections.ObjectModel
Imports Neurotec.Media
Imports Neurotec.SentiSight
Imports Neurotec.Gui

Public Partial Class MainForm
	Inherits Form
	''' <summary>
	''' The single engine shared by every page controller; models saved on the save page accumulate
	''' here and feed recognition.
	''' </summary>
	Private ReadOnly _engine As SEEngine
	''' <summary>
	''' The one capture thread all controllers read frames from; it is started by the camera page's
	''' Next button and stopped on form closing.
	''' </summary>
	Private ReadOnly _cameraThread As CameraThreadControler
	''' <summary>
	''' Its Devices collection is indexed by the camera list view's item positions, so both must
	''' keep the same order.
	''' </summary>
	Private _deviceManager As NDeviceManager
	' These fields store instances for each tab in the Wizard control
	Private _accumulateHolderBackgroundController As AccumulateBackground
	Private _accumulateModelBackgroundController As AccumulateBackground
	Private _learnHolderController As LearnHolder
	Private _learnModelController As LearnModel
	Private _recognizeController As Recognize
	''' <summary>
	''' Holds the values shown in the options dialog; the whole object is replaced when that dialog
	''' returns OK.
	''' </summary>
	Private _options As Options = Nothing

	Public Sub New()
		InitializeComponent()
		' The save page is filled once the wizard selects it; its Enter also comes on focus moves inside it.
		AddHandler wizardControl.Selected, Sub(sender, e) If e.TabPage Is wpSaveModel Then OnSaveModelEnter(sender, e)

		' Only camera devices are enumerated, and AutoPlug lets the device list follow cameras
		' being connected or removed.
		_deviceManager = New NDeviceManager() With {.DeviceTypes = NDeviceType.Camera, .AutoPlug = True}
		_deviceManager.Initialize()
		_cameraThread = New CameraThreadControler()

		'Initialize Options
		_options = New Options()

		'Initialize SentiSightEngine
		_engine = New SEEngine()
		' These engine settings are applied before InitializeWizard so the options snapshot
		' reports them, giving UseAdaptiveSeparation True and LowSpeedMode False.
		_engine.Separation.UseAdaptiveAlg = True
		_engine.Recognition.Speed = SERecSpeed.High
		InitializeWizard(_engine)
	End Sub

	Private Sub InitializeWizard(ByVal engine As SEEngine)
		' Fills the options from the engine's current values so the dialog first shows what the
		' engine actually uses, then builds the page controllers around the shared engine and
		' camera thread.
		_options.FramesToLearnHolder = 50
		_options.FramesToLearnModel = 50
		_options.SecondsToLearnHolder = 10
		_options.SecondsToLearnModel = 10
		_options.SimilarityThreshold = engine.Recognition.Threshold
		_options.UseTimerCountdown = True
		_options.UseAdaptiveSeparation = engine.Separation.UseAdaptiveAlg
		_options.UseEnhancedMask = _engine.Learning.EnhanceMask
		_options.UseTracking = _engine.Recognition.UseTracking
		_options.LowSpeedMode = IIf(_engine.Recognition.Speed = SERecSpeed.Low, True, False)
		_options.LearningFeatureType = _engine.Learning.FeatureType
		_options.LearningShapeScalingLevel = _engine.Learning.ShapeScalingLevel
		_options.LearningImageRescaleFactor = _engine.Learning.ImageRescaleFactor
		_options.RecognitionFeatureType = _engine.Recognition.FeatureType
		_options.ThreadCount = _engine.NumberOfThreads
		_options.RecognitionShapeScalingLevel = _engine.Recognition.ShapeScalingLevel
		_options.RecognitionImageRescaleFactor = _engine.Recognition.ImageRescaleFactor
		_options.TrackingRecognitionPeriod = 100
		_options.RecognitationUseColorInformation = _engine.Recognition.UseColorInformation
		_options.LearningUseColorInformation = _engine.Learning.UseColorInformation

		' Initialize subcomponents of the wizard control
		_accumulateHolderBackgroundController = New AccumulateBackground(Me.wizardControl, wpLearnHolderBackground, engine, _cameraThread, "")
		_accumulateHolderBackgroundController.BackgroundView = bvHolderBackground
		_learnHolderController = New LearnHolder(wizardControl, wpLearnHolder, engine, _cameraThread, _options, "wpLearnModelInstructions")
		_learnHolderController.HolderView = bvHolderView
		_learnHolderController.RawHolderView = bvRawHolderView
		_learnHolderController.StatusText = lblHolderRemaining

		_accumulateModelBackgroundController = New AccumulateBackground(Me.wizardControl, wpLearnModelBackground, engine, _cameraThread, "wpLearnModel")
		_accumulateModelBackgroundController.BackgroundView = bvModelBackground
		_learnModelController = New LearnModel(wizardControl, wpLearnModel, engine, _cameraThread, _options, "wpSaveModel")
		_learnModelController.ModelView = bvModelView
		_learnModelController.RawModelView = bvRawModelView
		_learnModelController.StatusText = lblModelRemaining

		' Recognition gets the same options object and camera thread, so it runs on the frames and
		' settings the learning pages used.
		_recognizeController = New Recognize(wizardControl, wpRecognition, _cameraThread, engine, _options)
		_recognizeController.RecognitionView = bvRecognition
		_recognizeController.LogControl = textBoxRecognitionLog
	End Sub


	Private Sub listViewCameras_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listViewCameras.SelectedIndexChanged
		' With no selection, Next is disabled so the wizard cannot proceed without a camera.
		If listViewCameras.SelectedItems.Count > 0 Then

			Try
				' The selected index maps straight into Devices, which relies on the list having
				' been filled in device order by wpSelectCamera_Enter.
				_cameraThread.Camera = TryCast(_deviceManager.Devices(listViewCameras.SelectedIndices(0)), NCamera)

				If _cameraThread.Camera IsNot Nothing Then
					Dim format As NVideoFormat = TryCast(_cameraThread.Camera.GetCurrentFormat(), NVideoFormat)
					' Returning here leaves the Next button in whatever state it already had.
					If format Is Nothing Then
						MessageBox.Show("Camera format is not available ...", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
						Return
					End If
					' Tracking is sized from the camera's current frame format; for example, a
					' 640x480 format with a 1:1 pixel aspect ratio passes Size(640, 480), 1 and 1.
					_engine.Recognition.SetTrackingImageSize(New Size(CInt(format.Width), CInt(format.Height)), CSng(format.PixelAspectRatio.Numerator), CSng(format.PixelAspectRatio.Denominator), True)
					btnSelectCameraNext.Enabled = True
				Else
					MessageBox.Show("No camera selected ...", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If

			Catch ex As Exception
				MessageBox.Show(ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try

		Else
			btnSelectCameraNext.Enabled = False
		End If
	End Sub


	Private Sub wpSelectCamera_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles wpSelectCamera.Enter
		' The list is rebuilt each time the page is entered, which keeps it in step with the
		' current device list; with no devices the wizard jumps to the not-found page instead.
		If _deviceManager.Devices.Count > 0 Then
			listViewCameras.Clear()
			For Each camera As NCamera In _deviceManager.Devices
				listViewCameras.Items.Add(camera.ToString())
			Next camera
		Else
			wizardControl.SelectTab("wpCameraNotFound")
		End If
	End Sub

	Private Sub btnSelectCameraNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectCameraNext.Click
		' If Start throws, the error is shown and the wizard stays on the camera page.
		Try
			_cameraThread.Start()
			wizardControl.SelectTab("wpLearnHolderBackground")
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub btnHolderInstructionsNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHolderInstructionsNext.Click
		' Go to holder learning process
		wizardControl.SelectTab("wpLearnHolder")
	End Sub

	Private Sub exitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exitToolStripMenuItem.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Only an OK result copies every option back into the engine; cancelling leaves both the
	''' engine and _options untouched.
	''' </summary>
	Private Sub optionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles optionsToolStripMenuItem.Click
		Dim optionsWindow As New OptionsForm(_options)
		Dim result As DialogResult = optionsWindow.ShowDialog(Me)
		If result = DialogResult.OK Then
			_options = optionsWindow.Options
			' Store new settings to SEEngine
			_engine.Learning.EnhanceMask = _options.UseEnhancedMask
			_engine.Learning.FeatureType = _options.LearningFeatureType
			_engine.Learning.ShapeScalingLevel = _options.LearningShapeScalingLevel
			_engine.Learning.ImageRescaleFactor = _options.LearningImageRescaleFactor
			_engine.Learning.UseColorInformation = _options.LearningUseColorInformation
			_engine.Separation.UseAdaptiveAlg = _options.UseAdaptiveSeparation
			_engine.Recognition.UseTracking = _options.UseTracking
			_engine.Recognition.Threshold = _options.SimilarityThreshold
			_engine.Recognition.FeatureType = _options.RecognitionFeatureType
			_engine.Recognition.ShapeScalingLevel = _options.RecognitionShapeScalingLevel
			_engine.Recognition.ImageRescaleFactor = _options.RecognitionImageRescaleFactor
			_engine.Recognition.UseColorInformation = _options.RecognitationUseColorInformation
			_engine.Recognition.TrackingRecognitionPeriod = _options.TrackingRecognitionPeriod
			_engine.NumberOfThreads = _options.ThreadCount
			' The boolean maps onto the two speeds, matching how LowSpeedMode was derived from the
			' engine at startup.
			If _options.LowSpeedMode = True Then
				_engine.Recognition.Speed = SERecSpeed.Low
			Else
				_engine.Recognition.Speed = SERecSpeed.High
			End If
		End If
	End Sub


	Private Sub btnLearnModelNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLearnModelNext.Click
		wizardControl.SelectTab("wpLearnModelBackground")
	End Sub

	''' <summary>
	''' Lists the saved model ids and appends a placeholder for the model about to be saved; the
	''' default name counts existing models, so with two saved it proposes "Model 3".
	''' </summary>
	Private Sub OnSaveModelEnter(ByVal sender As Object, ByVal e As EventArgs)
		lvModels.Items.Clear()
		textBoxModelName.Text = String.Format("Model {0}", _engine.Recognition.GetModelIds().Length + 1)
		' Add all trained models to list view
		For Each id As Object In _engine.Recognition.GetModelIds()
			Dim idString As String = CStr(id)
			lvModels.Items.Add(idString)
		Next id
		' Add new model name
		lvModels.Items.Add(textBoxModelName.Text)
	End Sub

	''' <summary>
	''' Blank or whitespace-only text falls back to the same count-based default as
	''' OnSaveModelEnter; otherwise the trimmed text is used.
	''' </summary>
	Private ReadOnly Property NewModelName() As String
		Get
			If textBoxModelName.Text.Trim() = String.Empty Then
				Return String.Format("Model {0}", _engine.Recognition.GetModelIds().Length + 1)
			Else
				Return textBoxModelName.Text.Trim()
			End If
		End Get
	End Property

	'''<summary>The method saves model to SEEngine.</summary>
	Private Function SaveModel() As Boolean
		Try
			' The name comes from the text box, not the list view, so renaming with buttonSetName
			' only changes what is displayed.
			_engine.Recognition.AddModel(_learnModelController.Model, NewModelName)

			' After model is saved, destroy it
			_learnModelController.Model = Nothing
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Error")
			Return False
		End Try

		Return True
	End Function

	Private Sub OnSaveModelNextClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveModelNext.Click
		If SaveModel() = True Then
			wizardControl.SelectTab("wpRecognition")
		End If
	End Sub

	''' <summary>
	''' Saving first and then returning to the model instructions lets several models be learned in
	''' a row before recognition.
	''' </summary>
	Private Sub btnLearnMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLearnMore.Click
		If SaveModel() = True Then
			wizardControl.SelectTab("wpLearnModelInstructions")
		End If
	End Sub

	Private Sub btnRecognitionLearnMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRecognitionLearnMore.Click
		' Push to learn new model instruction page
		wizardControl.SelectTab("wpLearnModelInstructions")
	End Sub

	''' <summary>
	''' Stopping the capture thread here keeps it from delivering frames after the form is gone.
	''' </summary>
	Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
		_cameraThread.[Stop]()
	End Sub

	Private Sub btnLearnBackgroundNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLearnBackgroundNext.Click
		wizardControl.SelectTab("wpLearnHolderInstructions")
	End Sub


	''' <summary>
	''' The last list item is always the placeholder appended by OnSaveModelEnter, so this renames
	''' the pending model's entry.
	''' </summary>
	Private Sub buttonSetName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSetName.Click
		' Change last items name
		lvModels.Items(lvModels.Items.Count - 1).Text = textBoxModelName.Text
	End Sub

	Private Sub aboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles aboutToolStripMenuItem.Click
		Neurotec.Gui.AboutBox.Show()
	End Sub

End Class
