' Base plumbing for wizard pages. Each page ties itself to one tab of a shared TabControl and
' turns that tab's Selected and Deselected events into OnEnter and OnLeave. It also owns a
' one-second WinForms timer that calls OnTimerTick. StartTimer, StopTimer and SelectWizardPage can
' be called from any thread, because they re-run themselves on the tab's UI thread through Invoke.
Imports System.Windows.Forms

Namespace WizardPages
	''' <summary>
	''' These delegate types let the methods below pass themselves to Control.Invoke.
	''' </summary>
	Friend Delegate Sub CallMethod()
	Friend Delegate Sub ImageReceived(image As Neurotec.Images.NImage)
	Friend Delegate Sub SetPage(name As String)

	''' <summary>
	''' Wraps a tab page. The wizard's selecting and leaving it call OnEnter and OnLeave, and a timer drives
	''' OnTimerTick.
	''' </summary>
	Public Class WizardPage
		Protected ReadOnly _wizardControl As TabControl
		''' <summary>
		''' A Forms timer, so OnTimerTick runs on the UI thread.
		''' </summary>
		Protected ReadOnly _timer As Timer

		Protected TabPage As TabPage

		Public Sub New(wizardControl As TabControl, page As TabPage)
			_wizardControl = wizardControl
			TabPage = page
			_timer = New Timer()
			_timer.Interval = 1000
			AddHandler _timer.Tick, AddressOf OnTimerTick
			_timer.Enabled = False
			' Every page subscribes to the same TabControl, so the filter makes each page react
			' only to its own tab.
			AddHandler wizardControl.Selected, Sub(sender, e) If e.TabPage Is page Then OnTabPageEnter(sender, e)
			AddHandler wizardControl.Deselected, Sub(sender, e) If e.TabPage Is page Then OnTabPageLeave(sender, e)
		End Sub

		Public Sub StartTimer()
			If TabPage.InvokeRequired Then
				Dim d As New CallMethod(AddressOf StartTimer)
				TabPage.Invoke(d)
			Else
				_timer.Start()
				_timer.Enabled = True
			End If
		End Sub

		Public Sub StopTimer()
			If TabPage.InvokeRequired Then
				Dim d As New CallMethod(AddressOf StopTimer)
				TabPage.Invoke(d)
			Else
				_timer.Stop()
				_timer.Enabled = False
			End If
		End Sub

		Public Sub SelectWizardPage(name As String)
			If TabPage.InvokeRequired Then
				Dim sp As New SetPage(AddressOf SelectWizardPage)
				TabPage.Invoke(sp, name)
			Else
				' SelectTab raises Deselected and then Selected during this call, so the current
				' page's OnLeave and the target's OnEnter run before it returns.
				_wizardControl.SelectTab(name)
			End If
		End Sub

		Public Overridable Sub OnEnter()
		End Sub

		Public Overridable Sub OnLeave()
		End Sub

		Private Sub OnTabPageEnter(sender As Object, e As EventArgs)
			OnEnter()
		End Sub

		Private Sub OnTabPageLeave(sender As Object, e As EventArgs)
			OnLeave()
		End Sub

		Protected Overridable Sub OnTimerTick(sender As Object, e As EventArgs)
		End Sub
	End Class
End Namespace
