Imports System.Text.RegularExpressions
Imports Neurotec.Samples.Controls
Imports Xunit

''' <summary>
''' The camera wizard run from MainForm, page by page, as a user runs it.
''' </summary>
Public Class WizardTests
	Private Shared Function Pixel(view As BitmapView, p As Point) As Color
		Return view.Image.GetPixel(p.X, p.Y)
	End Function

	Private Shared Function Near(a As Color, b As Color) As Boolean
		Return Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B) <= 12
	End Function

	<Fact>
	Public Sub CameraSelection()
		Using wizard As New Wizard(withCamera:=False)
			Assert.Equal("wpCameraNotFound", wizard.Page)
		End Using
		Using wizard As New Wizard()
			Dim cameras As ListView = wizard.Find(Of ListView)("listViewCameras")
			Assert.Equal(New String() {Global.System.IO.Path.GetFileName(wizard.Folder)}, cameras.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
			Assert.False(wizard.Find(Of Button)("btnSelectCameraNext").Enabled)
			wizard.SelectCamera()
			' A frame that cannot be read stops the camera with its error.
			Dim closed As Func(Of Boolean) = Wizard.CloseBox("")
			Global.System.IO.File.WriteAllText(Global.System.IO.Path.Combine(wizard.Folder, "frame.png"), "not an image")
			Wizard.Until(closed)
			Dim thread As Object = GetType(MainForm).GetField("_cameraThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(wizard.Form)
			Assert.False(thread.Camera.IsCapturing)
		End Using
	End Sub

	<Fact>
	Public Sub BackgroundAccumulation()
		Using wizard As New Wizard()
			wizard.SelectCamera()
			wizard.Frames("bvHolderBackground", 12)
			Using background As Bitmap = Wizard.Draw(Wizard.Scene.Background)
				Dim view As BitmapView = wizard.Find(Of BitmapView)("bvHolderBackground")
				For Each p As Point In {New Point(0, 0), New Point(25, 17), New Point(135, 90), Wizard.ObjectCenter}
					Assert.True(Near(background.GetPixel(p.X, p.Y), Pixel(view, p)), p.ToString())
				Next
			End Using
			' The holder's background page has no next page: it stays until Next.
			Assert.Equal("wpLearnHolderBackground", wizard.Page)
		End Using
	End Sub

	<Fact>
	Public Sub HolderLearning()
		Using wizard As New Wizard()
			wizard.CountFrames()
			wizard.SelectCamera()
			wizard.Frames("bvHolderBackground", 12)
			wizard.Click("btnLearnBackgroundNext")
			wizard.Click("btnHolderInstructionsNext")
			' Frames with nothing before the background are not counted.
			wizard.Frames("bvRawHolderView", 5)
			Dim status As Label = wizard.Find(Of Label)("lblHolderRemaining")
			Assert.Equal("Rotate holder in front of camera", status.Text)
			Assert.Equal("wpLearnHolder", wizard.Page)

			wizard.Show(Wizard.Scene.Holder)
			Wizard.Until(Function() status.Text = "2 frames left")
			Dim holder As BitmapView = wizard.Find(Of BitmapView)("bvHolderView")
			Assert.True(Near(Color.SteelBlue, Pixel(holder, New Point(80, 100))))
			Assert.Equal(Color.Black.ToArgb(), Pixel(holder, New Point(20, 100)).ToArgb())
			Wizard.Until(Function() wizard.Page = "wpLearnModelInstructions")
		End Using
	End Sub

	<Fact>
	Public Sub ModelLearning()
		Using wizard As New Wizard()
			wizard.CountFrames()
			wizard.SelectCamera()
			wizard.LearnHolder()
			wizard.LearnModel(Wizard.Scene.ObjectOnHolder)
			' The object is cut out of its background and its holder, whose model the holder page
			' handed on.
			Dim model As BitmapView = wizard.Find(Of BitmapView)("bvModelView")
			Assert.True(Near(Color.Crimson, Pixel(model, New Point(62, 48))))
			Assert.Equal(Color.Black.ToArgb(), Pixel(model, New Point(80, 100)).ToArgb())
			Assert.Equal(Color.Black.ToArgb(), Pixel(model, New Point(20, 100)).ToArgb())
			Assert.Equal("Model 1", wizard.Find(Of TextBox)("textBoxModelName").Text)
			Assert.Equal(New String() {"Model 1"}, wizard.Find(Of ListView)("lvModels").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
		End Using
	End Sub

	<Fact>
	Public Sub RecognitionWithTracking()
		Using wizard As New Wizard()
			wizard.CountFrames(tracking:=True)
			wizard.SelectCamera()
			wizard.LearnHolder()
			wizard.LearnModel(Wizard.Scene.ObjectOnHolder)
			wizard.Click("btnSaveModelNext")
			Assert.Equal("wpRecognition", wizard.Page)
			Dim log As TextBox = wizard.Find(Of TextBox)("textBoxRecognitionLog")
			Wizard.Until(Function() log.Text.StartsWith("4. "))
			' The first frame is recognized in full, the next ones tracked: all mark the object.
			Dim marks As MatchCollection = Regex.Matches(log.Text, "Model 1 - Similarity: [\d.]+, X: (\d+), Y: (\d+)")
			Assert.True(marks.Count >= 4)
			For Each mark As Match In marks
				Assert.InRange(CInt(mark.Groups(1).Value), Wizard.ObjectCenter.X - 6, Wizard.ObjectCenter.X + 6)
				Assert.InRange(CInt(mark.Groups(2).Value), Wizard.ObjectCenter.Y - 6, Wizard.ObjectCenter.Y + 6)
			Next

			' Frames without the object add nothing; the count goes on from the last entry.
			wizard.Show(Wizard.Scene.Holder)
			wizard.Frames("bvRecognition", 3)
			Dim entries As Integer = Regex.Matches(log.Text, "Detected objects").Count
			wizard.Frames("bvRecognition", 5)
			Assert.Equal(entries, Regex.Matches(log.Text, "Detected objects").Count)
			wizard.Show(Wizard.Scene.ObjectOnHolder)
			Wizard.Until(Function() log.Text.StartsWith((entries + 1) & ". "))
		End Using
	End Sub

	<Fact>
	Public Sub LearningErrorReturnsToInstructions()
		Using wizard As New Wizard()
			wizard.CountFrames()
			wizard.SelectCamera()
			wizard.LearnHolder()
			wizard.Click("btnLearnModelNext")
			Wizard.Until(Function() wizard.Page = "wpLearnModel")
			' A frame of another size than the background's cannot be separated.
			Dim closed As Func(Of Boolean) = Wizard.CloseBox("Error")
			wizard.Show(Wizard.Scene.ObjectOnHolder, 200)
			Wizard.Until(closed)
			Wizard.Until(Function() wizard.Page = "wpLearnModelInstructions")
		End Using
	End Sub

	<Fact>
	Public Sub OptionsDialog()
		Using wizard As New Wizard()
			Dim threshold As Integer = 0
			wizard.Options(Sub(dialog)
							   threshold = Wizard.Control(Of TrackBar)(dialog, "trackBarThreshold").Value
							   Wizard.Control(Of TrackBar)(dialog, "trackBarThreshold").Value = threshold + 7
							   Wizard.Control(Of RadioButton)(dialog, "rbFrameCount").Checked = True
						   End Sub, False)
			' Closed without saving: nothing changed.
			wizard.Options(Sub(dialog)
							   Assert.Equal(threshold, Wizard.Control(Of TrackBar)(dialog, "trackBarThreshold").Value)
							   Assert.True(Wizard.Control(Of RadioButton)(dialog, "rbTime").Checked)
							   Wizard.Control(Of TrackBar)(dialog, "trackBarThreshold").Value = threshold + 7
							   Wizard.Control(Of CheckBox)(dialog, "chLowSpeed").Checked = True
							   Wizard.Control(Of NumericUpDown)(dialog, "nudPeriod").Value = 40
						   End Sub, True)
			' Saved: the dialog opens with what was saved.
			wizard.Options(Sub(dialog)
							   Assert.Equal(threshold + 7, Wizard.Control(Of TrackBar)(dialog, "trackBarThreshold").Value)
							   Assert.True(Wizard.Control(Of CheckBox)(dialog, "chLowSpeed").Checked)
							   Assert.Equal(40D, Wizard.Control(Of NumericUpDown)(dialog, "nudPeriod").Value)
						   End Sub, False)
		End Using
	End Sub

	''' <summary>
	''' Back and forth: learn more from the save page, a second model under a name of its own, and
	''' recognition of the one shown.
	''' </summary>
	<Fact>
	Public Sub LearningMoreModels()
		Using wizard As New Wizard()
			wizard.CountFrames()
			wizard.SelectCamera()
			wizard.LearnHolder()
			wizard.LearnModel(Wizard.Scene.ObjectOnHolder)
			wizard.Click("btnLearnMore")
			Assert.Equal("wpLearnModelInstructions", wizard.Page)
			wizard.LearnModel(Wizard.Scene.OtherOnHolder)
			Assert.Equal("Model 2", wizard.Find(Of TextBox)("textBoxModelName").Text)
			wizard.Find(Of TextBox)("textBoxModelName").Text = "  Other  "
			wizard.Click("buttonSetName")
			Assert.Equal(New String() {"Model 1", "Other"}, wizard.Find(Of ListView)("lvModels").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).ToArray())
			wizard.Click("btnSaveModelNext")
			Dim log As TextBox = wizard.Find(Of TextBox)("textBoxRecognitionLog")
			Wizard.Until(Function() log.Text.StartsWith("2. "))
			Assert.Contains("   Other - Similarity", log.Text)
			Assert.DoesNotContain("Model 1 - ", log.Text)

			' Recognition hands back to learning, which starts a new model; recognition stops.
			wizard.Click("btnRecognitionLearnMore")
			Dim seen As String = log.Text
			wizard.LearnModel(Wizard.Scene.ObjectOnHolder)
			Assert.Equal("Model 3", wizard.Find(Of TextBox)("textBoxModelName").Text)
			Assert.Equal(seen, log.Text)
		End Using
	End Sub
End Class
