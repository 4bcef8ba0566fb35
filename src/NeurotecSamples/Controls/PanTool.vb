' Tool that changes no selection and ignores all input; activating it only sets a hand cursor on
' the view.
Imports System.Windows.Forms
Imports Neurotec.SentiSight

Namespace Controls
	Public Class PanTool
		Inherits Tool
		Public Sub New(objectSelectionBox As ObjectSelectionBox)
			MyBase.New(objectSelectionBox)
		End Sub

		Public Overrides Sub Activate(selections As ObjectSelections)
			ObjectSelectionBox.Cursor = Cursors.Hand
		End Sub

		Public Overrides Sub Deactivate()
		End Sub

		Public Overrides Sub OnPaint(e As PaintEventArgs)
		End Sub

		Public Overrides Function ToString() As [String]
			Return "Pan Tool"
		End Function
	End Class
End Namespace
