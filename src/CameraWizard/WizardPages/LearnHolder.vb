' Wizard page that teaches the separation engine what the holder looks like. Each frame is
' separated into background, holder mask and holder image, and the raw and separated views are
' refreshed. A counter of seconds or frames decides when to switch to the next page. On leaving,
' the object model built during separation is saved to a buffer and loaded back as the holder
' model.
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.SentiSight
Imports Neurotec.Samples.Controls

Namespace WizardPages
	Public Class LearnHolder
		Inherits CameraInputWizardPage
		Private ReadOnly _engine As SEEngine
		Private ReadOnly _nextPage As String
		Private _rawHolderView As BitmapView
		Private _holderView As BitmapView
		Private _statusText As Control
		Private ReadOnly _options As Options
		Private _imageSizeSet As Boolean
		''' <summary>
		''' Counts timer ticks or new-stage frames, depending on UseTimerCountdown, and is reset to
		''' zero in OnEnter.
		''' </summary>
		Private _counter As Integer

		Public Sub New(wizardControl As TabControl, learnHolderPage As TabPage, engine As SEEngine, cameraThread As CameraThreadControler, options As Options, nextPage As String)
			MyBase.New(wizardControl, learnHolderPage, cameraThread)
			_engine = engine
			_options = options
			_nextPage = nextPage
		End Sub

		Public Property RawHolderView() As BitmapView
			Get
				Return _rawHolderView
			End Get
			Set
				_rawHolderView = Value
			End Set
		End Property

		Public Property HolderView() As BitmapView
			Get
				Return _holderView
			End Get
			Set
				_holderView = Value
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
					' The text is shown before the counter is incremented. With
					' SecondsToLearnHolder 10, the first tick shows "10 seconds left" and sets the
					' counter to 1. Ticks only count while StatusText is set.
					_statusText.Text = String.Format("{0} seconds left", _options.SecondsToLearnHolder - _counter)
					_counter += 1
				End If
			End If
			MyBase.OnTimerTick(sender, e)
		End Sub

		Public Overrides Sub OnEnter()
			_counter = 0
			' StatusText is used here without a check, so it must be assigned before the page is
			' first entered.
			_statusText.Text = "Rotate holder in front of camera"
			MyBase.OnEnter()
		End Sub

		Public Overrides Sub OnLeave()
			StopTimer()
			' The buffer holds the serialized object model and is disposed once the holder model
			' has been loaded from it.
			Using buffer = _engine.Separation.SaveObjectModel()
				_engine.Separation.LoadHolderModel(buffer)
			End Using
			MyBase.OnLeave()
		End Sub

		Public Overrides Sub OnFrameCaptured(image As NImage)
			Dim backgroundImage As NImage = Nothing
			Dim holderMask As NImage = Nothing
			Dim holderImage As NImage = Nothing

			If Not _imageSizeSet Then
				_engine.Separation.ImageSize = New Size(CInt(image.Width), CInt(image.Height))
				_imageSizeSet = True
			End If

			' The returned flag gates the counting below: the timer runs, and frames count, only
			' while it is true.
			Dim newStage As Boolean = _engine.Separation.Separate(image, backgroundImage, holderMask, holderImage)

			If _holderView IsNot Nothing Then
				Dim holderBitmap As Bitmap = _holderView.Image
				_holderView.Image = holderImage.ToBitmap()
				If holderBitmap IsNot Nothing Then
					holderBitmap.Dispose()
				End If
			End If

			If _rawHolderView IsNot Nothing Then
				Dim rawHolderBitmap As Bitmap = _rawHolderView.Image
				_rawHolderView.Image = image.ToBitmap()
				If rawHolderBitmap IsNot Nothing Then
					rawHolderBitmap.Dispose()
				End If
			End If

			backgroundImage.Dispose()
			holderMask.Dispose()
			holderImage.Dispose()

			' In timer mode, the page switches once the counter exceeds the limit. With a limit of
			' 10, that happens on the first frame after the eleventh tick.
			If _options.UseTimerCountdown Then
				If Not newStage Then
					StopTimer()
				Else
					StartTimer()
				End If
				If _options.SecondsToLearnHolder < _counter Then
					SelectWizardPage(_nextPage)
				End If
			Else
				' The comparison comes before the increment. With FramesToLearnHolder 5, the
				' counter reaches 6 after six new-stage frames, and the seventh such frame selects
				' the next page.
				If newStage Then
					If _options.FramesToLearnHolder < _counter Then
						SelectWizardPage(_nextPage)
					End If
					If _statusText IsNot Nothing Then
						_statusText.Text = String.Format("{0} frames left", _options.FramesToLearnHolder - _counter)
					End If
					_counter += 1
				End If
			End If
			MyBase.OnFrameCaptured(image)
		End Sub
	End Class
End Namespace
