' Shows a bitmap inside an NView and reports the drawn size to the base view through DataChanged
' so it can lay out the content. Setting the image from another thread blocks until the UI thread
' has stored and redrawn it. Resizing reports the size stored by the last SetBitmap.
Imports Neurotec.Gui
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls

	Partial Public Class BitmapView
		Inherits NView
		Private _image As Bitmap
		''' <summary>
		''' Size last passed to DataChanged; OnResize reuses it rather than recomputing it.
		''' </summary>
		Private _drawSize As Size

		Private Delegate Sub SetBitmapCallback(ByVal bitmap As Bitmap)

		Public Sub New()
		End Sub

		Public Property Image() As Bitmap
			Get
				Return Me._image
			End Get
			Set(ByVal value As Bitmap)
				SetBitmap(value)
			End Set
		End Property

		Private Sub SetBitmap(ByVal bitmap As Bitmap)
			' Calls from the camera thread wait until the UI thread has stored and drawn the
			' bitmap.
			If InvokeRequired Then
				Invoke(New SetBitmapCallback(AddressOf SetBitmap), bitmap)
				Return
			End If

			Me._image = bitmap
			If Me._image IsNot Nothing Then
				' Stretch draws at the view's size, otherwise at the image's pixel size.
				If BackgroundImageLayout = ImageLayout.Stretch Then
					Me._drawSize = New Size(Width, Height)
				Else
					Me._drawSize = New Size(Me._image.Width, Me._image.Height)
				End If
				DataChanged(Me._drawSize.Width, Me._drawSize.Height)
			Else
				' With no image, a 1×1 content size is reported instead of zero.
				DataChanged(1, 1)
			End If

			Refresh()
		End Sub

		Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
			' In Stretch layout this is the view size at the last SetBitmap, not the new size,
			' until another bitmap is set.
			DataChanged(_drawSize.Width, _drawSize.Height)
			MyBase.OnResize(eventargs)
		End Sub

		Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
			Dim g As Graphics = pe.Graphics
			g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

			' In the designer, only a dashed outline of the control's bounds is drawn.
			If DesignMode Then
				Using p As New Pen(Color.Black, 1)
					p.DashStyle = Drawing2D.DashStyle.Dash
					g.DrawRectangle(p, 0, 0, Width, Height)
				End Using
			Else
				PrepareGraphics(g, New Drawing2D.Matrix())
				If _image IsNot Nothing Then
					g.DrawImage(_image, 0, 0, _drawSize.Width, _drawSize.Height)
				End If
				MyBase.OnPaint(pe)
			End If
		End Sub
	End Class
End Namespace
