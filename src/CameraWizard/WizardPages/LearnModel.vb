' Wizard page that learns a recognition model from the camera. On entry it creates a fresh model
' and starts the one-second timer. Each frame is then separated, added to the model together with
' its background image, and the model is generalized whenever it is non-empty but not yet
' generalized. A seconds or frames counter, compared in the same way as in LearnHolder, decides
' when to move on. Any exception shows a message and returns the wizard to the instructions tab.
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.SentiSight
Imports Neurotec.Samples.Controls

Namespace WizardPages
	Public Class LearnModel
		Inherits CameraInputWizardPage
		Private ReadOnly _engine As SEEngine
		Private ReadOnly _nextPage As String
		Private _rawModelView As BitmapView
		''' <summary>
		''' Replaced with a new model from CreateModel on each entry; the Model property exposes the
		''' one being built.
		''' </summary>
		Private _model As SEModel
		Private _modelView As BitmapView
		Private _statusText As Control
		Private _counter As Integer
		Private ReadOnly _options As Options

		Public Sub New(wizardControl As TabControl, learnModelPage As TabPage, engine As SEEngine, cameraThread As CameraThreadControler, options As Options, nextPage As String)
			MyBase.New(wizardControl, learnModelPage, cameraThread)
			_engine = engine
			_options = options
			_nextPage = nextPage
		End Sub

		Public Property RawModelView() As BitmapView
			Get
				Return _rawModelView
			End Get
			Set
				_rawModelView = Value
			End Set
		End Property

		Public Property Model() As SEModel
			Get
				Return _model
			End Get
			Set
				_model = Value
			End Set
		End Property

		Public Property ModelView() As BitmapView
			Get
				Return _modelView
			End Get
			Set
				_modelView = Value
			End Set
		End Property

		Public Property StatusText() As Control
			Get
				Return _statusText
			End Get
			Set
				_statusText = Value
			End Set
		End Property

		Protected Overrides Sub OnTimerTick(sender As Object, e As EventArgs)
			If _options.UseTimerCountdown Then
				If _statusText IsNot Nothing Then
					_statusText.Text = String.Format("{0} seconds left", _options.SecondsToLearnModel - _counter)
					_counter += 1
				End If
			End If
			MyBase.OnTimerTick(sender, e)
		End Sub

		Public Overrides Sub OnEnter()
			_model = _engine.CreateModel()
			_counter = 0
			_statusText.Text = "Rotate object in front of the camera"
			' Unlike LearnHolder, the timer starts on entry, so ticks count before the first
			' new-stage frame arrives.
			StartTimer()
			MyBase.OnEnter()
		End Sub

		Public Overrides Sub OnLeave()
			StopTimer()
			MyBase.OnLeave()
		End Sub

		Public Overrides Sub OnFrameCaptured(image As NImage)
			Try
				Dim backgroundImage As NImage = Nothing
				Dim holderMask As NImage = Nothing
				Dim modelImage As NImage = Nothing
				Dim featureIds As UInteger() = Nothing

				Dim newStage As Boolean = _engine.Separation.Separate(image, backgroundImage, holderMask, modelImage)

				If _rawModelView IsNot Nothing Then
					Dim rawModelBitmap As Bitmap = _rawModelView.Image
					_rawModelView.Image = image.ToBitmap()
					If rawModelBitmap IsNot Nothing Then
						rawModelBitmap.Dispose()
					End If
				End If

				' The zero-length SEShape array passes no shapes, and the background image is the
				' only extra image. The feature ids returned in featureIds are not used further.
				_engine.Learning.AddToModel(_model, image, New NImage() {backgroundImage}, New SEShape(-1) {}, featureIds)
				If (Not _model.IsEmpty) AndAlso (Not _model.IsGeneralized) Then
					' A status other than Ok becomes an exception, which the Catch below turns
					' into a message and a return to the instructions tab.
					Dim generalizationStatus As SEStatus = _engine.Learning.GeneralizeModel(_model)
					If generalizationStatus <> SEStatus.Ok Then
						Throw New Exception(String.Format("Failed to generalize model. Status: {0}", generalizationStatus))
					End If
				End If
				If _modelView IsNot Nothing Then
					Dim modelBitmap As Bitmap = _modelView.Image
					_modelView.Image = modelImage.ToBitmap()
					If modelBitmap IsNot Nothing Then
						modelBitmap.Dispose()
					End If
				End If

				' Same rule as in LearnHolder: the timer runs only on new-stage frames, and the
				' page switches once the counter exceeds SecondsToLearnModel.
				If _options.UseTimerCountdown Then
					If Not newStage Then
						StopTimer()
					Else
						StartTimer()
					End If
					If _options.SecondsToLearnModel < _counter Then
						SelectWizardPage(_nextPage)
					End If
				Else
					If newStage Then
						' The comparison comes before the increment. With FramesToLearnModel 5,
						' the seventh new-stage frame selects the next page.
						If _options.FramesToLearnModel < _counter Then
							SelectWizardPage(_nextPage)
						End If
						If _statusText IsNot Nothing Then
							_statusText.Text = String.Format("{0} frames left", _options.FramesToLearnModel - _counter)
						End If
						_counter += 1
					End If
				End If

				backgroundImage.Dispose()
				holderMask.Dispose()
				modelImage.Dispose()
			Catch ex As Exception
				MessageBox.Show(String.Format("Error during learning: {0}", ex), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				' Selecting that tab raises this page's OnLeave, which stops the timer and
				' unsubscribes from the camera.
				_wizardControl.SelectTab("wpLearnModelInstructions")
			End Try
			' This is outside the Try, so the frame is disposed whether or not learning failed.
			MyBase.OnFrameCaptured(image)
		End Sub
	End Class
End Namespace
