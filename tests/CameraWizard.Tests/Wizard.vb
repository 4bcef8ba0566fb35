Imports System.IO
Imports System.Threading
Imports Neurotec.Samples.Controls

''' <summary>
''' MainForm shown over a stand-in camera whose one frame the tests redraw, and the steps a user
''' takes through its wizard.
''' </summary>
Friend NotInheritable Class Wizard
	Implements IDisposable

	Public Enum Scene
		Background
		Holder
		ObjectOnHolder
		OtherOnHolder
	End Enum

	''' <summary>
	''' Where the object and the other object stand in the frame: their centre.
	''' </summary>
	Public Shared ReadOnly ObjectCenter As New Point(80, 48)

	Public ReadOnly Form As MainForm
	Public ReadOnly Folder As String

	Public Sub New(Optional withCamera As Boolean = True)
		Folder = Path.Combine(Path.GetTempPath(), "wizard-" & Guid.NewGuid().ToString("N"))
		Directory.CreateDirectory(Folder)
		Show(Scene.Background)
		Dim cameras As String = Environment.GetEnvironmentVariable("STUB_CAMERAS")
		Environment.SetEnvironmentVariable("STUB_CAMERAS", If(withCamera, Folder, Nothing))
		Try
			Form = New MainForm()
		Finally
			Environment.SetEnvironmentVariable("STUB_CAMERAS", cameras)
		End Try
		Form.Show()
		Application.DoEvents()
	End Sub

	Public Shared Function Draw(scene As Scene, Optional width As Integer = 160) As Bitmap
		Dim b As New Bitmap(width, 120)
		Using g As Graphics = Graphics.FromImage(b)
			Using brush As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(160, 120), Color.Wheat, Color.Tan)
				g.FillRectangle(brush, 0, 0, 160, 120)
			End Using
			g.FillEllipse(Brushes.PaleGreen, 5, 5, 40, 25)
			g.FillEllipse(Brushes.LightPink, 120, 70, 30, 40)
			If scene <> Scene.Background Then
				g.FillRectangle(Brushes.SteelBlue, 55, 95, 50, 12)
				g.FillRectangle(Brushes.SteelBlue, 75, 74, 10, 21)
			End If
			If scene = Scene.ObjectOnHolder Then
				g.FillEllipse(Brushes.Crimson, 58, 26, 44, 44)
				g.FillRectangle(Brushes.Gold, 70, 38, 20, 20)
				g.FillPolygon(Brushes.Navy, New Point() {New Point(80, 40), New Point(88, 55), New Point(72, 55)})
			ElseIf scene = Scene.OtherOnHolder Then
				g.FillRectangle(Brushes.DarkGreen, 60, 28, 40, 40)
				g.FillEllipse(Brushes.Orange, 68, 36, 24, 24)
				g.DrawLine(New Pen(Color.Black, 3), 60, 28, 100, 68)
			End If
		End Using
		Return b
	End Function

	''' <summary>
	''' Puts the scene before the camera: the frame file is replaced whole, so the camera never
	''' reads half of it.
	''' </summary>
	Public Sub Show(scene As Scene, Optional width As Integer = 160)
		Dim frame As String = Path.Combine(Folder, "frame.png")
		Dim drawn As String = Path.Combine(Folder, "frame.new")
		Using b As Bitmap = Draw(scene, width)
			b.Save(drawn, Imaging.ImageFormat.Png)
		End Using
		If File.Exists(frame) Then
			File.Replace(drawn, frame, Nothing)
		Else
			File.Move(drawn, frame)
		End If
	End Sub

	Public Function Find(Of T As Control)(name As String) As T
		Return DirectCast(Form.Controls.Find(name, True)(0), T)
	End Function

	Public ReadOnly Property Page() As String
		Get
			Return Find(Of TabControl)("wizardControl").SelectedTab.Name
		End Get
	End Property

	Public Shared Sub Until(condition As Func(Of Boolean), Optional message As String = "timed out")
		Dim deadline As DateTime = DateTime.Now.AddSeconds(15)
		While Not condition() AndAlso DateTime.Now < deadline
			Application.DoEvents()
			Thread.Sleep(10)
		End While
		Xunit.Assert.True(condition(), message)
	End Sub

	''' <summary>
	''' Waits until the view has shown the given number of new frames.
	''' </summary>
	Public Sub Frames(view As String, count As Integer)
		Dim v As BitmapView = Find(Of BitmapView)(view)
		Dim last As Bitmap = v.Image
		Until(Function()
				  If v.Image IsNot last Then
					  last = v.Image
					  count -= 1
				  End If
				  Return count <= 0
			  End Function, view & " shows no new frames")
	End Sub

	''' <summary>
	''' Focuses the button first, as the mouse does.
	''' </summary>
	Public Sub Click(button As String)
		Find(Of Button)(button).Focus()
		Find(Of Button)(button).PerformClick()
	End Sub

	''' <summary>
	''' Opens Tools, Options, lets edit change the dialog, then saves or closes it.
	''' </summary>
	Public Sub Options(edit As Action(Of OptionsForm), save As Boolean)
		Dim timer As New Windows.Forms.Timer() With {.Interval = 50}
		AddHandler timer.Tick, Sub()
								   Dim dialog As OptionsForm = Application.OpenForms.OfType(Of OptionsForm)().FirstOrDefault()
								   If dialog Is Nothing OrElse Not dialog.Visible Then Return
								   timer.Stop()
								   edit(dialog)
								   If save Then
									   DirectCast(dialog.Controls.Find("btnSaveOptions", True)(0), Button).PerformClick()
								   Else
									   dialog.Close()
								   End If
							   End Sub
		timer.Start()
		DirectCast(Form.MainMenuStrip.Items("toolsToolStripMenuItem"), ToolStripMenuItem).DropDownItems("optionsToolStripMenuItem").PerformClick()
		timer.Dispose()
	End Sub

	''' <summary>
	''' Closes the next message box of the given title once it shows; the result tells whether it did.
	''' </summary>
	Public Shared Function CloseBox(title As String) As Func(Of Boolean)
		Dim closed As Boolean = False
		Dim timer As New Windows.Forms.Timer() With {.Interval = 50}
		AddHandler timer.Tick, Sub()
								   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = title)
								   If box Is Nothing Then Return
								   timer.Stop()
								   box.Close()
								   closed = True
							   End Sub
		timer.Start()
		Return Function() closed
	End Function

	Public Shared Function Control(Of T As Control)(dialog As Form, name As String) As T
		Return DirectCast(dialog.Controls.Find(name, True)(0), T)
	End Function

	''' <summary>
	''' Counts frames instead of seconds: two counted frames for the holder and the model.
	''' </summary>
	Public Sub CountFrames(Optional tracking As Boolean = False)
		Options(Sub(dialog)
					Control(Of RadioButton)(dialog, "rbFrameCount").Checked = True
					Control(Of NumericUpDown)(dialog, "numFramesLearnHolder").Value = 2
					Control(Of NumericUpDown)(dialog, "numFramesLearnModel").Value = 2
					Control(Of CheckBox)(dialog, "chUseTracking").Checked = tracking
				End Sub, True)
	End Sub

	Public Sub SelectCamera()
		Find(Of ListView)("listViewCameras").Items(0).Selected = True
		Until(Function() Find(Of Button)("btnSelectCameraNext").Enabled)
		Click("btnSelectCameraNext")
		Until(Function() Page = "wpLearnHolderBackground")
	End Sub

	''' <summary>
	''' From the holder's background page: a full background, then the holder until the wizard
	''' moves on to the model instructions.
	''' </summary>
	Public Sub LearnHolder()
		Frames("bvHolderBackground", 12)
		Click("btnLearnBackgroundNext")
		Click("btnHolderInstructionsNext")
		Show(Scene.Holder)
		Until(Function() Page = "wpLearnModelInstructions")
	End Sub

	''' <summary>
	''' From the model instructions: the background until the wizard moves on by itself, then the
	''' scene until it reaches the save page.
	''' </summary>
	Public Sub LearnModel(scene As Scene)
		Show(Scene.Background)
		Click("btnLearnModelNext")
		Until(Function() Page = "wpLearnModel")
		Show(scene)
		Until(Function() Page = "wpSaveModel")
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Form.Close()
		Form.Dispose()
		Directory.Delete(Folder, True)
	End Sub
End Class
