Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Controls
	''' <summary>
	''' Hosts a NumericUpDown in a tool strip and re-raises its ValueChanged event from this item.
	''' </summary>
	Public Class ToolStripNumericUpDown
		Inherits ToolStripControlHost

		Public Sub New()
			MyBase.New(New NumericUpDown())
		End Sub

		Public ReadOnly Property NumericUpDownControl() As NumericUpDown
			Get
				Return TryCast(Control, NumericUpDown)
			End Get
		End Property

		Public Property Value() As Decimal
			Get
				Return NumericUpDownControl.Value
			End Get
			Set(ByVal value As Decimal)
				NumericUpDownControl.Value = value
			End Set
		End Property

		Protected Overrides Sub OnSubscribeControlEvents(ByVal c As Control)
			' Call the base so the base events are connected.
			MyBase.OnSubscribeControlEvents(c)

			' Cast the control to a NumericUpDown control.
			Dim numericUpDown As NumericUpDown = CType(c, NumericUpDown)

			' Add the event.
			AddHandler numericUpDown.ValueChanged, New EventHandler(AddressOf OnValueChanged)
		End Sub

		''' <summary>
		''' The new delegate still removes the handler added earlier, because VB delegates with the
		''' same target and method compare equal.
		''' </summary>
		Protected Overrides Sub OnUnsubscribeControlEvents(ByVal c As Control)
			' Call the base method so the basic events are unsubscribed.
			MyBase.OnUnsubscribeControlEvents(c)

			' Cast the control to a NumericUpDown control.
			Dim numericUpDown As NumericUpDown = CType(c, NumericUpDown)

			' Remove the event.
			RemoveHandler numericUpDown.ValueChanged, New EventHandler(AddressOf OnValueChanged)
		End Sub

		Public Event ValueChanged As EventHandler

		''' <summary>
		''' Handlers receive this tool strip item as the sender, not the inner NumericUpDown.
		''' </summary>
		Private Sub OnValueChanged(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent ValueChanged(Me, e)
		End Sub
	End Class
End Namespace
