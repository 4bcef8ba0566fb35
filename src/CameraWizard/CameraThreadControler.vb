' Runs a camera's frame loop on a BackgroundWorker, raising a frame event for each captured image
' and a stopped event when the loop ends. Start begins capturing on the camera and then launches
' the worker. Stop requests cancellation and keeps the UI thread pumping until the worker has
' finished. The camera can only be replaced while the worker is idle.
Imports System.ComponentModel
Imports Neurotec.Devices
Imports Neurotec.Images

Public Class CameraThreadControler
	Private ReadOnly _backgroundWorker As BackgroundWorker
	Private _camera As NCamera
	Public Event OnFrameCaptured As CameraFrameCaptured
	Public Event OnCameraStopped As CameraStopped

	Public Property Camera() As NCamera
		Get
			Return Me._camera
		End Get
		Set(ByVal value As NCamera)
			If Not Me._backgroundWorker.IsBusy Then
				Me._camera = value
			Else
				Throw New Exception("Can not set camera. Previously set camera is still busy.")
			End If
		End Set
	End Property

	Public Sub New()
		Me._backgroundWorker = New BackgroundWorker()
		Me._backgroundWorker.WorkerReportsProgress = True
		Me._backgroundWorker.WorkerSupportsCancellation = True
		AddHandler Me._backgroundWorker.DoWork, AddressOf DoWork
		AddHandler Me._backgroundWorker.RunWorkerCompleted, AddressOf RunWorkerCompleted
	End Sub

	Public Function Start() As Boolean
		If Not Me._backgroundWorker.IsBusy Then
			' Capturing must begin first because the DoWork loop exits at once if IsCapturing is
			' false.
			Me._camera.StartCapturing()
			Me._backgroundWorker.RunWorkerAsync()
			Return True
		Else
			Return False
		End If
	End Function

	Public Sub [Stop]()
		If Me._backgroundWorker.WorkerSupportsCancellation Then
			Me._backgroundWorker.CancelAsync()
		End If

		' DoEvents keeps the UI thread handling messages, so frame handlers that Invoke onto it
		' and the posted completion can still run and IsBusy can clear.
		While Me._backgroundWorker.IsBusy
			Application.DoEvents()
		End While
	End Sub

	Private Sub DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
		Dim worker As BackgroundWorker = TryCast(sender, BackgroundWorker)
		If worker IsNot Nothing Then
			' The loop ends either on cancellation or when the camera itself stops capturing.
			While Not worker.CancellationPending AndAlso Me._camera.IsCapturing
				Dim image As NImage = Me._camera.GetFrame()
				RaiseEvent OnFrameCaptured(image)
				' Each frame is disposed as soon as the handlers return, so handlers must not keep
				' the NImage.
				image.Dispose()
			End While
			'we stop capturing here to ensure that last frame from camera will be disposed
			'(after an error, in RunWorkerCompleted)
			_camera.StopCapturing()
		End If
	End Sub

	Private Sub RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
		' After an exception in DoWork, its own StopCapturing call was skipped, so capture is
		' stopped here instead.
		If e.Error IsNot Nothing Then
			_camera.StopCapturing()
			MessageBox.Show(e.Error.Message)
		End If
		RaiseEvent OnCameraStopped()
	End Sub
End Class
