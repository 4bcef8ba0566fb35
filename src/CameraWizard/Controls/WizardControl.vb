' Makes a TabControl that can hide its tab strip so its pages serve as wizard steps. Turning
' HideTabs on sets Multiline, and the Multiline override reports true for as long as tabs are
' hidden. DisplayRectangle then gives pages the whole control. Otherwise it works out the page
' area from the tab strip's thickness.
Imports System.ComponentModel

Namespace Controls

	<ToolboxBitmap(GetType(System.Windows.Forms.TabControl))> _
	Public Class WizardControl
		Inherits System.Windows.Forms.TabControl
		Private _hideTabs As Boolean

		Public Sub New()
		End Sub

		<RefreshProperties(RefreshProperties.All), DefaultValue(False)> _
		Public Property HideTabs() As Boolean
			Get
				Return _hideTabs
			End Get
			Set(ByVal value As Boolean)
				If _hideTabs <> value Then
					_hideTabs = value
					If value Then
						' Turning HideTabs off leaves Multiline as it is.
						Multiline = True
					End If
					UpdateStyles()
				End If
			End Set
		End Property

		<RefreshProperties(RefreshProperties.All)> _
		Public Shadows Property Multiline() As Boolean
			Get
				Return HideTabs OrElse MyBase.Multiline
			End Get
			Set(ByVal value As Boolean)
				MyBase.Multiline = HideTabs OrElse value
			End Set
		End Property

		Public Overrides ReadOnly Property DisplayRectangle() As Rectangle
			Get
				If HideTabs Then
					Return New Rectangle(0, 0, Width, Height)
				End If
				' Top and Bottom sit before Left and Right in the enum, so horizontal strips use
				' ItemSize.Height and vertical ones use ItemSize.Width.
				Dim tabHeight As Integer = CInt(IIf(Alignment <= TabAlignment.Bottom, ItemSize.Height, ItemSize.Width))
				' For example, Normal appearance with a thickness of 20 and two rows gives
				' 5+40=45, while button appearance gives (3+20)×2=46.
				Dim tabLength As Integer = CInt(IIf(Appearance = TabAppearance.Normal, 5 + tabHeight * RowCount, (3 + tabHeight) * RowCount))
				Select Case Alignment
					Case TabAlignment.Bottom
						Return New Rectangle(4, 4, Width - 8, Height - tabLength - 4)
					Case TabAlignment.Left
						Return New Rectangle(tabLength, 4, Width - tabLength - 4, Height - 8)
					Case TabAlignment.Right
						Return New Rectangle(4, 4, Width - tabLength - 4, Height - 8)
					Case Else
						' Top alignment: on 300×200 with tabLength 45, the result is
						' (4,45,292,151).
						Return New Rectangle(4, tabLength, Width - 8, Height - tabLength - 4)
				End Select
			End Get
		End Property
	End Class
End Namespace
