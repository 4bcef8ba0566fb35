Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Source
Imports Neurotec.Samples.Tasks
Imports Xunit

''' <summary>
''' Each test drives a real MainForm through Harness: dialogs are answered from a Dialogs queue in
''' the order they open, and private controls and fields are read by name through reflection, so
''' renaming one in MainForm breaks these tests at run time rather than at compile time.
''' </summary>
Public Class LearnTests

	<Fact>
	Public Sub LearnsFromImageFilesAndAddsTheModelToTheDatabase()
		' Side-80 squares at (60, 50) and (150, 90) have centres (100, 90) and (190, 130).
		Dim files As String() = Scenes(NewFolder("files"), New Point(60, 50), New Point(150, 90))
		' Choose fills the Open dialog with both paths quoted together, then Enter types "cup"
		' into the ID dialog; any further dialog would be cancelled and listed in Said with
		' "(unexpected)".
		Using form = NewForm(), answers As New Dialogs(Dialogs.Choose(files), Dialogs.Enter("cup"))
			Click(form, "toolStripButtonLearn")
			Assert.IsType(Of LearnTask)(Field(form, "_task"))
			Assert.StartsWith("(1 / 2) No objects found", Status(form))
			' The clicked square runs from (55, 45) to (145, 135) and so encloses the first
			' scene's square, (60, 50) to (140, 130).
			Draw(form, 55, 45, 90)
			Click(form, "toolStripButton5")
			' Leaving the frame commits its selection; the next frame is filled from the model so far.
			Assert.Matches("^\(2 / 2\) Found 1 object\(s\) .*\|Last frame quality: \d+$", Status(form))
			' The second scene's square is centred at (190, 130), so the selection filled from the
			' model should have its centre X within 5 of 190.
			Dim found As ObjectSelection = DirectCast(Field(form, "_task"), LearnTask).ObjectSelections(0)
			Assert.InRange(found.GetCenter().X, 185, 195)
			Click(form, "addToDatabaseMenuItem")
			' Models writes each name followed by + when checked, so one checked model named cup
			' reads "cup+".
			Assert.Equal("cup+", Models(form))
			Assert.Null(Field(form, "_task"))
			Assert.Equal({"Open", "Enter ID"}, answers.Said)
		End Using
	End Sub

	<Fact>
	Public Sub LearnsFromADirectoryAndStepsThroughItsFrames()
		Dim folder As String = NewFolder("directory")
		' Four files, scene0.png to scene3.png; source index 1 opens a folder dialog, which Choose
		' answers by setting SelectedPath.
		Scenes(folder, New Point(10, 10), New Point(40, 20), New Point(70, 30), New Point(100, 40))
		Using form = NewForm(), answers As New Dialogs(Dialogs.Choose(folder))
			Source(form, 1)
			Click(form, "toolStripButtonLearn")
			Click(form, "toolStripButton5")
			Click(form, "toolStripButton5")
			' Next, Next, Previous from the first frame leaves the zero-based _activeImage at 1.
			Click(form, "toolStripButton4")
			Assert.Equal(1, Field(form, "_activeImage"))
			' The frame number spinner is one-based: setting it to 4 shows "(4 / 4)".
			DirectCast(Field(form, "toolStripNudFrameNumber"), ToolStripNumericUpDown).Value = 4
			Assert.StartsWith("(4 / 4)", Status(form))
			DirectCast(Field(form, "toolStripNudFrameNumber"), ToolStripNumericUpDown).Value = 1
			Click(form, "toolStripButtonPlay")
			' Playback from frame 1 stops its own timer; Until pumps messages for up to ten
			' seconds, and the test expects the stop on the last frame, zero-based 3.
			Until(Function() Not DirectCast(Field(form, "playTimer"), Timer).Enabled)
			Assert.Equal(3, Field(form, "_activeImage"))
		End Using
	End Sub

	<Fact>
	Public Sub LearnsFromAVideoFileMarkingFramesInvalidAndReloadingThem()
		' Three 320 by 240 frames at 10 per second; only the first has its square at (60, 50),
		' under the selection drawn below.
		Dim video As String = Harness.Video(Path.Combine(NewFolder("video"), "scenes.avi"), New Point(60, 50), New Point(120, 100), New Point(200, 40))
		Using form = NewForm(), answers As New Dialogs(Dialogs.Choose(video))
			Source(form, 2)
			Click(form, "toolStripButtonLearn")
			Assert.IsType(Of VideoLoader)(Field(form, "_imageLoader"))
			Assert.StartsWith("(1 / 3)", Status(form))
			Draw(form, 55, 45, 90)
			Click(form, "toolStripButton5")
			Dim task As LearnTask = DirectCast(Field(form, "_task"), LearnTask)
			Assert.Single(task.ObjectSelections)
			Dim redrawn As Integer = 0
			' Counting Invalidated events shows that marking a frame invalid repaints the view as
			' well as emptying its selections.
			AddHandler Box(form).Invalidated, Sub() redrawn += 1
			Click(form, "toolStripButtonMarkInvalid")
			Assert.Empty(task.ObjectSelections)
			Assert.NotEqual(0, redrawn)
			' An invalid frame is not filled again when it comes back.
			Click(form, "toolStripButton5")
			Click(form, "toolStripButton4")
			Assert.Empty(task.ObjectSelections)
			' Reload undoes the invalid mark, so the frame is filled again with its one selection.
			Click(form, "toolStripButtonReload")
			Assert.Single(task.ObjectSelections)
		End Using
	End Sub

	<Fact>
	Public Sub LearnsFromACameraRecordingShownWhileItRuns()
		Dim camera As String = NewFolder("camera")
		Scenes(camera, New Point(60, 50), New Point(70, 50), New Point(80, 50))
		Dim recording As String = Path.Combine(NewFolder("recording"), "camera.avi")
		' NewForm puts the camera folder in STUB_CAMERAS; OK answers the camera configuration and
		' Choose gives the Save As dialog the recording path.
		Using form = NewForm(cameras:=camera), answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Choose(recording))
			Source(form, 3)
			Click(form, "toolStripButtonLearn")
			Assert.True(DirectCast(Field(form, "panelStopCapturing"), Panel).Visible)
			Until(Function() Box(form).GetImage() IsNot Nothing)
			' Until serves as a message-pumping wait, so the recording gets half a second of
			' frames while the form keeps running.
			Dim ends As DateTime = DateTime.Now.AddMilliseconds(500)
			Until(Function() DateTime.Now > ends)
			' Space, pressed in the view, stops the recording.
			Dim space As Message = Message.Create(Box(form).Handle, &H100, New IntPtr(Keys.Space), IntPtr.Zero)
			CallPrivate(Box(form), "ProcessKeyMessage", space)
			Until(Function() TypeOf Field(form, "_task") Is LearnTask)
			Dim loader As Object = Field(form, "_imageLoader")
			' loader is typed Object, so ImageCount and Filename are bound late at run time.
			Dim count As Integer = loader.ImageCount
			Assert.IsType(Of VideoLoader)(loader)
			Assert.Equal(recording, loader.Filename)
			' The frame count depends on timing, so only a range is checked.
			Assert.InRange(count, 3, 20)
			Assert.StartsWith(String.Format("(1 / {0})", count), Status(form))
			Assert.Equal({"Camera Configuration", "Save As"}, answers.Said)
		End Using
	End Sub

	<Fact>
	Public Sub EditsSelectionsWithTheDrawTransformAndPanTools()
		Dim files As String() = Scenes(NewFolder("edit"), New Point(60, 50))
		Using form = NewForm(), answers As New Dialogs(Dialogs.Choose(files))
			Click(form, "toolStripButtonLearn")
			' Corners (50, 50), (150, 50), (150, 150), (50, 150), closed by clicking (50, 50)
			' again.
			Draw(form, 50, 50, 100)
			Dim selection As ObjectSelection = DirectCast(Field(form, "_task"), LearnTask).ObjectSelections.Active
			' An edge click inserts a corner; Delete removes the picked one.
			Box(form).Tool.OnMouseDown(Box(form), New MouseEventArgs(MouseButtons.Left, 1, 100, 50, 0))
			Assert.Equal(5, selection.GetTransformPoints().Length)
			Box(form).Tool.OnKeyDown(Box(form), New KeyEventArgs(Keys.Delete))
			Assert.Equal(4, selection.GetTransformPoints().Length)

			Dim tool As Tool = Box(form).Tool
			' A drag is a press, one move to the midpoint (integer division), a move to the end
			' and a release.
			Dim drag = Sub(fromX As Integer, fromY As Integer, toX As Integer, toY As Integer)
				tool.OnMouseDown(Box(form), New MouseEventArgs(MouseButtons.Left, 1, fromX, fromY, 0))
				tool.OnMouseMove(Box(form), New MouseEventArgs(MouseButtons.Left, 1, (fromX + toX) \ 2, (fromY + toY) \ 2, 0))
				tool.OnMouseMove(Box(form), New MouseEventArgs(MouseButtons.Left, 1, toX, toY, 0))
				tool.OnMouseUp(Box(form), New MouseEventArgs(MouseButtons.Left, 1, toX, toY, 0))
			End Sub
			' The create/edit tool drags a corner by the pointer's moves, and back.
			drag(50, 50, 40, 35)
			' Corner 0 was (50, 50); the second drag puts it back, restoring the square.
			Assert.Equal(New PointF(40, 35), selection.GetTransformPoints()(0))
			drag(40, 35, 50, 50)

			Click(form, "toolStripButtonTransform")
			tool = Box(form).Tool
			' Inside the shape the transform tool moves it: (30, 10) shifts the centre from (100,
			' 100) to (130, 110).
			drag(100, 100, 130, 110)
			Assert.Equal(New PointF(130, 110), selection.GetCenter())
			' A corner drag scales about the centre: (80, 60) is 50·√2 from it, (60, 40) twice that.
			drag(80, 60, 30, 10)
			' The moved square spans (80, 60) to (180, 160); doubling corner 0's offset (-50, -50)
			' from (130, 110) lands it on (30, 10).
			Assert.Equal(New PointF(30, 10), selection.GetTransformPoints()(0))
			Assert.Equal(New PointF(130, 110), selection.GetCenter())
			' Outside the shape the drag rotates it: a quarter turn about the centre.
			drag(330, 110, 130, 310)
			Dim corner As PointF = selection.GetTransformPoints()(0)
			' The third argument compares to one decimal place.
			Assert.Equal(230, corner.X, 1)
			Assert.Equal(10, corner.Y, 1)
			' With no active selection a click picks the one it hits.
			DirectCast(Field(form, "_task"), LearnTask).ObjectSelections.Active = Nothing
			' A click with no movement at the centre only picks the selection under it.
			drag(130, 110, 130, 110)

			Click(form, "toolStripButtonPan")
			Assert.Equal(Cursors.Hand, Box(form).Cursor)
			Assert.Same(selection, DirectCast(Field(form, "_task"), LearnTask).ObjectSelections.Active)
		End Using
	End Sub

End Class
