' Reads video frames from a file through NMediaReader and exposes them as indexed images. Load
' walks the whole stream once to record each frame's timestamp, then restarts the reader. GetImage
' reads straight on when asked for the frame after the last one returned, and seeks to the stored
' timestamp otherwise.
Imports System.Windows.Forms
Imports System.Drawing
Imports Neurotec.Images
Imports Neurotec.Media

Namespace Source
	Public Class VideoLoader
		Inherits ImageLoader

		Public Sub New()
		End Sub

		Public Sub New(filename As String)
			_filename = filename
		End Sub

		''' <summary>
		''' The filename changes only when the user confirms; Load must be called afterwards to read
		''' the chosen file.
		''' </summary>
		Public Overrides Function ShowDialog(parent As IWin32Window, save As Boolean) As DialogResult
			Dim dialog As FileDialog
			If save Then
				dialog = New SaveFileDialog
			Else
				dialog = New OpenFileDialog
			End If
			dialog.Filter = "AVI Files|*.avi|All Files|*.*"
			Dim result As DialogResult = dialog.ShowDialog(parent)
			If result = DialogResult.OK Then
				_filename = dialog.FileName
			End If
			Return result
		End Function

		Private _filename As String

		Private _reader As NMediaReader

		Private ReadOnly _frames As New List(Of TimeSpan)()
		Private _previousFrame As Integer

		Public Overrides Function Load() As Boolean
			Try
				' With -1 here, a first request for index 0 counts as the next sequential frame
				' and is read without seeking.
				_previousFrame = -1
				_frames.Clear()
				_reader = New NMediaReader(_filename, NMediaType.Video, False)
				_reader.Start()
				Dim duration As TimeSpan, position As TimeSpan
				While True
					' Each decoded frame is disposed at once and only its position is kept; a
					' Nothing sample marks the end of the stream.
					Using image As NImage = _reader.ReadVideoSample(position, duration)
						If image Is Nothing Then
							Exit While
						End If
					End Using
					_frames.Add(position)
				End While
				' Stopping and starting again puts the reader back at the start for GetImage; any
				' exception, such as an unreadable file, makes Load return False.
				_reader.Stop()
				_reader.Start()
				Return True
			Catch ex As Exception
				Return False
			End Try
		End Function

		Public Overrides ReadOnly Property ImageCount() As Integer
			Get
				Return _frames.Count
			End Get
		End Property

		Public ReadOnly Property Filename() As String
			Get
				Return _filename
			End Get
		End Property

		Public Overrides Function GetImage(index As Integer) As NImage
			If index < 0 Then
				Throw New ArgumentOutOfRangeException("index")
			End If
			If index >= _frames.Count Then
				Throw New ArgumentOutOfRangeException("index")
			End If
			' Example: after frame 3 is returned, index 4 reads on without seeking, while index 10
			' sets Position to _frames(10) first.
			If index <> _previousFrame + 1 Then
				_reader.Position = _frames(index)
			End If
			Dim image = _reader.ReadVideoSample()
			' At end of stream the reader is restarted and the read is tried again from the start,
			' once: a read that fails on a restarted reader gives Nothing.
			If image Is Nothing AndAlso _previousFrame <> -1 Then
				_reader.Start()
				_previousFrame = -1
				Return GetImage(index)
			End If
			_previousFrame = index
			Return image
		End Function

		Public Overrides Sub Dispose()
			If _reader IsNot Nothing Then
				_reader.Dispose()
			End If
		End Sub

	End Class
End Namespace
