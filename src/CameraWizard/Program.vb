' Entry point: obtains the SentiSight license, runs MainForm until it closes, then releases the
' license.
Imports System.Drawing
Imports System.Windows.Forms
Imports Neurotec
Imports Neurotec.IO
Imports Neurotec.Images
Imports Neurotec.Samples.WizardPages
Imports Neurotec.Gui
Imports Neurotec.Licensing

Friend NotInheritable Class Program
	Private Sub New()
	End Sub

	' The main entry point for the application.
	<STAThread()> _
	Public Shared Sub Main()
		Try
			' A False result means none of the requested components were obtained, so the app
			' shows a message and exits without creating any form.
			If Not NLicense.ObtainComponents("/local", 5000, "SentiSight") Then
				MessageBox.Show(String.Format("Could not obtain licenses for any of components: {0}", "SentiSight"))
				Return
			End If
		Catch ex As Exception
			Dim message As String = String.Format("Failed to obtain licenses for components." & vbLf & "Error message: {0}", ex.Message)
			' An IOException gets an extra hint that points to the licensing service.
			If TypeOf ex Is System.IO.IOException Then
				message += vbLf & "(Probably licensing service is not running. Use Activation Wizard to figure it out.)"
			End If
			MessageBox.Show(message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return
		End Try

		Try
			Application.EnableVisualStyles()
			Application.SetCompatibleTextRenderingDefault(False)
			Application.Run(New MainForm())
		Finally
			' This sits in Finally so the license is released even if the form throws.
			NLicense.ReleaseComponents("SentiSight")
		End Try
	End Sub
End Class
