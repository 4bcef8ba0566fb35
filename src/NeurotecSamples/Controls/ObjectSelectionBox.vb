' Image view that draws a bitmap, the selections over it and the active tool's overlay, and
' forwards input to that tool. Mouse positions are mapped from control to image coordinates first,
' so tools work in the same space as the shapes. A tool is deactivated before another is
' activated, and SetObjectSelections activates the current tool again with the new list.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Neurotec.Gui
Imports Neurotec.Images
Imports Neurotec.Samples.Tasks
Imports Neurotec.SentiSight

Namespace Controls
	Public Class ObjectSelectionBox
		Inherits NView
		Private _tool As Tool
		Private _objectSelections As ObjectSelections
		Private _bitmap As Bitmap
		Private _task As Task

		Public Sub New()
			CanPan = True
			Zoom = 1.0F
			ZoomToFit = False
		End Sub

		Public Sub SetData(image As NImage)
			' Clear also drops the selection list, so SetObjectSelections must be called again
			' after new image data.
			Clear()
			If image IsNot Nothing Then
				_bitmap = image.ToBitmap()
				DataChanged(CInt(image.Width), CInt(image.Height))
			End If
		End Sub

		Public Sub SetObjectSelections(selections As ObjectSelections)
			If selections Is Nothing AndAlso _task IsNot Nothing AndAlso _task.ObjectSelections IsNot Nothing Then
				' Passing Nothing empties the task's own list as well, not just this view's
				' reference.
				_task.ObjectSelections.Clear()
			End If
			If _tool IsNot Nothing Then
				_tool.Deactivate()
			End If
			_objectSelections = selections
			If _tool IsNot Nothing Then
				_tool.Activate(_objectSelections)
			End If
			Invalidate()
		End Sub

		Public Sub Clear()
			_objectSelections = Nothing
			If _bitmap IsNot Nothing Then
				' The view owns its bitmap: SetImage takes the one passed in and GetImage returns
				' that same instance, and the next Clear disposes it.
				_bitmap.Dispose()
				_bitmap = Nothing
			End If
			DataChanged()
		End Sub

		Public Function GetImage() As Bitmap
			Return _bitmap
		End Function

		Public Sub SetImage(bitmap As Bitmap)
			Clear()
			_bitmap = bitmap
			If bitmap IsNot Nothing Then
				DataChanged(bitmap.Width, bitmap.Height)
			End If
		End Sub

		Public Property Tool() As Tool
			Get
				Return _tool
			End Get
            Set(value As Tool)
                If _tool IsNot Nothing Then
                    _tool.Deactivate()
                End If
                _tool = value
                If _tool IsNot Nothing Then
                    _tool.Activate(_objectSelections)
                End If
                Refresh()
            End Set
		End Property

		Public Property Task() As Task
			Get
				Return _task
			End Get
			Set
				_task = Value
			End Set
		End Property

		Private Function TransformMouseEvents(e As MouseEventArgs) As MouseEventArgs
			Dim point As Point() = New Point() {e.Location}
			Dim transform = New Matrix()
			' Combines the center and scroll transforms and inverts the result, turning a control
			' position into an image position; button, clicks and wheel delta are kept.
			transform.Multiply(GetCenterTransformation())
			transform.Multiply(GetScrollTransformation())
			transform.Invert()
			transform.TransformPoints(point)
			transform.Dispose()
			Return New MouseEventArgs(e.Button, e.Clicks, point(0).X, point(0).Y, e.Delta)
		End Function

		Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
			' Only mouse down is also passed to the base view; the other mouse and key events go
			' to the tool alone.
			_tool.OnMouseDown(Me, TransformMouseEvents(e))
			MyBase.OnMouseDown(e)
		End Sub

		Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
			_tool.OnMouseDoubleClick(Me, TransformMouseEvents(e))
		End Sub

		Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
			_tool.OnMouseMove(Me, TransformMouseEvents(e))
		End Sub

		Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
			_tool.OnMouseUp(Me, TransformMouseEvents(e))
		End Sub

		Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
			_tool.OnKeyDown(Me, e)
		End Sub

		Protected Overrides Sub OnPaint(e As PaintEventArgs)
			Dim g = e.Graphics
			' Paint order is image, then selections with the active one highlighted, then the tool
			' overlay on top.
			PrepareGraphics(g, New Matrix())
			If _bitmap IsNot Nothing Then
				g.DrawImage(_bitmap, 0, 0, _bitmap.Width, _bitmap.Height)
			End If
			If _objectSelections IsNot Nothing Then
				Dim active = _objectSelections.Active
				For Each sel In _objectSelections
					sel.Draw(g, sel Is active)
				Next
			End If
			If _tool IsNot Nothing Then
				_tool.OnPaint(e)
			End If
			MyBase.OnPaint(e)
		End Sub
	End Class
End Namespace
