' Obtains the SentiSight license from the local licensing service, reporting failure and exiting
' without it. It then runs the main form and returns the license afterwards.
Imports System.IO
Imports Neurotec.Licensing

Friend NotInheritable Class Program
	Private Sub New()
	End Sub

	''' <summary>
	''' The main entry point for the application.
	''' </summary>
	<STAThread()> _
	Public Shared Sub Main()
		Try
			If Not NLicense.ObtainComponents("/local", 5000, "SentiSight") Then
				MessageBox.Show(String.Format("Could not obtain licenses for any of components: {0}", "SentiSight"))
				Return
			End If
		Catch ex As Exception
			Dim msg As String = String.Format("Failed to obtain licenses for components." & ControlChars.Lf & "Error message: {0}", ex.Message)
			' An IOException adds a hint that the licensing service may be down.
			If TypeOf ex Is IOException Then
				msg += ControlChars.Lf + "(Probably licensing service is not running. Use Activation Wizard to figure it out.)"
			End If
			MessageBox.Show(msg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return
		End Try

		Try
			Application.EnableVisualStyles()
			Application.SetCompatibleTextRenderingDefault(False)
			Application.Run(New Forms.MainForm())
		Finally
			' Sits in Finally so the license is released even if the message loop throws.
			NLicense.ReleaseComponents("SentiSight")
		End Try
	End Sub
End Class
