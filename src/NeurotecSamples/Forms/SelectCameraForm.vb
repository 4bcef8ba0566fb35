Imports System.ComponentModel
Imports Neurotec.Devices
Imports Neurotec.Media
Imports Neurotec.Images

Namespace Forms

Public Partial Class SelectCameraForm

#Region "Private fields"

	Private _camera As NCamera
	Private _deviceManager As NDeviceManager
	Private _pendingFormat As NMediaFormat = Nothing

#End Region

#Region "Public constructor"

	Public Sub New(ByVal deviceManager As NDeviceManager)
		MyBase.New()
		Me._deviceManager = deviceManager
		InitializeComponent()
	End Sub

#End Region

#Region "Private methods"

#Region "Worker"

	''' <summary>
	''' BackgroundWorker clears IsBusy only after its completion is posted to the UI thread, so this
	''' wait must pump messages or it never ends.
	''' </summary>
	Private Sub StopWorker()
		If BackgroundWorker.IsBusy Then
			BackgroundWorker.CancelAsync()
			While BackgroundWorker.IsBusy
				Application.DoEvents()
			End While
		End If
	End Sub

	Private Sub CancelCapturing()
		' The worker stops first so GetFrame is not called on a stopped camera.
		StopWorker()
		If Not _camera Is Nothing Then
			_camera.StopCapturing()
		End If
	End Sub

	''' <summary>
	''' Runs on the worker thread. A null frame or any exception ends the loop, which leaves IsBusy
	''' false and makes OK refuse to close.
	''' </summary>
	Private Sub WorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BackgroundWorker.DoWork
		Dim worker As BackgroundWorker = TryCast(sender, BackgroundWorker)
		Dim camera As NCamera = TryCast(e.Argument, NCamera)
		If camera Is Nothing Then
			Return
		End If

		While Not worker Is Nothing AndAlso Not worker.CancellationPending
			Try
				' Taken and cleared in one step so each format selection is applied once, and one
				' made meanwhile waits for the next pass.
				Dim format As NMediaFormat = System.Threading.Interlocked.Exchange(_pendingFormat, Nothing)
				If Not format Is Nothing Then
					camera.SetCurrentFormat(format)
				End If
				Using image As NImage = camera.GetFrame()
					If image Is Nothing Then
						SetPreviewImage(Nothing)
						Return
					End If
					' Using disposes the NImage; the bitmap passes to the picture box.
					SetPreviewImage(image.ToBitmap()) ' Set image to preview window
				End Using
			Catch ex As Exception
				MessageBox.Show(ex.ToString())
				Return
			End Try
		End While
	End Sub

#End Region

#Region "PictureBox"

	Private Delegate Sub SetPreviewImageDel(ByVal image As Bitmap)

	Private Sub SetPreviewImage(ByVal image As Bitmap)
		If Me.InvokeRequired Then
			Me.BeginInvoke(New SetPreviewImageDel(AddressOf SetPreviewImage), New Object() { image })
			Return
		End If

		' The picture box owns each frame's bitmap, which is disposed once the next one replaces
		' it.
		Dim oldImage As Image = pbPreview.Image
		pbPreview.Image = image
		If oldImage IsNot Nothing Then
			oldImage.Dispose()
		End If
		UpdatePictureBoxSize()
	End Sub

	Private Sub UpdatePictureBoxSize()
		If pbPreview.Image IsNot Nothing Then
			Dim size As Size = pbPreview.Image.Size
			' Never smaller than the panel; larger frames grow it so the panel scrolls. Panel
			' 444x281 with frame 640x480 gives 640x480; frame 320x240 gives 444x281.
			pbPreview.Size = New Size(Math.Max(panel.Width, size.Width), Math.Max(panel.Height, size.Height))
		Else
			pbPreview.Size = panel.Size
		End If
	End Sub

#End Region

#End Region

#Region "Public properties"

	Public ReadOnly Property SelectedCamera() As NCamera
		Get
			Return _camera
		End Get
	End Property

#End Region

#Region "Event handlers"

	' Format selected
	Private Sub CbFormatSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFormat.SelectedIndexChanged
		_pendingFormat = CType(cbFormat.SelectedItem, NMediaFormat)
	End Sub

	' Device manager selection form closing (ie. on Cancel/OK pressed, but not on invalid configuration choose)
	Private Sub SelectCameraFormFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
		If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then ' Cancel configuration selection
			CancelCapturing()
		Else
			' OK closes only while the worker runs; the camera keeps capturing for the caller of
			' SelectedCamera.
			If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso (Not BackgroundWorker.IsBusy) Then
				' User has not selected any camera format
				' Show information to user and don't close dialog
				' If camera is already been capturing, dialog can be closed.
				MessageBox.Show("Selected camera is not capturing. Please select other camera.")
				e.Cancel = True
			Else
				' Configuration selection transfered to main application
				StopWorker()
			End If
		End If
	End Sub

	Private Sub SelectCameraFormSizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
		UpdatePictureBoxSize()
	End Sub

	Private Sub SelectCameraFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		' Add to cameras combo box all available
		' cameras. NCamera objects represents cameras
		For Each camera As NCamera In _deviceManager.Devices
			cbCameras.Items.Add(camera)
		Next

		' If there is at least one camera 
		If cbCameras.Items.Count > 0 Then
			' Select first camera
			cbCameras.SelectedIndex = 0
		End If
	End Sub

	' Selected camera change
	Private Sub CbCamerasSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbCameras.SelectedIndexChanged
		CancelCapturing()
		_camera = TryCast(cbCameras.SelectedItem, NCamera)

		cbFormat.Items.Clear()

		If Not _camera Is Nothing Then
			Try
				_camera.StartCapturing()

				Dim currentFormat As NMediaFormat = _camera.GetCurrentFormat()

				' Selecting the current format fires CbFormatSelectedIndexChanged, so the worker
				' applies it on its first pass.
				For Each videoFormat As NVideoFormat In _camera.GetFormats()
					cbFormat.Items.Add(videoFormat)
					' if format is equal to current device format
					If currentFormat.Equals(videoFormat) Then
						' make it default selected item
						cbFormat.SelectedItem = videoFormat
					End If
				Next

				BackgroundWorker.RunWorkerAsync(_camera) ' start worker
			Catch ex As Exception
				MessageBox.Show(ex.Message)
			End Try
		End If
	End Sub

#End Region

End Class

End Namespace
