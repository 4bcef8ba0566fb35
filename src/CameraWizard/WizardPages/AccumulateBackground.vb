' Wizard page that builds the engine's background model from live frames. Each frame is fed to the
' separation's background accumulation, and the raw frame and the current background estimate are
' shown in two optional views. When the engine reports a new stage, the page moves to the next
' page. The model is reset each time the page is entered.
Imports System.Drawing
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.SentiSight
Imports Neurotec.Samples.Controls

Namespace WizardPages
	Public Class AccumulateBackground
		Inherits CameraInputWizardPage
		Private _rawBackgroundView As BitmapView
		Private ReadOnly _engine As SEEngine
		Private _backgroundView As BitmapView

		Private _imageSizeSet As Boolean
		Private ReadOnly _nextPage As String

		Public Sub New(wizardControl As TabControl, accumulateBackgroundPage As TabPage, engine As SEEngine, cameraThread As CameraThreadControler, nextPage As String)
			MyBase.New(wizardControl, accumulateBackgroundPage, cameraThread)
			_engine = engine
			_nextPage = nextPage
		End Sub

		Public Property RawBackgroundView() As BitmapView
			Get
				Return _rawBackgroundView
			End Get
			Set
				_rawBackgroundView = Value
			End Set
		End Property

		Public Property BackgroundView() As BitmapView
			Get
				Return _backgroundView
			End Get
			Set
				_backgroundView = Value
			End Set
		End Property

		Public Overrides Sub OnEnter()
			' The reset runs before the base OnEnter subscribes to the camera and starts it, so
			' every frame after entry goes into a fresh model.
			_engine.Separation.ResetBackgroundModel()
			MyBase.OnEnter()
		End Sub

		Public Overrides Sub OnFrameCaptured(image As NImage)
			' _imageSizeSet is never cleared, so the size is taken only from the first frame this
			' instance receives.
			If Not _imageSizeSet Then
				_engine.Separation.ImageSize = New Size(CInt(image.Width), CInt(image.Height))
				_imageSizeSet = True
			End If

			Dim backgroundImage As NImage = Nothing
			Dim newStage As Boolean = _engine.Separation.AccumulateBackground(image, backgroundImage)

			If RawBackgroundView IsNot Nothing Then
				' The old bitmap is disposed only after the new one is assigned, so the view never
				' holds a disposed image.
				Dim backgroundBitmap As Bitmap = _rawBackgroundView.Image
				_rawBackgroundView.Image = image.ToBitmap()
				If backgroundBitmap IsNot Nothing Then
					backgroundBitmap.Dispose()
				End If
			End If

			If BackgroundView IsNot Nothing Then
				Dim backgroundBitmap As Bitmap = _backgroundView.Image
				_backgroundView.Image = backgroundImage.ToBitmap()
				If backgroundBitmap IsNot Nothing Then
					backgroundBitmap.Dispose()
				End If
			End If

			' AccumulateBackground supplies backgroundImage as a new object each frame, so it is
			' disposed here after being copied to a bitmap.
			backgroundImage.Dispose()

			' An empty _nextPage keeps the wizard on this page.
			If newStage AndAlso _nextPage <> String.Empty Then
				SelectWizardPage(_nextPage)
			End If
			' The base call disposes the frame, so it must stay last.
			MyBase.OnFrameCaptured(image)
		End Sub
	End Class
End Namespace
