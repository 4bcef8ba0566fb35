Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Tasks
Imports Xunit

''' <summary>
''' Each test learns one model first, then checks what recognition reports through the status line
''' and the view's selections.
''' </summary>
Public Class RecognizeTests

	Private Shared Function Details(form As Forms.MainForm) As String
		Dim found As New List(Of String)
		' Details joins the view's private selections; when the field is Nothing an empty
		' collection takes its place, giving "".
		For Each selection As ObjectSelection In If(DirectCast(Field(Box(form), "_objectSelections"), ObjectSelections), New ObjectSelections())
			found.Add(selection.Details)
		Next
		Return String.Join(",", found)
	End Function

	<Fact>
	Public Sub RecognizesTheCheckedModelsOverEachDataSource()
		Dim folder As String = NewFolder("recognize")
		' files(0) has its square at (60, 50) and is learned; files(1), at (180, 120), is
		' recognized.
		Dim files As String() = Scenes(folder, New Point(60, 50), New Point(180, 120))
		Dim video As String = Harness.Video(Path.Combine(NewFolder("video"), "scenes.avi"), New Point(100, 100), New Point(20, 20))
		Using form = NewForm()
			Learn(form, "cup", files(0))
			' The three Choose answers go, in order, to the image, video and folder sources.
			Using answers As New Dialogs(Dialogs.Choose(files(1)), Dialogs.Choose(video), Dialogs.Choose(folder))
				Click(form, "toolStripButtonRecognize")
				Assert.IsType(Of RecognizeTask)(Field(form, "_task"))
				Assert.StartsWith("(1 / 1) Found 1 object(s)", Status(form))
				' A match reads "cup (score)", with score from 90 to 100.
				Assert.Matches("^cup \((9\d|100)\)$", Details(form))
				Dim list As CheckedListBox = DirectCast(CallPrivate(form, "GetModelCheckList"), CheckedListBox)
				list.SetItemChecked(0, False)
				' Unchecking the only model updates the status without another Recognize click.
				Assert.StartsWith("(1 / 1) No objects found", Status(form))
				list.SetItemChecked(0, True)
				Assert.Matches("^cup \((9\d|100)\)$", Details(form))

				' The single image left Next disabled; the video's frames enable it again.
				Source(form, 2)
				Click(form, "toolStripButtonRecognize")
				Assert.StartsWith("(1 / 2) Found 1 object(s)", Status(form))
				Assert.True(DirectCast(Field(form, "toolStripButton5"), ToolStripItem).Enabled)
				Source(form, 1)
				Click(form, "toolStripButtonRecognize")
				Click(form, "toolStripButton5")
				' The folder holds both scenes, so Next reaches frame 2 of 2 and finds the cup
				' there too.
				Assert.StartsWith("(2 / 2) Found 1 object(s)", Status(form))
				Assert.Equal({"Open", "Open", "Browse For Folder"}, answers.Said)
			End Using
		End Using
	End Sub

	<Fact>
	Public Sub RecognizesLiveFromACameraUntilStop()
		Dim camera As String = NewFolder("live")
		Scenes(camera, New Point(60, 50), New Point(200, 100))
		Using form = NewForm(cameras:=camera)
			Learn(form, "cup", Scenes(NewFolder("model"), New Point(60, 50))(0))
			' The Using ends as soon as the click returns, after OK has answered the camera
			' dialog.
			Using answers As New Dialogs(Dialogs.Press("OK"))
				Click(form, "toolStripButtonLive")
			End Using
			Until(Function() Details(form).StartsWith("cup ("))
			Assert.EndsWith(" - Live Recognition", form.Text)
			' The task toolbar stays disabled while live recognition runs.
			Assert.False(DirectCast(Field(form, "toolStripTasks"), ToolStrip).Enabled)
			DirectCast(Field(form, "btnStopCapturing"), Button).PerformClick()
			' Stopping is awaited, since the task is cleared only later.
			Until(Function() Field(form, "_task") Is Nothing)
			Assert.False(DirectCast(Field(form, "panelStopCapturing"), Panel).Visible)
			Assert.True(DirectCast(Field(form, "toolStripTasks"), ToolStrip).Enabled)
			Assert.Equal("SentiSight Technology Sample", form.Text)
		End Using
	End Sub

End Class
