' Implements the main window of a SentiSight sample that teaches an object-recognition engine
' models from marked images and recognizes them in image files, directories, video files or live
' camera frames. Task buttons record the requested task in _nextTaskId, close the current task
' through FinishTask, obtain an ImageLoader through CreateNewImageLoader and then start a
' LearnTask or RecognizeTask in SwitchTask. ActiveImageChange is the single path that shows a
' frame, hands it to the task and refreshes the status bar. Camera capture ends in
' OnStoppedCapturing, which resumes the pending task with the captured loader. The checked list in
' the models toolstrip mirrors the Database and is rebuilt whenever the database raises
' OnDatabaseChanged.
Imports Neurotec.Devices
Imports Neurotec.Images
Imports Neurotec.SentiSight
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Source
Imports Neurotec.Samples.Tasks
Imports Neurotec.Samples.Forms

Namespace Forms
	Partial Public Class MainForm
		Inherits Form

		#Region "Private types"

		''' <summary>
		''' Image sources, declared in the same order as the source combo box. CreateNewImageLoader
		''' and SetNavigationButtons compare the combo's SelectedIndex directly with these values.
		''' </summary>
		Private Enum DataSource
			ImageFile
			Directory
			VideoFile
			Camera
		End Enum

		''' <summary>
		''' The task a button requested. SetImage and OnStoppedCapturing read it after the task
		''' itself has been replaced.
		''' </summary>
		Private Enum TaskId
			[Learn]
			Recognize
			RecognizeLive
		End Enum

		#End Region

		#Region "Private constants and methods"

		''' <summary>
		''' Replaced in the constructor by the designer's form Text, so this initial value is never
		''' shown.
		''' </summary>
		Private ReadOnly _sampleTitle As String = "SentiSight Technology Sample"

		#End Region

		#Region "Private fields"

		Private ReadOnly _cameraManager As NDeviceManager
		Private ReadOnly _cameraThread As CameraThread
		Private ReadOnly _engine As SEEngine
		Private ReadOnly _database As Database
		Private ReadOnly _panTool As PanTool
		Private ReadOnly _drawSelectionTool As DrawSelectionTool
		Private ReadOnly _transformTool As TransformTool
		Private ReadOnly _optionsFileName As String

		#End Region

		''' <summary>
		''' Combo box entries, added in array order. Index 0 must stay ImageFile and so on, because
		''' a combo index is read back as a DataSource value; reordering this array alone would make
		''' the sources mismatch.
		''' </summary>
		Private Shared ReadOnly VideoDataSources As KeyValuePair(Of DataSource, String)() = New KeyValuePair(Of DataSource, String)() {New KeyValuePair(Of DataSource, String)(DataSource.ImageFile, "Image file"), New KeyValuePair(Of DataSource, String)(DataSource.Directory, "Directory"), New KeyValuePair(Of DataSource, String)(DataSource.VideoFile, "Video file"), New KeyValuePair(Of DataSource, String)(DataSource.Camera, "Camera")}

		#Region "Private variables"

		Private _imageLoader As ImageLoader
		Private _task As Task
		''' <summary>
		''' Set before the capture or loader starts, so later callbacks know which task to run.
		''' </summary>
		Private _nextTaskId As TaskId
		''' <summary>
		''' Zero-based index of the shown image; ActiveImageChange clamps it to the loader's range.
		''' </summary>
		Private _activeImage As Integer

		#End Region

		Public Sub New()
			MyBase.New()

			InitializeComponent()
			' The window title from the designer becomes the base that task names are appended to.
			Me._sampleTitle = Text
			toolStripStatusLabel1.Text = String.Empty

			_drawSelectionTool = New DrawSelectionTool(objectSelectionBox1)
			_panTool = New PanTool(objectSelectionBox1)
			_transformTool = New TransformTool(objectSelectionBox1)
			objectSelectionBox1.Tool = _panTool

			' If the per-user data directory cannot be resolved, the options file is looked up by
			' name alone, relative to the working directory.
			Try
				_optionsFileName = System.IO.Path.Combine(Utils.GetUserLocalDataDir("SentiSightSample"), "SentiSightSampleCS.cfg")
			Catch
				_optionsFileName = "SentiSightSampleCS.cfg"
			End Try

			' Options must be loaded before SetValues copies them into the engine.
			Options.Load(_optionsFileName)


			_engine = New SEEngine()

			SetValues()

			_cameraManager = New NDeviceManager()
			_cameraManager.DeviceTypes = NDeviceType.Camera
			' AutoPlug lets the manager follow cameras connected or removed while the program
			' runs, so SelectCamera sees the current device list.
			_cameraManager.AutoPlug = True
			_cameraManager.Initialize()

			_cameraThread = New CameraThread()
			AddHandler _cameraThread.OnImageCaptured, AddressOf SetImage
			AddHandler _cameraThread.OnStoppedCapturing, AddressOf OnStoppedCapturing
			_database = New Database()
			' The handler is attached before Load so the database's own change events keep the
			' model list in step.
			AddHandler _database.OnDatabaseChanged, AddressOf DatabaseChanged
			_database.Load()

			comboBoxImageSource.BeginUpdate()
			Dim videoDataSource As KeyValuePair(Of MainForm.DataSource, String)
			For Each videoDataSource In VideoDataSources
				comboBoxImageSource.Items.Add(videoDataSource.Value)
			Next
			' Selecting index 0 makes "Image file" the default source.
			comboBoxImageSource.SelectedIndex = 0
			comboBoxImageSource.EndUpdate()

			Dim modelList As New CheckedListBox()
			modelList.AllowDrop = False
			modelList.CheckOnClick = True

			' Each check or uncheck, including those made by code with SetItemChecked, reaches
			' OnModelChecked and is written to the database.
			AddHandler modelList.ItemCheck, AddressOf OnModelChecked

			modelList.MinimumSize = New Size(100, toolStripModels.Height)
			modelList.Text = "Database"

			' The list is hosted in the toolstrip; GetModelCheckList and the resize handler expect
			' it to be toolStripModels.Items(0).
			Dim host As New ToolStripControlHost(modelList)
			toolStripModels.Items.Add(host)

			' Fills the list from the loaded database now that the hosted list exists.
			DatabaseChanged(_database)
		End Sub

		''' <summary>
		''' Copies every learning and recognition setting from Options.Instance into the engine. The
		''' options dialog receives the same engine.
		''' </summary>
		Private Sub SetValues()
			_engine.Recognition.Threshold = Convert.ToDouble(Options.Instance.MatchingThreshold)

			_engine.Recognition.TransformType = Options.Instance.TransformType
			_engine.Recognition.Speed = Options.Instance.RecSpeed

			_engine.Learning.EnhanceMask = Options.Instance.EnhanceMask
			_engine.Learning.GeneralizationThreshold = Convert.ToDouble(Options.Instance.GeneralizationThreshold)
			_engine.Learning.Mode = Options.Instance.LearningMode
			_engine.Learning.FeatureType = Options.Instance.LearningFeatureType
			_engine.Learning.ShapeScalingLevel = Options.Instance.LearningShapeScalingLevel
			_engine.Learning.ImageRescaleFactor = Options.Instance.LearningImageRescaleFactor
			_engine.Learning.UseColorInformation = Options.Instance.LearningUseColorInformation

			_engine.Recognition.UseTracking = Options.Instance.UseTracking
			_engine.Recognition.FeatureType = Options.Instance.RecognitionFeatureType
			_engine.Recognition.ShapeScalingLevel = Options.Instance.RecognitionShapeScalingLevel
			_engine.Recognition.ImageRescaleFactor = Options.Instance.RecognitionImageRescaleFactor
			_engine.Recognition.TrackingRecognitionPeriod = Options.Instance.TrackingRecognitionPeriod
			_engine.Recognition.UseColorInformation = Options.Instance.RecognitionUseColorInformation

			_engine.NumberOfThreads = Options.Instance.NumberOfThreads
		End Sub

		''' <summary>
		''' Runs when camera capture stops. The previous loader is dropped and the current task is
		''' closed without a prompt. The loader passed in, which may be Nothing, becomes the source
		''' for the task stored in _nextTaskId; with Nothing, no task is started.
		''' </summary>
		Private Sub OnStoppedCapturing(loader As ImageLoader)
			If _imageLoader IsNot Nothing Then
				Me._imageLoader.Dispose()
			End If
			FinishTask(False)
			_imageLoader = loader
			If _imageLoader IsNot Nothing Then
				SwitchTask(_nextTaskId)
			End If
			optionsToolStripMenuItem.Enabled = True
			panelStopCapturing.Hide()
			SetNavigationControlsEnabled(True)
		End Sub

		''' <summary>
		''' ItemCheck fires before the list applies the change, so e.NewValue is the state being
		''' set; Indeterminate counts as checked. Selections are cleared and the current image is
		''' reprocessed, so results reflect the new set of models.
		''' </summary>
		Private Sub OnModelChecked(sender As Object, e As ItemCheckEventArgs)
			Try
				_database.SetRecordChecked(e.Index, e.NewValue <> CheckState.Unchecked)
				objectSelectionBox1.SetObjectSelections(Nothing)
				ActiveImageChange(_activeImage)
			Catch ex As Exception
				MessageBox.Show(ex.Message)
			End Try
		End Sub

		''' <summary>
		''' Starts with an empty selection collection so the box has something to draw before any
		''' task runs.
		''' </summary>
		Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
			Dim objectSelections As New ObjectSelections()
			objectSelectionBox1.SetObjectSelections(objectSelections)

		End Sub

		''' <summary>
		''' Needs _imageLoader to be set, because both branches read its ImageCount. RecognizeLive
		''' has no case here; the live button builds its own task. A RecognizeTask follows database
		''' check changes until FinishTask detaches it.
		''' </summary>
		Private Sub SwitchTask(newTaskId As TaskId)
			Select Case newTaskId
				Case TaskId.[Learn]
					_task = New LearnTask(_engine, _imageLoader.ImageCount, _database)
					ImageLoaderChanged()
					SetToolControlsEnabled(True)
					SwitchTool(_drawSelectionTool)
				Case TaskId.Recognize
					SetNavigationControlsEnabled(True)
					_task = New RecognizeTask(_engine, _imageLoader.ImageCount, _database)
					AddHandler _database.OnCheckedChanged, AddressOf _task.OnCheckedChanged
					ImageLoaderChanged()
					Text = String.Format("{0} - Recognize", _sampleTitle)
			End Select
		End Sub

		''' <summary>
		''' Returns True only when at least one camera exists and the user confirms a choice, which
		''' is then assigned to the capture thread.
		''' </summary>
		Private Function SelectCamera() As Boolean
			If _cameraManager.Devices.Count < 1 Then
				MessageBox.Show("No cameras found!")
				Return False
			End If
			Dim cameraForm As New SelectCameraForm(_cameraManager)
			If cameraForm.ShowDialog(Me) = DialogResult.OK Then
				_cameraThread.Camera = cameraForm.SelectedCamera
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Starts recording camera output for a later task. If the thread fails to start writing,
		''' the camera chosen in SelectCamera is stopped again.
		''' </summary>
		Private Function CaptureVideo() As Boolean
			If SelectCamera() Then
				If _cameraThread.StartWriteOutput(Me) Then
					panelStopCapturing.Show()
					Return True
				Else
					_cameraThread.Camera.StopCapturing()
				End If
			End If
			Return False
		End Function

		Private Delegate Sub SetImageCallback(image As NImage)

		''' <summary>
		''' Called from the capture thread, so it re-enters itself on the UI thread through Invoke.
		''' It takes ownership of the frame: the frame is converted to a new bitmap for display and
		''' then disposed, and the bitmap shown before it is disposed only after the new one is set.
		''' </summary>
		Private Sub SetImage(image As NImage)
			If InvokeRequired Then
				Dim setImageCb As New SetImageCallback(AddressOf SetImage)
				Me.Invoke(setImageCb, New Object() {image})
			Else
				Dim oldImage As Bitmap = objectSelectionBox1.GetImage()
				objectSelectionBox1.SetImage(image.ToBitmap())
				' In live mode each frame replaces the task's single image at index 0. The
				' tracking size is set from the frame before recognition, so frames of different
				' sizes are handled.
				If _nextTaskId = TaskId.RecognizeLive Then
					_task.ClearObjectSelections()
					_engine.Recognition.SetTrackingImageSize(New Size(CInt(image.Width), CInt(image.Height)), image.HorzResolution, image.VertResolution, image.ResolutionIsAspectRatio)
					_task.SetCurrentImage(0, image)
					objectSelectionBox1.SetObjectSelections(_task.ObjectSelections)
				End If

				Refresh()
				If oldImage IsNot Nothing Then
					oldImage.Dispose()
				End If
				image.Dispose()
			End If
		End Sub

		''' <summary>
		''' Rebuilds the list from scratch: one item per database record, showing its template id
		''' and checked state. For a database of 3 records, indexes 0 to 2 are added in order, so
		''' list index i always matches record i.
		''' </summary>
		Private Sub DatabaseChanged(db As Database)
			Try
				Dim modelList As CheckedListBox = GetModelCheckList()
				modelList.Items.Clear()
				Dim i As Integer = 0
				Do While i <= db.Count - 1
					modelList.Items.Add(db.GetTemplateId(i))
					modelList.SetItemChecked(i, db.GetCheked(i))
					i += 1
				Loop
			Catch ex As Exception
				MessageBox.Show(ex.Message)
			End Try
		End Sub

		''' <summary>
		''' Returns Nothing if the hosted control is not a CheckedListBox, but DirectCast throws if
		''' the first toolstrip item is not a control host.
		''' </summary>
		Private Function GetModelCheckList() As CheckedListBox
			Dim modelListObj As ToolStripItem = toolStripModels.Items(0)
			Dim modelHost As ToolStripControlHost = DirectCast(modelListObj, ToolStripControlHost)
			Return TryCast(modelHost.Control, CheckedListBox)
		End Function

		Private Sub removeFromDatabaseMenuItem_Click(sender As Object, e As EventArgs) Handles removeFromDatabaseMenuItem.Click
			Try
				Dim modelList As CheckedListBox = GetModelCheckList()

				' The list index is used as the database index, which holds because
				' DatabaseChanged adds records in database order.
				Dim index As Integer = modelList.SelectedIndex
				If index >= 0 Then
					Dim result As DialogResult = MessageBox.Show("Do you want to remove selected model from the database?", "Remove model", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
					If DialogResult.Yes = result Then
						' A checked model is unchecked in the list and the database before
						' removal, so the checked state is cleared before the record goes away.
						If modelList.GetItemChecked(index) Then
							modelList.SetItemChecked(index, False)
							_database.SetChecked(index, False)
						End If

						_database.RemoveAt(index)
					End If
				Else
					MessageBox.Show("Please select a model from database", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message)
			End Try
		End Sub

		Private Sub clearDatabaseMenuItem_Click(sender As Object, e As EventArgs) Handles clearDatabaseMenuItem.Click
			Try
				Dim modelList As CheckedListBox = GetModelCheckList()
				' The dialog defaults to No, so pressing Enter does not clear the database.
				If _database.Count > 0 Then
					Dim result As DialogResult = MessageBox.Show("Do you want to remove all models from the database?", "Clear database", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
					If DialogResult.Yes = result Then
						Dim lenght As Integer = modelList.Items.Count
						Dim i As Integer = 0
						' Every checked entry is unchecked in both the list and the database
						' before Clear. For example, with 4 models where models 1 and 3 are
						' checked, only those two are reset.
						Do While i <= lenght - 1
							If modelList.GetItemChecked(i) Then
								modelList.SetItemChecked(i, False)
								_database.SetChecked(i, False)
							End If
							i += 1
						Loop
						_database.Clear()
					End If
				Else
					MessageBox.Show("There are no models in the database.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message)
			End Try
		End Sub

		''' <summary>
		''' Keeps the hosted list as tall as the toolstrip while keeping its current width. Any
		''' failure is ignored so resizing never shows an error.
		''' </summary>
		Private Sub MainFrom_Resize(sender As Object, e As EventArgs) Handles Me.Resize
			Try
				Dim modelListObj As ToolStripItem = toolStripModels.Items(0)
				Dim modelHost As ToolStripControlHost = DirectCast(modelListObj, ToolStripControlHost)
				Dim modelList As CheckedListBox = DirectCast(modelHost.Control, CheckedListBox)
				modelList.MinimumSize = New Size(modelList.Width, toolStripModels.Height)
			Catch
			End Try

		End Sub


		Private Sub optionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles optionsToolStripMenuItem.Click
			Dim optionsForm As New OptionsForm(_engine)
			optionsForm.ShowDialog()
		End Sub

		Private Sub exitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles exitToolStripMenuItem.Click
			Me.Close()
		End Sub

		''' <summary>
		''' Used to lock the task, tool, model, frame and help strips during capture and unlock them
		''' afterwards.
		''' </summary>
		Private Sub SetNavigationControlsEnabled(value As Boolean)
			toolStripTasks.Enabled = value
			toolStripTools.Enabled = value
			toolStripModels.Enabled = value
			toolStripFrameControl.Enabled = value
			toolStripHelpBox.Enabled = value
		End Sub

		Private Sub SetToolControlsEnabled(value As Boolean)
			panToolToolStripMenuItem.Enabled = value
			transformToolToolStripMenuItem.Enabled = value
			createEditShapeToolToolStripMenuItem.Enabled = value

			toolStripButtonPan.Enabled = value
			toolStripButtonTransform.Enabled = value
			toolStripButtonCreateEdit.Enabled = value
		End Sub

		''' <summary>
		''' Stops the capture thread from the UI side. The thread then reports OnStoppedCapturing,
		''' which decides whether a task follows.
		''' </summary>
		Private Sub StopCapturing()
			_cameraThread.[Stop](False)
			panelStopCapturing.Hide()
			SetNavigationControlsEnabled(True)
			optionsToolStripMenuItem.Enabled = True
		End Sub

		Private Sub btnStopCapturing_Click(sender As Object, e As EventArgs) Handles btnStopCapturing.Click
			Me.StopCapturing()
		End Sub

		''' <summary>
		''' The Space key acts like the stop button.
		''' </summary>
		Private Sub MainFrom_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
			Select Case e.KeyCode
				Case Keys.Space
					Me.StopCapturing()
			End Select
		End Sub

		''' <summary>
		''' _nextTaskId is set before FinishTask, so SetImage treats incoming frames as live frames.
		''' If the user cancels closing the current task, nothing else happens. The task is built
		''' for a single image because each frame is fed as image 0.
		''' </summary>
		Private Sub toolStripButtonLive_Click(sender As Object, e As EventArgs) Handles toolStripButtonLive.Click, liveRecognitionToolStripMenuItem.Click
			_nextTaskId = TaskId.RecognizeLive
			If Not FinishTask(True) Then
				Return
			End If
			ImageLoaderChanged()

			If SelectCamera() Then
				If _cameraThread.Start(False) Then
					_task = New RecognizeTask(_engine, 1, _database)
					AddHandler _database.OnCheckedChanged, AddressOf _task.OnCheckedChanged
					optionsToolStripMenuItem.Enabled = False
					SetNavigationControlsEnabled(False)
					objectSelectionBox1.Task = _task
					panelStopCapturing.Show()
					Text = String.Format("{0} - Live Recognition", _sampleTitle)
				Else
					_cameraThread.Camera.StopCapturing()
				End If
			End If
		End Sub

		Private Sub toolStripButtonLearn_Click(sender As Object, e As EventArgs) Handles toolStripButtonLearn.Click, learnToolStripMenuItem.Click
			_nextTaskId = TaskId.[Learn]
			If CreateNewImageLoader() Then
				SwitchTask(TaskId.[Learn])
			End If
		End Sub

		''' <summary>
		''' Keeps the toolbar buttons and menu items consistent with the active tool. Each check
		''' state follows the runtime type of newTool, so each of the three known tools checks
		''' exactly its own pair.
		''' </summary>
		Private Sub SwitchTool(newTool As Tool)
			objectSelectionBox1.Tool = newTool
			If TypeOf newTool Is PanTool Then
				toolStripButtonPan.Checked = True
				panToolToolStripMenuItem.Checked = True
			Else
				toolStripButtonPan.Checked = False
				panToolToolStripMenuItem.Checked = False
			End If
			If TypeOf newTool Is TransformTool Then
				toolStripButtonTransform.Checked = True
				transformToolToolStripMenuItem.Checked = True
			Else
				toolStripButtonTransform.Checked = False
				transformToolToolStripMenuItem.Checked = False
			End If
			If TypeOf newTool Is DrawSelectionTool Then
				toolStripButtonCreateEdit.Checked = True
				createEditShapeToolToolStripMenuItem.Checked = True
			Else
				toolStripButtonCreateEdit.Checked = False
				createEditShapeToolToolStripMenuItem.Checked = False
			End If
		End Sub

		''' <summary>
		''' Closes the current task and resets the view. A RecognizeTask is detached from database
		''' events and the engine's models are dropped before the task's OnClose runs. When
		''' canCancel is True and OnClose returns False, the method returns False and leaves the
		''' task, the loader and the view untouched, so callers must abort. On success, the task and
		''' the loader are disposed and set to Nothing.
		''' </summary>
		Private Function FinishTask(canCancel As Boolean) As Boolean
			If _task IsNot Nothing Then
				If TypeOf _task Is RecognizeTask Then
					RemoveHandler _database.OnCheckedChanged, AddressOf _task.OnCheckedChanged
					_engine.Recognition.RemoveAllModels()
				End If
				Dim quality As String = Nothing
				If Not _task.OnClose(Me, canCancel, quality) Then
					' A refused close still shows the learning quality of the last frame, if the
					' task reported one.
					If TypeOf _task Is LearnTask AndAlso quality IsNot Nothing Then
						tsLabelQuality.Text = String.Format("Last frame quality: {0}", quality)
					Else
						tsLabelQuality.Text = String.Empty
					End If
					Return False
				Else
					tsLabelQuality.Text = String.Empty
				End If
				_task.Dispose()
				_task = Nothing
			End If
			playTimer.[Stop]()
			SetToolControlsEnabled(False)
			SwitchTool(_panTool)
			Text = _sampleTitle
			objectSelectionBox1.Clear()
			toolStripStatusLabel1.Text = String.Empty
			toolStripNudFrameNumber.Enabled = False
			panelStopCapturing.Hide()
			' The loader is owned by the form and released here, so after FinishTask no images are
			' loaded.
			If _imageLoader IsNot Nothing Then
				_imageLoader.Dispose()
			End If
			_imageLoader = Nothing
			objectSelectionBox1.Focus()
			Return True
		End Function

		''' <summary>
		''' Requires a task and a non-empty loader; otherwise the view is cleared and shows "No
		''' images loaded". Out-of-range indexes are clamped: with 10 images, -3 becomes 0 and 12
		''' becomes 9.
		''' </summary>
		Private Sub ActiveImageChange(activeImage As Integer)
			If _task IsNot Nothing AndAlso _imageLoader IsNot Nothing AndAlso _imageLoader.ImageCount > 0 Then
				If activeImage < 0 Then
					activeImage = 0
				ElseIf activeImage >= _imageLoader.ImageCount Then
					activeImage = _imageLoader.ImageCount - 1
				End If

				' A frame that fails to load returns Nothing. Playback is then stopped so the
				' timer does not keep reporting errors.
				Dim image As NImage = _imageLoader.GetImage(activeImage)
				objectSelectionBox1.SetData(image)
				If image IsNot Nothing Then
					Dim quality As String = Nothing
					' Tracking size and resolution are set from this frame before the task
					' processes it.
					_engine.Recognition.SetTrackingImageSize(New Size(CInt(image.Width), CInt(image.Height)), image.HorzResolution, image.VertResolution, image.ResolutionIsAspectRatio)
					_task.SetCurrentImage(activeImage, image, quality)
					If TypeOf _task Is LearnTask AndAlso quality IsNot Nothing Then
						tsLabelQuality.Text = String.Format("Last frame quality: {0}", quality)
					Else
						tsLabelQuality.Text = String.Empty
					End If
					Dim objectSelections As ObjectSelections = _task.ObjectSelections
					objectSelectionBox1.SetObjectSelections(objectSelections)
					objectSelectionBox1.Task = _task
					' The status text for this frame is set here and reused below as part of the
					' full description.
					If objectSelections IsNot Nothing AndAlso objectSelections.Count > 0 Then
						Dim message As String = String.Format("Found {0} object(s)", objectSelections.Count)
						toolStripStatusLabel1.Text = message
					Else
						toolStripStatusLabel1.Text = "No objects found"
						addToDatabaseMenuItem.Enabled = True
					End If
				Else
					playTimer.Stop()
					toolStripStatusLabel1.Text = "Error while loading frame."
					MessageBox.Show("Failed to load frame. Most likely the file was not found or format is invalid.")
					objectSelectionBox1.SetObjectSelections(Nothing)
					objectSelectionBox1.Task = Nothing
				End If
				_activeImage = activeImage
				' The display is one-based. For example, index 2 of 10 images shows "(3 / 10)"
				' followed by the message set above and the image description.
				Dim desc As String = String.Format("({0} / {1}) {2} {3}", activeImage + 1, _imageLoader.ImageCount, toolStripStatusLabel1.Text, _imageLoader.GetImageDescription(activeImage))
				toolStripStatusLabel1.Text = desc
				' Setting the number box raises its ValueChanged handler, which does nothing here
				' because _activeImage already equals the new index.
				toolStripNudFrameNumber.Value = activeImage + 1
			Else
				objectSelectionBox1.SetData(Nothing)
				objectSelectionBox1.SetObjectSelections(Nothing)
				objectSelectionBox1.Task = Nothing
				toolStripStatusLabel1.Text = "No images loaded"
			End If
			objectSelectionBox1.Invalidate()
		End Sub

		''' <summary>
		''' Resets the frame number box to the loader's range and shows the first image. The minimum
		''' is set to 0 first, so an empty loader gives a 0..0 range with the box left disabled;
		''' with 5 images the range becomes 1..5 and the value becomes 1.
		''' </summary>
		Private Sub ImageLoaderChanged()
			If _imageLoader IsNot Nothing Then
				Dim imageCount As Integer = _imageLoader.ImageCount
				toolStripNudFrameNumber.NumericUpDownControl.Minimum = Decimal.Zero
				toolStripNudFrameNumber.NumericUpDownControl.Maximum = imageCount
				If imageCount > 0 Then
					toolStripNudFrameNumber.NumericUpDownControl.Minimum = Decimal.One
					toolStripNudFrameNumber.Value = Decimal.One
					toolStripNudFrameNumber.Enabled = True
				End If
			End If
			ActiveImageChange(0)
		End Sub

		''' <summary>
		''' Closes the current task, then opens a loader for the source chosen in the combo box.
		''' Returns True only when a file, directory or video loader was confirmed and loaded. The
		''' loader is kept in _imageLoader for the caller's SwitchTask. A load failure disposes the
		''' loader and clears the field.
		''' </summary>
		Private Function CreateNewImageLoader() As Boolean
			If Not FinishTask(True) Then
				Return False
			End If
			ImageLoaderChanged()
			Dim sourceId As Integer = comboBoxImageSource.SelectedIndex
			Dim loader As ImageLoader

			' SelectedIndex is compared with DataSource values, which relies on the combo items
			' following the enum order.
			If sourceId = DataSource.ImageFile Then
				loader = New ImageFileLoader()
				If loader.ShowDialog(Me, False) <> DialogResult.OK Then
					loader.Dispose()
					ImageLoaderChanged()
					Return False
				End If
				_imageLoader = loader
				If Not _imageLoader.Load() Then
					MessageBox.Show("Failed to load selected image(s).")
					loader.Dispose()
					_imageLoader = Nothing
					Return False
				End If
				SetNavigationControlsEnabled(True)
				SetNavigationButtons()
				Return True
			ElseIf sourceId = DataSource.Directory Then
				loader = New ImageDirectoryLoader()
				If loader.ShowDialog(Me, False) <> DialogResult.OK Then
					loader.Dispose()
					ImageLoaderChanged()
					Return False
				End If
				_imageLoader = loader
				If Not _imageLoader.Load() Then
					MessageBox.Show("Failed to load images from the selected directory.")
					loader.Dispose()
					_imageLoader = Nothing
					Return False
				End If
				SetNavigationControlsEnabled(True)
				SetNavigationButtons()
				Return True
			ElseIf sourceId = DataSource.VideoFile Then
				loader = New VideoLoader()
				If loader.ShowDialog(Me, False) <> DialogResult.OK Then
					loader.Dispose()
					Return False
				End If
				_imageLoader = loader
				If Not _imageLoader.Load() Then
					MessageBox.Show("Failed to load video from the selected directory.")
					loader.Dispose()
					_imageLoader = Nothing
					Return False
				End If
				SetNavigationControlsEnabled(True)
				SetNavigationButtons()
				Return True
			ElseIf sourceId = DataSource.Camera Then
				If CaptureVideo() Then
					SetNavigationControlsEnabled(False)
				End If
				Return False
			End If
			Return False
		End Function

		Private Sub toolStripButtonRecognize_Click(sender As Object, e As EventArgs) Handles toolStripButtonRecognize.Click, recognizeToolStripMenuItem.Click
			_nextTaskId = TaskId.Recognize
			If Not Me.CreateNewImageLoader() Then
				Return
			End If
			SwitchTask(TaskId.Recognize)
		End Sub

		''' <summary>
		''' FinishTask also disposes the loader, so the following ActiveImageChange falls into its
		''' no-images branch and clears the view.
		''' </summary>
		Private Sub addToDatabaseMenuItem_Click(sender As Object, e As EventArgs) Handles addToDatabaseMenuItem.Click
			FinishTask(False)
			objectSelectionBox1.SetObjectSelections(Nothing)
			ActiveImageChange(_activeImage)
		End Sub

		Private Sub toolStripButton5_Click(sender As Object, e As EventArgs) Handles toolStripButton5.Click, nextToolStripMenuItem.Click
			If _imageLoader Is Nothing Then
				Return
			Else
				' Stays on the last image instead of moving past it; the buttons are refreshed
				' either way.
				If Me._activeImage < (_imageLoader.ImageCount - 1) Then
					Me.ActiveImageChange(_activeImage + 1)
				End If
				SetNavigationButtons()
			End If
		End Sub

		Private Sub playTimer_Tick(sender As Object, e As EventArgs) Handles playTimer.Tick
			If _imageLoader Is Nothing Then
				Return
			Else
				' Playback advances one image per tick and stops itself on the last image.
				If Me._activeImage >= (_imageLoader.ImageCount - 1) Then
					playTimer.Stop()
				Else
					ActiveImageChange(_activeImage + 1)
				End If
			End If
		End Sub

		Private Sub toolStripButtonPlay_Click(sender As Object, e As EventArgs) Handles toolStripButtonPlay.Click
			playTimer.Start()
		End Sub

		Private Sub toolStripButtonStop_Click(sender As Object, e As EventArgs) Handles toolStripButtonStop.Click
			playTimer.[Stop]()
		End Sub

		Private Sub toolStripButton4_Click(sender As Object, e As EventArgs) Handles toolStripButton4.Click, previousToolStripMenuItem.Click
			If _imageLoader Is Nothing Then
				Return
			Else
				If Me._activeImage > 0 Then
					ActiveImageChange(_activeImage - 1)
				End If
				SetNavigationButtons()
			End If
		End Sub

		''' <summary>
		''' For one image both directions are disabled; on the first of several only Next is
		''' enabled; on the last only Previous is enabled. For example, with 5 images and index 4,
		''' Next is off and Previous is on. Play and Stop are enabled only for directory and video
		''' sources.
		''' </summary>
		Private Sub SetNavigationButtons()
			If _imageLoader IsNot Nothing Then
				If _imageLoader.ImageCount = 1 Then
					toolStripButton5.Enabled = False
					toolStripButton4.Enabled = False
					nextToolStripMenuItem.Enabled = False
					previousToolStripMenuItem.Enabled = False
				ElseIf Me._activeImage = 0 AndAlso _imageLoader.ImageCount > 1 Then
					toolStripButton5.Enabled = True
					toolStripButton4.Enabled = False
					nextToolStripMenuItem.Enabled = True
					previousToolStripMenuItem.Enabled = False
				ElseIf Me._activeImage = _imageLoader.ImageCount - 1 Then
					toolStripButton5.Enabled = False
					toolStripButton4.Enabled = True
					nextToolStripMenuItem.Enabled = False
					previousToolStripMenuItem.Enabled = True
				Else
					toolStripButton5.Enabled = True
					toolStripButton4.Enabled = True
					nextToolStripMenuItem.Enabled = True
					previousToolStripMenuItem.Enabled = True
				End If
			End If
			Dim sourceId As Integer = comboBoxImageSource.SelectedIndex
			If sourceId = DataSource.ImageFile OrElse sourceId = DataSource.Camera Then
				toolStripButtonPlay.Enabled = False
				toolStripButtonStop.Enabled = False
			ElseIf sourceId = DataSource.Directory OrElse sourceId = DataSource.VideoFile Then
				toolStripButtonPlay.Enabled = True
				toolStripButtonStop.Enabled = True
			End If
		End Sub

		''' <summary>
		''' Both actions are delegated to the task and the box is redrawn to show the result;
		''' without a task they do nothing.
		''' </summary>
		Private Sub toolStripButtonMarkInvalid_Click(sender As Object, e As EventArgs) Handles toolStripButtonMarkInvalid.Click, markAsInvalidToolStripMenuItem.Click
			If _task Is Nothing Then
				Return
			Else
				_task.ClearFrame()
				objectSelectionBox1.Invalidate()
			End If
		End Sub

		Private Sub toolStripButtonReload_Click(sender As Object, e As EventArgs) Handles toolStripButtonReload.Click, reloadToolStripMenuItem.Click
			If _task Is Nothing Then
				Return
			Else
				_task.ReloadFrame()
				objectSelectionBox1.Invalidate()
			End If
		End Sub

		Private Sub toolStripButtonCreateEdit_Click(sender As Object, e As EventArgs) Handles toolStripButtonCreateEdit.Click
			SwitchTool(_drawSelectionTool)
		End Sub

		Private Sub toolStripButtonPan_Click(sender As Object, e As EventArgs) Handles toolStripButtonPan.Click
			SwitchTool(_panTool)
		End Sub

		Private Sub panToolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles panToolToolStripMenuItem.Click
			SwitchTool(_panTool)
		End Sub

		Private Sub createEditShapeToolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles createEditShapeToolToolStripMenuItem.Click
			SwitchTool(_drawSelectionTool)
		End Sub

		Private Sub toolStripButtonTransform_Click(sender As Object, e As EventArgs) Handles toolStripButtonTransform.Click
			SwitchTool(_transformTool)
		End Sub

		Private Sub transformToolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles transformToolToolStripMenuItem.Click
			SwitchTool(_transformTool)
		End Sub

		''' <summary>
		''' Stops capture before the form closes so the capture thread no longer posts frames to a
		''' closing window.
		''' </summary>
		Private Sub MainFrom_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
			_cameraThread.[Stop](True)
		End Sub

		Private Sub aboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles aboutToolStripMenuItem.Click
			Neurotec.Gui.AboutBox.Show()
		End Sub

		''' <summary>
		''' The box is one-based, so a value of 3 selects index 2. A value of 0, possible when no
		''' images are loaded, gives -1 and is ignored. The index is changed only when it differs,
		''' which stops the handler from repeating the load when ActiveImageChange sets the box
		''' itself.
		''' </summary>
		Private Sub toolStripNudFrameNumber_ValueChanged(sender As Object, e As EventArgs) Handles toolStripNudFrameNumber.ValueChanged
			Dim value As Integer = Convert.ToInt32(toolStripNudFrameNumber.Value)
			value -= 1
			If value >= 0 Then
				If _activeImage <> value Then
					ActiveImageChange(value)
				End If
			End If
			SetNavigationButtons()
		End Sub

	End Class
End Namespace
