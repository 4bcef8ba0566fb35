' A modal prompt that shows a caller-supplied message and title and collects one line of text. OK
' and Cancel set the matching dialog result and close it, and Value reads or presets the text box.
Namespace Forms

Public Partial Class TextEntryForm
	
	Public Sub New(ByVal message As String, ByVal title As String)
		MyBase.New()
		InitializeComponent()
		Me.Text = title
		label.Text = message
	End Sub

	Public Sub New(ByVal message As String, ByVal title As String, ByVal value As String)
		MyBase.New()
		InitializeComponent()
		Me.Text = title
		label.Text = message
		' Preloads the text box so the user edits a default instead of starting empty.
		Me.textBox.Text = value
	End Sub

	Public Property Value() As String
		Get
			Return textBox.Text
		End Get
        Set(ByVal Value As String)
            textBox.Text = Value
        End Set
	End Property

	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Close()
	End Sub

	Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
		DialogResult = System.Windows.Forms.DialogResult.OK
		Close()
	End Sub
End Class
End Namespace
