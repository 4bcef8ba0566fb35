Imports System.Drawing
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.SentiSight
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Source
Imports Neurotec.Samples.Tasks
Imports Xunit

''' <summary>
''' These tests work on selections, tasks and the engine directly, mostly without a form.
''' </summary>
Public Class RuleTests

	''' <summary>
	''' A square of side size whose corners run clockwise from (x, y).
	''' </summary>
	Private Shared Function Region(x As Single, y As Single, size As Single) As ObjectSelection
		Return New ObjectSelection(0, 0, ObjectSelection.ShapeFromPoints({New PointF(x, y), New PointF(x + size, y), New PointF(x + size, y + size), New PointF(x, y + size)}), True)
	End Function

	<Fact>
	Public Sub CommitAddsNewShapesReplacesEditedRegionsAndDropsRejectedOnes()
		' Scene(60, 50) has its gold square at (60, 50)–(140, 130) and its disc at ((60 + 160) Mod
		' 260, (50 + 100) Mod 180) = (220, 150), 60 across.
		Using engine As New SEEngine(), bitmap As Bitmap = Scene(60, 50), image As NImage = NImage.FromBitmap(bitmap)
			Dim model As SEModel = engine.CreateModel()
			' cup encloses the square; blank, (5, 150)–(45, 190), covers only background.
			Dim cup As ObjectSelection = Region(55, 45, 90), blank As ObjectSelection = Region(5, 150, 40)
			Dim selections As New ObjectSelections() From {cup, blank}
			Dim quality As String = Nothing
			selections.Commit(engine, model, image, quality)
			Assert.Matches("^\d+, NothingToLearn$", quality)
			' The first commit drops blank, keeps and commits cup, and reports its quality with
			' NothingToLearn.
			Assert.Equal({cup}, selections)
			Assert.True(cup.IsCommited)
			Assert.Single(engine.Recognition.GetModelIds())
			Dim first As UInteger = cup.Id

			selections.Commit(engine, model, image, quality)
			' Committing again with nothing changed leaves quality Nothing and cup's ID unchanged.
			Assert.Null(quality)
			Assert.Equal(first, cup.Id)

			cup.Translate(3, 0)
			' After a 3-pixel move cup counts as edited, so Commit replaces its region: a new ID,
			' the old one gone from the model, still one model in recognition.
			selections.Commit(engine, model, image, quality)
			Assert.Matches("^\d+$", quality)
			Assert.NotEqual(first, cup.Id)
			Assert.ThrowsAny(Of Exception)(Function() model.GetQuality(first))
			Assert.Single(engine.Recognition.GetModelIds())
		End Using
	End Sub

	<Fact>
	Public Sub DeleteActiveSelectionTakesCommittedRegionsOutOfTheModel()
		Using engine As New SEEngine(), bitmap As Bitmap = Scene(60, 50), image As NImage = NImage.FromBitmap(bitmap)
			Dim model As SEModel = engine.CreateModel()
			' disc, (215, 145)–(285, 215), encloses the scene's disc at (220, 150)–(280, 210).
			Dim cup As ObjectSelection = Region(55, 45, 90), disc As ObjectSelection = Region(215, 145, 70)
			Dim selections As New ObjectSelections() From {cup, disc}
			Dim quality As String = Nothing
			selections.Commit(engine, model, image, quality)
			selections.Active = cup
			' Deleting committed cup takes its region out of the model and makes disc the active
			' selection.
			selections.DeleteActiveSelection(engine, model, engine)
			Assert.Equal({disc}, selections)
			Assert.Same(disc, selections.Active)
			Assert.ThrowsAny(Of Exception)(Function() model.GetQuality(cup.Id))
			Assert.Single(engine.Recognition.GetModelIds())

			' An uncommitted selection only leaves the list.
			Dim drawn As ObjectSelection = Region(10, 10, 30)
			selections.Add(drawn)
			selections.Active = drawn
			selections.DeleteActiveSelection(engine, model, engine)
			Assert.Equal({disc}, selections)
			' disc's region keeps a quality from 1 to 100 after the uncommitted delete.
			Assert.InRange(model.GetQuality(disc.Id), 1, 100)

			' Without the last region, edited since its commit, the model is left empty and out of recognition.
			disc.Translate(3, 0)
			' The test expects disc to be active again once drawn is deleted.
			selections.DeleteActiveSelection(engine, model, engine)
			Assert.Empty(selections)
			Assert.True(model.IsEmpty)
			Assert.Empty(engine.Recognition.GetModelIds())
		End Using
	End Sub

	<Fact>
	Public Sub MovingToAFrameWithoutImageCommitsTheFrameLeft()
		Using engine As New SEEngine(), bitmap As Bitmap = Scene(60, 50), image As NImage = NImage.FromBitmap(bitmap)
			' LearnTask is built through Activator with engine, 2 and Nothing as constructor
			' arguments.
			Dim task As LearnTask = DirectCast(Activator.CreateInstance(GetType(LearnTask), engine, 2, Nothing), LearnTask)
			Dim quality As String = Nothing
			task.SetCurrentImage(0, image, quality)
			task.ObjectSelections.Add(Region(55, 45, 90))
			task.SetCurrentImage(1, Nothing, quality)
			' Leaving frame 0 for a frame without an image still commits its selection and sets a
			' numeric quality.
			Assert.Matches("^\d+$", quality)
			task.Dispose()
		End Using
	End Sub

	<Fact>
	Public Sub ClosingALearnTaskAsksToSaveAndRefusesEmptyOrTakenIds()
		Dim files As String() = Scenes(NewFolder("close"), New Point(60, 50))
		Using form = NewForm()
			Learn(form, "cup", files(0))
			' Answers in order: Open, the empty-model message, Yes to save, an empty ID and its
			' refusal, the taken ID cup and its refusal, Cancel at the third ID, Cancel at the
			' next save question, then No and Cancel at Open.
			Using answers As New Dialogs(Dialogs.Choose(files), Dialogs.Press("OK"),
				Dialogs.Press("Yes"), Dialogs.Enter(""), Dialogs.Press("OK"), Dialogs.Enter("cup"), Dialogs.Press("OK"), Dialogs.Press("Cancel"),
				Dialogs.Press("Cancel"),
				Dialogs.Press("No"), Dialogs.Press("Cancel"))
				Click(form, "toolStripButtonLearn")
				Dim task As Object = Field(form, "_task")
				Click(form, "addToDatabaseMenuItem")
				Draw(form, 55, 45, 90)
				' Recognize asks to save the drawn shape; the refused IDs and the final Cancel
				' leave it unsaved.
				Click(form, "toolStripButtonRecognize")
				Click(form, "toolStripButtonLearn")
				' Cancel at the save question keeps the same learn task.
				Assert.Same(task, Field(form, "_task"))
				Click(form, "toolStripButtonLearn")
				' No discards the model, and Cancel at Open leaves no task.
				Assert.Null(Field(form, "_task"))
				Assert.Equal({"Open", "Model is empty. Please add at least one shape to model.",
					"Do you want to save the model?", "Enter ID", "Empty identifier is not allowed.", "Enter ID", "Model with such identifier already exist. Please enter a different one.", "Enter ID",
					"Do you want to save the model?",
					"Do you want to save the model?", "Open"}, answers.Said)
			End Using
			' Only the model learned first is stored.
			Assert.Equal("cup+", Models(form))
		End Using
	End Sub

	<Fact>
	Public Sub ACancelledRecordingStopsTheCameraAndClosingEndsARunningOne()
		Dim camera As String = NewFolder("camera")
		Scenes(camera, New Point(60, 50), New Point(70, 50))
		Dim recording As String = System.IO.Path.Combine(NewFolder("recording"), "closed.avi")
		' OK configures the camera and Cancel declines Save As; the second Learn gets OK and the
		' recording path.
		Using form = NewForm(cameras:=camera), answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Press("Cancel"), Dialogs.Press("OK"), Dialogs.Choose(recording))
			Source(form, 3)
			Click(form, "toolStripButtonLearn")
			Dim thread As CameraThread = DirectCast(Field(form, "_cameraThread"), CameraThread)
			Assert.False(thread.Camera.IsCapturing)
			' Declining Save As leaves the camera stopped and the stop panel hidden.
			Assert.False(DirectCast(Field(form, "panelStopCapturing"), Panel).Visible)
			Click(form, "toolStripButtonLearn")
			Until(Function() Box(form).GetImage() IsNot Nothing)
			' Closing the form during the recording stops the camera and clears the task.
			form.Close()
			Assert.False(thread.Camera.IsCapturing)
			Assert.Null(Field(form, "_task"))
			Dim loader As Object = Activator.CreateInstance(GetType(VideoLoader), recording)
			' The closed recording must load again as a video of 1 to 20 frames; Load and
			' ImageCount are bound late.
			Assert.True(loader.Load())
			Assert.InRange(CInt(loader.ImageCount), 1, 20)
		End Using
	End Sub

	<Fact>
	Public Sub FrameIndexIsClampedAndNavigationFollowsIt()
		Dim folder As String = NewFolder("frames")
		Dim files As String() = Scenes(folder, New Point(10, 10), New Point(40, 20), New Point(70, 30))
		' buttons reads Previous, Next, Play as "True"/"False" joined by commas.
		Dim buttons = Function(form As Forms.MainForm) String.Join(",",
			DirectCast(Field(form, "toolStripButton4"), ToolStripItem).Enabled, DirectCast(Field(form, "toolStripButton5"), ToolStripItem).Enabled,
			DirectCast(Field(form, "toolStripButtonPlay"), ToolStripItem).Enabled)
		Using form = NewForm(), answers As New Dialogs(Dialogs.Choose(folder), Dialogs.Choose(files(1)))
			Source(form, 1)
			Click(form, "toolStripButtonLearn")
			Assert.Equal("False,True,True", buttons(form))
			CallPrivate(form, "ActiveImageChange", 7)
			' Index 7 is clamped to 2, the last of three frames.
			Assert.Equal(2, Field(form, "_activeImage"))
			Assert.StartsWith("(3 / 3)", Status(form))
			CallPrivate(form, "SetNavigationButtons")
			' SetNavigationButtons is called directly; on the last frame Next is disabled.
			Assert.Equal("True,False,True", buttons(form))
			' -1 is clamped to 0, so Next then reaches the middle frame, where all three buttons
			' are enabled.
			CallPrivate(form, "ActiveImageChange", -1)
			Click(form, "toolStripButton5")
			Assert.Equal("True,True,True", buttons(form))

			Source(form, 0)
			Click(form, "toolStripButtonLearn")
			' A single image file leaves Previous, Next and Play all disabled.
			Assert.Equal("False,False,False", buttons(form))
		End Using
	End Sub

End Class
