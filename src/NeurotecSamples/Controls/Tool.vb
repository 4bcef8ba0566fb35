' Base for the editing modes of ObjectSelectionBox. The box activates a tool with its current
' selection list, calls Deactivate before switching, forwards key events and mouse events in image
' coordinates, and paints the tool's overlay last. Only ToString and Activate must be overridden;
' the other handlers do nothing by default.
Imports System.Windows.Forms
Imports Neurotec.SentiSight

Namespace Controls
	Public MustInherit Class Tool
		Protected ObjectSelectionBox As ObjectSelectionBox

		Protected Sub New(objectSelectionBox As ObjectSelectionBox)
			Me.ObjectSelectionBox = objectSelectionBox
		End Sub

		Public MustOverride Overrides Function ToString() As String

		Public MustOverride Sub Activate(selections As ObjectSelections)

		Public Overridable Sub OnPaint(e As PaintEventArgs)
		End Sub

		Public Overridable Sub Deactivate()
		End Sub

		Public Overridable Sub OnMouseDoubleClick(c As Control, e As MouseEventArgs)
		End Sub

		Public Overridable Sub OnMouseDown(c As Control, e As MouseEventArgs)
		End Sub

		Public Overridable Sub OnMouseMove(c As Control, e As MouseEventArgs)
		End Sub

		Public Overridable Sub OnMouseUp(c As Control, e As MouseEventArgs)
		End Sub

		Public Overridable Sub OnKeyDown(c As Control, e As KeyEventArgs)
		End Sub
	End Class
End Namespace
