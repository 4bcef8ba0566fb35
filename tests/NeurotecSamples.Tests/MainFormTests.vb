Imports System.Drawing
Imports System.Windows.Forms
Imports Neurotec.SentiSight
Imports Xunit

''' <summary>
''' Each test keeps its data folder across several NewForm calls, so a later form reads what an
''' earlier one saved.
''' </summary>
Public Class MainFormTests

	<Fact>
	Public Sub ModelListRemovesAndClearsModelsKeptAcrossRestarts()
		Dim data As String = NewFolder("data")
		Dim file As String = Scenes(NewFolder("models"), New Point(60, 50))(0)
		Using form = NewForm(data)
			Learn(form, "cup", file)
			Learn(form, "mug", file)
			' The same file is learned three times under three IDs into the shared data folder.
			Learn(form, "jar", file)
		End Using
		' In order: OK for the no-selection message, Yes to remove, Yes to clear all, OK for the
		' empty-database message.
		Using form = NewForm(data), answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Press("Yes"), Dialogs.Press("Yes"), Dialogs.Press("OK"))
			Assert.Equal("cup+,mug+,jar+", Models(form))
			' With no model selected, Remove only shows a message.
			Click(form, "removeFromDatabaseMenuItem")
			' Index 1 is mug, the second of cup, mug, jar.
			DirectCast(CallPrivate(form, "GetModelCheckList"), CheckedListBox).SelectedIndex = 1
			Click(form, "removeFromDatabaseMenuItem")
			Assert.Equal("cup+,jar+", Models(form))
			Click(form, "clearDatabaseMenuItem")
			' The second Clear finds the database already empty.
			Click(form, "clearDatabaseMenuItem")
			Assert.Equal({"Please select a model from database", "Do you want to remove selected model from the database?",
				"Do you want to remove all models from the database?", "There are no models in the database."}, answers.Said)
		End Using
		Using form = NewForm(data)
			' A third start lists no models, so the clear reached the stored database.
			Assert.Equal("", Models(form))
		End Using
	End Sub

	<Fact>
	Public Sub OptionsReachTheEngineAndTheFileThatTheNextStartReads()
		Dim data As String = NewFolder("data")
		' A fresh engine supplies the default values the reset should restore.
		Dim defaults As New SEEngine()
		Dim change = Sub(dialog As Form)
			DirectCast(Field(dialog, "matchingThresholdUpDown"), NumericUpDown).Value = 42
			DirectCast(Field(dialog, "nudRecPeriod"), NumericUpDown).Value = 7
			DirectCast(Field(dialog, "chbRecUseColorInfo"), CheckBox).Checked = True
			Dialogs.Press("OK")(dialog)
		End Sub
		' change sets three options by their private control names and presses OK.
		Using form = NewForm(data), answers As New Dialogs(change)
			Click(form, "optionsToolStripMenuItem")
			Dim engine As SEEngine = DirectCast(Field(form, "_engine"), SEEngine)
			Assert.Equal(42, engine.Recognition.Threshold)
			Assert.Equal(7, engine.Recognition.TrackingRecognitionPeriod)
		End Using
		' Reset leaves the dialog open, and Cancel then closes it.
		Dim reset = Sub(dialog As Form)
			Dialogs.Press("Reset")(dialog)
			Dialogs.Press("Cancel")(dialog)
		End Sub
		Using form = NewForm(data), answers As New Dialogs(reset)
			Dim engine As SEEngine = DirectCast(Field(form, "_engine"), SEEngine)
			' The second start reads back the values the first one stored under data.
			Assert.Equal(42, engine.Recognition.Threshold)
			Assert.Equal(7, engine.Recognition.TrackingRecognitionPeriod)
			Assert.True(engine.Recognition.UseColorInformation)
			Click(form, "optionsToolStripMenuItem")
			' The test expects Reset to restore the engine's defaults even though Cancel then
			' closes the dialog.
			Assert.Equal(defaults.Recognition.Threshold, engine.Recognition.Threshold)
			Assert.Equal(defaults.Recognition.TrackingRecognitionPeriod, engine.Recognition.TrackingRecognitionPeriod)
		End Using
		Using form = NewForm(data)
			' The third start reads the default colour setting back, so the reset values were
			' stored too.
			Assert.Equal(defaults.Recognition.UseColorInformation, DirectCast(Field(form, "_engine"), SEEngine).Recognition.UseColorInformation)
		End Using
	End Sub

	<Fact>
	Public Sub AboutBoxNoCamerasAndExit()
		' Three OKs: the About box and two "No cameras found!" messages.
		Using form = NewForm(), answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Press("OK"), Dialogs.Press("OK"))
			Click(form, "aboutToolStripMenuItem")
			' NewForm without cameras passes Nothing, which deletes STUB_CAMERAS, so the camera
			' source has no cameras for Learn and Live.
			Source(form, 3)
			Click(form, "toolStripButtonLearn")
			Click(form, "toolStripButtonLive")
			Assert.Equal({"About NeurotecSamples", "No cameras found!", "No cameras found!"}, answers.Said)
			Click(form, "exitToolStripMenuItem")
			' Exit disposes the form before the Using ends.
			Assert.True(form.IsDisposed)
		End Using
	End Sub

End Class
