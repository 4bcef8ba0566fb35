' Base for pages that consume camera frames. While its tab is selected, the page subscribes to the
' shared camera thread's frame event. Each frame is marshalled to the UI thread and passed to
' OnFrameCaptured. Subclasses do their work there and then call the base version, which disposes
' the frame.
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.Gui

Namespace WizardPages
	Public MustInherit Class CameraInputWizardPage
		Inherits WizardPage
		Private Delegate Sub FrameCaptured(image As NImage)

		''' <summary>
		''' VB creates the backing delegate _captureFrameDelegateEvent. Passing that same instance
		''' to AddHandler and RemoveHandler lets OnLeave detach exactly what OnEnter attached.
		''' </summary>
		Private Event _captureFrameDelegate As CameraFrameCaptured
		Private ReadOnly _cameraThread As CameraThreadControler

		Protected Sub New(wizardControl As TabControl, page As TabPage, cameraThread As CameraThreadControler)
			MyBase.New(wizardControl, page)
			_cameraThread = cameraThread
			AddHandler _captureFrameDelegate, AddressOf OnCameraFrameCaptured
		End Sub

		Private Sub OnCameraFrameCaptured(image As NImage)
			' Invoke blocks the camera thread until the UI thread has handled the frame, so frames
			' are processed one at a time.
			If TabPage.InvokeRequired Then
				Dim fc As New FrameCaptured(AddressOf OnCameraFrameCaptured)
				TabPage.Invoke(fc, image)
			Else
				OnFrameCaptured(image)
			End If
		End Sub

		Public Overrides Sub OnEnter()
			AddHandler _cameraThread.OnFrameCaptured, _captureFrameDelegateEvent
			' Start is called on every entry, while OnLeave only unsubscribes and leaves the
			' thread running.
			_cameraThread.Start()
			MyBase.OnEnter()
		End Sub

		Public Overrides Sub OnLeave()
			RemoveHandler _cameraThread.OnFrameCaptured, _captureFrameDelegateEvent
			MyBase.OnLeave()
		End Sub

		''' <summary>
		''' Overrides call this last, because the frame is unusable afterwards.
		''' </summary>
		Public Overridable Sub OnFrameCaptured(image As NImage)
			image.Dispose()
		End Sub
	End Class
End Namespace
