Imports System.ComponentModel
Imports Neurotec.Devices
Imports Neurotec.Images
Imports Neurotec.Media

Namespace Source
	''' <summary>
	''' Reads frames from the camera on a worker thread, optionally records them into an AVI file,
	''' and hands on a loader over the recording when capturing ends.
	''' </summary>
	Public Class CameraThread

		#Region "Private fields"

		''' <summary>
		''' The frame rate written into the recording, the pace of the cameras here.
		''' </summary>
		Private Const OutputFrameRate As Double = 10

		Private ReadOnly _backgroundWorker As BackgroundWorker
		Private _camera As NCamera
		Private _writeOutput As Boolean
		Private _outputFileName As String
		Private _framesWritten As Integer
		Private _closing As Boolean

		#End Region

		''' <summary>
		''' Raised on the capture thread for each frame. The handler owns the frame and disposes it.
		''' </summary>
		Public Event OnImageCaptured As ImageCaptured

		''' <summary>
		''' Raised on the thread that started capturing, once capturing has ended. The loader is a
		''' loaded VideoLoader over the recording, or Nothing when nothing was recorded.
		''' </summary>
		Public Event OnStoppedCapturing As StoppedCapturing

		Public Sub New()
			_backgroundWorker = New BackgroundWorker()
			_backgroundWorker.WorkerSupportsCancellation = True
			AddHandler _backgroundWorker.DoWork, AddressOf DoWork
			AddHandler _backgroundWorker.RunWorkerCompleted, AddressOf RunWorkerCompleted
		End Sub

		Public Property Camera() As NCamera
			Get
				Return _camera
			End Get
			Set(value As NCamera)
				If _backgroundWorker.IsBusy Then
					Throw New InvalidOperationException("Can not set camera while capturing.")
				End If
				_camera = value
			End Set
		End Property

		''' <summary>
		''' Asks for the output file with VideoLoader's save dialog, then starts capturing into it.
		''' False when the dialog is cancelled or capturing does not start.
		''' </summary>
		Public Function StartWriteOutput(owner As IWin32Window) As Boolean
			Dim loader As New VideoLoader()
			If loader.ShowDialog(owner, True) <> DialogResult.OK Then
				Return False
			End If
			_outputFileName = loader.Filename
			Return Start(True)
		End Function

		''' <summary>
		''' Starts capturing from Camera; with writeOutput the frames are recorded into the output file
		''' chosen by StartWriteOutput. False while a capture is still running.
		''' </summary>
		Public Function Start(writeOutput As Boolean) As Boolean
			If _backgroundWorker.IsBusy Then
				Return False
			End If
			_writeOutput = writeOutput
			_framesWritten = 0
			_closing = False
			' SelectCameraForm leaves the chosen camera capturing; StartCapturing does nothing then.
			_camera.StartCapturing()
			_backgroundWorker.RunWorkerAsync()
			Return True
		End Function

		''' <summary>
		''' Asks the capture to end. closing is for an owner that is going away: the call then waits,
		''' pumping messages, until the camera is stopped and the recording closed, and no loader is
		''' handed on.
		''' </summary>
		Public Sub [Stop](closing As Boolean)
			If Not _backgroundWorker.IsBusy Then
				Return
			End If
			_closing = closing
			_backgroundWorker.CancelAsync()
			If closing Then
				' The capture thread may be waiting for the UI thread in OnImageCaptured.
				While _backgroundWorker.IsBusy
					Application.DoEvents()
				End While
			End If
		End Sub

		Private Sub DoWork(sender As Object, e As DoWorkEventArgs)
			Dim writer As NMediaWriter = Nothing
			Try
				While Not _backgroundWorker.CancellationPending AndAlso _camera.IsCapturing
					Dim image As NImage = _camera.GetFrame()
					If image Is Nothing Then
						Exit While
					End If
					If _writeOutput Then
						' The writer takes the size of the first frame.
						If writer Is Nothing Then
							writer = New NMediaWriter(_outputFileName, image.Width, image.Height, OutputFrameRate)
						End If
						writer.WriteVideoSample(image)
						_framesWritten += 1
					End If
					' Written first, because the handler disposes the frame.
					RaiseEvent OnImageCaptured(image)
				End While
			Finally
				_camera.StopCapturing()
				If writer IsNot Nothing Then
					writer.Dispose()
				End If
			End Try
		End Sub

		Private Sub RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
			If _closing Then
				Return
			End If
			If e.Error IsNot Nothing Then
				MessageBox.Show(e.Error.Message)
			End If
			Dim loader As VideoLoader = Nothing
			If _writeOutput AndAlso _framesWritten > 0 Then
				loader = New VideoLoader(_outputFileName)
				If Not loader.Load() Then
					loader.Dispose()
					loader = Nothing
				End If
			End If
			RaiseEvent OnStoppedCapturing(loader)
		End Sub

	End Class
End Namespace
