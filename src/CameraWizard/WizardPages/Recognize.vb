' Wizard page that runs recognition on each camera frame and times the Recognize call. When
' something is recognized, it marks each detection's center with a badge showing the model id on a
' bitmap copy of the frame, and prepends a text report to the optional log control. The tracking
' image size is set once, from the first frame. The engine's recognition details are disposed
' after every frame, and errors send the wizard back to the learning instructions tab.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Neurotec.Drawing
Imports Neurotec.Images
Imports Neurotec.SentiSight
Imports Neurotec.Samples.Controls

Namespace WizardPages
	Public Class Recognize
		Inherits CameraInputWizardPage
		Private ReadOnly _engine As SEEngine
		Private ReadOnly _options As Options
		Private _recognitionView As BitmapView
		''' <summary>
		''' A running number of reports, increased once per DrawLabel call and never reset.
		''' </summary>
		Private _recognitionCount As Long
		Private _imageSizeSet As Boolean
		Private _logControl As Control

		Public Sub New(wizardControl As TabControl, page As TabPage, cameraThread As CameraThreadControler, engine As SEEngine, options As Options)
			MyBase.New(wizardControl, page, cameraThread)
			_engine = engine
			_options = options
			_recognitionCount = 0
			_imageSizeSet = False
		End Sub

		Public Property LogControl() As Control
			Get
				Return _logControl
			End Get
			Set
				_logControl = Value
			End Set
		End Property

		Public Property RecognitionView() As BitmapView
			Get
				Return _recognitionView
			End Get
			Set
				_recognitionView = Value
			End Set
		End Property

		Private Sub DrawLabel(b As Bitmap, timeSpan As TimeSpan)
			Using g As Graphics = Graphics.FromImage(b)
				_recognitionCount += 1

				g.SmoothingMode = SmoothingMode.AntiAlias
				' A new font is created on each call and disposed after the loop.
				Dim font As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Bold)
				Dim label As String = String.Format("{0}. Processing time {1} ms" & vbCrLf, _recognitionCount, CInt(timeSpan.TotalMilliseconds))
				label += "Detected objects:" & vbCrLf

				For Each recognitionDetail As SERecognitionDetails In _engine.Recognition.RecognitionDetails
					Dim modelId As String = CStr(recognitionDetail.ModelId)
					Dim center As PointD
					' Tracked details carry their shape directly. The others are read without a
					' transform type of their own: Auto leaves it to the engine.
					If recognitionDetail.IsTracked Then
						center = recognitionDetail.Shape.Center
					Else
						center = recognitionDetail.GetShape(SERecTransformType.Auto).Center
					End If

					label += String.Format("   {0} - Similarity: {1}, X: {2}, Y: {3}" & vbCrLf, modelId, recognitionDetail.Score, CInt(Fix(center.X)), CInt(Fix(center.Y)))

					' The measured height sets the badge size. If the height is 16.4, Height \ 2
					' rounds it to 16 and gives 8, so the badge top is 10 px above the center and
					' its height is 20.4.
					Dim textSize As SizeF = g.MeasureString(modelId, font, Integer.MaxValue, StringFormat.GenericTypographic)

					' The rectangle starts at the center and runs right; the black circle drawn
					' next gives it a rounded left end around the white 10 px dot.
					g.FillRectangle(Brushes.Black, CSng(center.X), CSng(center.Y) - (textSize.Height \ 2 + 2), textSize.Width + 20, textSize.Height + 4)
					g.FillEllipse(Brushes.Black, CSng(center.X) - (textSize.Height \ 2 + 2), CSng(center.Y) - (textSize.Height \ 2 + 2), textSize.Height + 4, textSize.Height + 4)
					g.FillEllipse(Brushes.White, CSng(center.X) - 5, CSng(center.Y) - 5, 10, 10)
					g.DrawString(modelId, font, Brushes.White, CSng(center.X) + 9, CSng(center.Y) - font.Height \ 2)
				Next
				font.Dispose()

				label += vbCrLf

				If _logControl IsNot Nothing Then
					' The newest report goes on top, and earlier reports stay below it.
					_logControl.Text = label + _logControl.Text
				End If
			End Using
		End Sub

		Public Overrides Sub OnFrameCaptured(image As NImage)
			Try
				' Only the Recognize call falls between the two timestamps; drawing is not
				' included in the reported time.
				Dim startTime As DateTime = DateTime.Now
				Dim recognized As Boolean = _engine.Recognition.Recognize(image)
				Dim endTime As DateTime = DateTime.Now
				Dim span As TimeSpan = endTime.Subtract(startTime)

				If Not _imageSizeSet Then
					' This runs after Recognize, so the first frame is recognized before the
					' tracking size is set.
					_engine.Recognition.SetTrackingImageSize(New Size(CInt(image.Width), CInt(image.Height)), image.HorzResolution, image.VertResolution, image.ResolutionIsAspectRatio)
					_imageSizeSet = True
				End If

				If _recognitionView IsNot Nothing Then
					Dim b As Bitmap = _recognitionView.Image
					Dim visualMap As Bitmap = image.ToBitmap()
					' Frames with no recognition are shown unmarked and add nothing to the log.
					If recognized Then
						DrawLabel(visualMap, span)
					End If
					_recognitionView.Image = visualMap
					If b IsNot Nothing Then
						b.Dispose()
					End If
				End If

				' The details are read by DrawLabel above, so disposing them must come after the
				' drawing.
				For Each details As SERecognitionDetails In _engine.Recognition.RecognitionDetails
					details.Dispose()
				Next
			Catch ex As Exception
				MessageBox.Show(String.Format("Error during recognition: {0}", ex), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				_wizardControl.SelectTab("wpLearnModelInstructions")
			End Try
			MyBase.OnFrameCaptured(image)
		End Sub
	End Class
End Namespace
