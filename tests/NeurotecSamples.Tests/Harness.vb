Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.Media
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Forms

''' <summary>
''' Starts MainForm behind the licence check over a fresh data folder, reaches its private members, and
''' makes the scenes, folders and videos the tests feed it.
''' </summary>
Friend Module Harness

	Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

	Public ReadOnly Background As Color = Color.FromArgb(64, 96, 128)

	''' <summary>
	''' The run's folders lie in one folder under the temporary folder, emptied as a run starts.
	''' </summary>
	Private ReadOnly Root As String = EmptyRoot()

	Private Function EmptyRoot() As String
		Dim folder As String = Path.Combine(Path.GetTempPath(), "NeurotecSamples.Tests")
		If Directory.Exists(folder) Then Directory.Delete(folder, True)
		Return folder
	End Function

	''' <summary>
	''' A new, empty folder of this run.
	''' </summary>
	Public Function NewFolder(name As String) As String
		Dim folder As String = Path.Combine(Root, name & "-" & Guid.NewGuid().ToString("N"))
		Directory.CreateDirectory(folder)
		Return folder
	End Function

	''' <summary>
	''' Shows a MainForm whose options file and database live in dataHome (a new folder when Nothing),
	''' with the cameras named by cameras.
	''' </summary>
	Public Function NewForm(Optional dataHome As String = Nothing, Optional cameras As String = Nothing) As MainForm
		Environment.SetEnvironmentVariable("XDG_DATA_HOME", If(dataHome, NewFolder("data")))
		Environment.SetEnvironmentVariable("STUB_CAMERAS", cameras)
		Dim form As New MainForm()
		form.Show()
		Application.DoEvents()
		Return form
	End Function

	''' <summary>
	''' A private field, or a WithEvents one (which VB keeps as a property).
	''' </summary>
	Public Function Field(target As Object, name As String) As Object
		Dim type As Type = target.GetType()
		While type.GetField(name, Flags) Is Nothing AndAlso type.GetProperty(name, Flags) Is Nothing
			type = type.BaseType
		End While
		If type.GetField(name, Flags) Is Nothing Then
			Return type.GetProperty(name, Flags).GetValue(target, Nothing)
		End If
		Return type.GetField(name, Flags).GetValue(target)
	End Function

	Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
		Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
	End Function

	''' <summary>
	''' The status line: the frame label and the quality label.
	''' </summary>
	Public Function Status(form As MainForm) As String
		Return DirectCast(Field(form, "toolStripStatusLabel1"), ToolStripItem).Text & "|" & DirectCast(Field(form, "tsLabelQuality"), ToolStripItem).Text
	End Function

	Public Function Click(form As MainForm, item As String) As MainForm
		DirectCast(Field(form, item), ToolStripItem).PerformClick()
		Application.DoEvents()
		Return form
	End Function

	Public Function Box(form As MainForm) As ObjectSelectionBox
		Return DirectCast(Field(form, "objectSelectionBox1"), ObjectSelectionBox)
	End Function

	Public Sub Source(form As MainForm, index As Integer)
		DirectCast(Field(form, "comboBoxImageSource"), ToolStripComboBox).SelectedIndex = index
	End Sub

	''' <summary>
	''' Draws a square selection of side size at (x, y) with the current tool, clicking its corners and
	''' then the first corner again.
	''' </summary>
	Public Sub Draw(form As MainForm, x As Integer, y As Integer, size As Integer)
		For Each corner As Point In {New Point(x, y), New Point(x + size, y), New Point(x + size, y + size), New Point(x, y + size), New Point(x, y)}
			Box(form).Tool.OnMouseDown(Box(form), New MouseEventArgs(MouseButtons.Left, 1, corner.X, corner.Y, 0))
		Next
	End Sub

	''' <summary>
	''' Learns the square of an image file (a scene with the square at (60, 50)) and stores it as id.
	''' </summary>
	Public Sub Learn(form As MainForm, id As String, file As String)
		Using answers As New Dialogs(Dialogs.Choose(file), Dialogs.Enter(id))
			Source(form, 0)
			Click(form, "toolStripButtonLearn")
			Draw(form, 55, 45, 90)
			Click(form, "addToDatabaseMenuItem")
		End Using
	End Sub

	Public Function Models(form As MainForm) As String
		Dim list As CheckedListBox = DirectCast(CallPrivate(form, "GetModelCheckList"), CheckedListBox)
		Dim names As New List(Of String)
		For i As Integer = 0 To list.Items.Count - 1
			names.Add(list.Items(i).ToString() & If(list.GetItemChecked(i), "+", "-"))
		Next
		Return String.Join(",", names)
	End Function

	''' <summary>
	''' A blue scene with a yellow square of side 80 at (x, y) and a red disc elsewhere.
	''' </summary>
	Public Function Scene(x As Integer, y As Integer) As Bitmap
		Dim bitmap As New Bitmap(320, 240, PixelFormat.Format24bppRgb)
		Using g As Graphics = Graphics.FromImage(bitmap)
			g.Clear(Background)
			g.FillRectangle(Brushes.Gold, x, y, 80, 80)
			g.FillEllipse(Brushes.Firebrick, (x + 160) Mod 260, (y + 100) Mod 180, 60, 60)
		End Using
		Return bitmap
	End Function

	''' <summary>
	''' Writes one scene per square position into folder as PNG files and returns their paths.
	''' </summary>
	Public Function Scenes(folder As String, ParamArray positions() As Point) As String()
		Dim files As New List(Of String)
		For i As Integer = 0 To positions.Length - 1
			files.Add(Path.Combine(folder, String.Format("scene{0}.png", i)))
			Using bitmap As Bitmap = Scene(positions(i).X, positions(i).Y)
				bitmap.Save(files(i), ImageFormat.Png)
			End Using
		Next
		Return files.ToArray()
	End Function

	Public Function Video(fileName As String, ParamArray positions() As Point) As String
		Using writer As New NMediaWriter(fileName, 320, 240, 10)
			For Each position As Point In positions
				Using bitmap As Bitmap = Scene(position.X, position.Y), image As NImage = NImage.FromBitmap(bitmap)
					writer.WriteVideoSample(image)
				End Using
			Next
		End Using
		Return fileName
	End Function

	''' <summary>
	''' Pumps messages until condition holds, failing after ten seconds.
	''' </summary>
	Public Sub Until(condition As Func(Of Boolean))
		Dim ends As DateTime = DateTime.Now.AddSeconds(10)
		While Not condition() AndAlso DateTime.Now < ends
			Application.DoEvents()
			Thread.Sleep(10)
		End While
		Xunit.Assert.True(condition(), "timed out")
	End Sub

End Module

''' <summary>
''' Answers the modal dialogs that open while it lives, one answer each in order (an unexpected one is
''' cancelled), and keeps what each said: a message box's text, another dialog's title.
''' </summary>
Friend NotInheritable Class Dialogs
	Implements IDisposable

	Private ReadOnly _answers As Queue(Of Action(Of Form))
	Private ReadOnly _timer As New System.Windows.Forms.Timer()
	Private ReadOnly _opened As New Dictionary(Of Form, DateTime)
	Public ReadOnly Said As New List(Of String)

	Public Sub New(ParamArray answers() As Action(Of Form))
		_answers = New Queue(Of Action(Of Form))(answers)
		_timer.Interval = 50
		AddHandler _timer.Tick, AddressOf Tick
		_timer.Start()
	End Sub

	Private Sub Tick(sender As Object, e As EventArgs)
		For Each form As Form In New ArrayList(Application.OpenForms)
			If Not form.Modal OrElse Not form.Visible Then
				Continue For
			End If
			' A dialog is answered once it has been up for a moment (the camera form needs its first frames).
			If Not _opened.ContainsKey(form) Then
				_opened(form) = DateTime.Now
				Continue For
			End If
			If _opened(form) = DateTime.MaxValue OrElse DateTime.Now - _opened(form) < TimeSpan.FromMilliseconds(300) Then
				Continue For
			End If
			_opened(form) = DateTime.MaxValue
			Dim text As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
			Said.Add(If(text Is Nothing, form.Text, CStr(text.GetValue(form))))
			If _answers.Count = 0 Then
				Said(Said.Count - 1) &= " (unexpected)"
				form.DialogResult = DialogResult.Cancel
			Else
				_answers.Dequeue()(form)
			End If
		Next
	End Sub

	Public ReadOnly Property Pending() As Integer
		Get
			Return _answers.Count
		End Get
	End Property

	Public Sub Dispose() Implements IDisposable.Dispose
		_timer.Dispose()
	End Sub

	Private Shared Function Find(Of T As Control)(parent As Control, match As Func(Of T, Boolean)) As T
		For Each child As Control In parent.Controls
			Dim found As T = TryCast(child, T)
			If found IsNot Nothing AndAlso match(found) Then
				Return found
			End If
			found = Find(child, match)
			If found IsNot Nothing Then
				Return found
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Presses the button whose text is caption (Yes, No, OK, Cancel, Open, Save).
	''' </summary>
	Public Shared Function Press(caption As String) As Action(Of Form)
		Return Sub(form) Find(Of Button)(form, Function(b) b.Text.Replace("&", "") = caption).PerformClick()
	End Function

	''' <summary>
	''' Types value into the dialog's text box, then presses OK.
	''' </summary>
	Public Shared Function Enter(value As String) As Action(Of Form)
		Return Sub(form)
			Find(Of TextBox)(form, Function(b) True).Text = value
			Press("OK")(form)
		End Sub
	End Function

	''' <summary>
	''' Picks files in a file dialog (several at once in quotes) or a folder in a folder dialog.
	''' </summary>
	Public Shared Function Choose(ParamArray paths() As String) As Action(Of Form)
		Return Sub(form)
			Dim owner As Object = Harness.Field(form, "owner")
			If TypeOf owner Is FolderBrowserDialog Then
				DirectCast(owner, FolderBrowserDialog).SelectedPath = paths(0)
				Press("OK")(form)
			Else
				Find(Of ComboBox)(form, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = If(paths.Length = 1, paths(0), """" & String.Join(""" """, paths) & """")
				Find(Of Button)(form, Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
			End If
		End Sub
	End Function

End Class
