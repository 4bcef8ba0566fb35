' Defines the base for image tasks: subclasses must supply an image count and the current image's
' object selections. The other hooks default to doing nothing, allowing the close, or reporting a
' key as unhandled. The overloads without a quality string forward to the overridable versions and
' discard the string.
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.Samples.Controls

Namespace Tasks
	Public MustInherit Class Task
		Implements IDisposable

		Public MustOverride ReadOnly Property Count() As Integer

		Public Overridable Function OnKey() As Boolean
			Return False
		End Function

		Public Overridable Sub OnCheckedChanged(index As Integer, [check] As Boolean)
		End Sub

		Public Function OnClose(window As IWin32Window, canCancel As Boolean) As Boolean
			Dim quality As String = Nothing
			Return OnClose(window, canCancel, quality)
		End Function

		''' <summary>
		''' Returning True lets the close proceed; LearnTask returns False to keep itself open.
		''' </summary>
		Public Overridable Function OnClose(window As IWin32Window, canCancel As Boolean, <System.Runtime.InteropServices.Out()> ByRef qualityString As String) As Boolean
			qualityString = Nothing
			Return True
		End Function

		Public Sub SetCurrentImage(imageIndex As Integer, image As NImage)
			Dim quality As String = Nothing
			SetCurrentImage(imageIndex, image, quality)
		End Sub

		Public Overridable Sub SetCurrentImage(imageIndex As Integer, image As NImage, <System.Runtime.InteropServices.Out()> ByRef qualityString As String)
			qualityString = Nothing
		End Sub

		Public MustOverride ReadOnly Property ObjectSelections() As ObjectSelections

		Public Overridable Sub ClearObjectSelections()
		End Sub

		Public Overridable Sub ClearFrame()
		End Sub

		Public Overridable Sub ReloadFrame()
		End Sub

		Public Overridable Sub Dispose() Implements IDisposable.Dispose
		End Sub

	End Class
End Namespace
