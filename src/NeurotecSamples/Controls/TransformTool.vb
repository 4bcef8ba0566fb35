' Moves, scales or rotates the active selection by dragging, and picks a selection on click. The
' mode is chosen at mouse down from the pointer position: within 5 pixels of a vertex scales,
' inside the shape moves, and anywhere else rotates. Each mouse move applies only the change since
' the previous move and then stores the new position, so the steps add up to the whole drag. Mouse
' up picks the hit selection with the nearest center, unless the drag made two or more changes.
Imports System.IO
Imports System.Windows.Forms
Imports Neurotec.SentiSight

Namespace Controls
	Public Class TransformTool
		Inherits Tool
		Private ReadOnly _rotateCursor As Cursor
		Private ReadOnly _moveCursor As Cursor
		Private _objectSelections As ObjectSelections
		Private _transformation As Transformation
		Private _startPosition As Point
		Private _center As PointF
		Private _cursorAngle As Double
		Private _changeCounter As Integer = 0

		Public Sub New(objectSelectionBox As ObjectSelectionBox)
			MyBase.New(objectSelectionBox)
            _rotateCursor = New Cursor(New MemoryStream(My.Resources.Rotate, False))
            _moveCursor = New Cursor(New MemoryStream(My.Resources.Size, False))
		End Sub

		Public Overrides Sub Activate(selections As ObjectSelections)
			_objectSelections = selections
		End Sub

		Private Shared Function Distance(x As Double, y As Double) As Double
			Return Math.Sqrt(x * x + y * y)
		End Function

		Public Overrides Function ToString() As [String]
			Return "Transform Tool"
		End Function

		Private Function GetTransformAtPoint(pt As Point, <System.Runtime.InteropServices.Out()> ByRef transformPointIndex As Integer) As Transformation
			' Returns None only without a selection list or an active selection; otherwise it
			' returns one of the three modes, checking vertex handles first.
			transformPointIndex = 0
			If _objectSelections Is Nothing Then
				Return Transformation.None
			End If
			Dim sel = _objectSelections.Active
			If sel Is Nothing Then
				Return Transformation.None
			End If
			Dim points = sel.GetTransformPoints()
			For i As Integer = 0 To points.Length - 1
				' A strict box test on both axes: vertex (100,100) matches (104,97) but not
				' (105,100), and the first matching vertex wins.
				If Math.Abs(points(i).X - pt.X) < 5 AndAlso Math.Abs(points(i).Y - pt.Y) < 5 Then
					transformPointIndex = i
					Return Transformation.Size
				End If
			Next

            If sel.HitTest(pt) Then
                Return Transformation.Move
            End If

			Return Transformation.Rotate
		End Function

		Public Overrides Sub OnMouseDown(c As Control, e As MouseEventArgs)
			If _objectSelections Is Nothing Then
				Return
			End If
			Dim transformPointIndex As Integer
			_transformation = GetTransformAtPoint(e.Location, transformPointIndex)
			' Counts the applied move steps of this press; OnMouseUp uses it to tell a drag from a
			' click.
			_changeCounter = 0
			If _transformation <> Transformation.None Then
				Dim sel = _objectSelections.Active
				_startPosition = e.Location
				_center = sel.GetCenter()
				If _transformation = Transformation.Rotate Then
					' Start angle of the pointer around the selection center, in radians from
					' Atan2; later moves rotate by the difference.
					_cursorAngle = Math.Atan2(_startPosition.Y - _center.Y, _startPosition.X - _center.X)
				ElseIf _transformation = Transformation.Size Then
				End If
			End If
		End Sub

		Public Overrides Sub OnMouseMove(c As Control, e As MouseEventArgs)
			If _objectSelections Is Nothing Then
				Return
			End If
			' If we are moving then we just move and set the new location
			If e.Button = MouseButtons.Left Then
				Dim currentLocation = e.Location
				Dim sel = _objectSelections.Active
				If sel IsNot Nothing Then
					Select Case _transformation
						Case Transformation.Move
                            sel.Translate(currentLocation.X - _startPosition.X, currentLocation.Y - _startPosition.Y)
							_startPosition = currentLocation
                            _changeCounter += 1
							Exit Select
						Case Transformation.Size
							' to scale you:
							' 1. move to (0,0) with change in location
							' 2. scale from the (0,0) and
							' 3 move back the change in location
							sel.Translate(-_center.X, -_center.Y)
                            ' Ratio of the pointer's current to previous distance from the center
                            ' captured at mouse down, so scaling happens around that center; going
                            ' from 50 to 60 pixels gives 1.2.
                            Dim scale As Double = Distance(currentLocation.X - _center.X, currentLocation.Y - _center.Y) / Distance(_startPosition.X - _center.X, _startPosition.Y - _center.Y)
							sel.Scale(scale)
							sel.Translate(_center.X, _center.Y)
                            _changeCounter += 1
							Exit Select
						Case Transformation.Rotate
                            Dim currentAngle = Math.Atan2(currentLocation.Y - _center.Y, currentLocation.X - _center.X)
							' Rotates by the angle swept since the last move; going from 0 to 0.1
							' radians rotates by 0.1, and the current angle becomes the new
							' reference.
							sel.Rotate(currentAngle - _cursorAngle)
                            _cursorAngle = currentAngle
                            _changeCounter += 1
							Exit Select
					End Select
				End If
				' Updated in every mode, so the next move step is measured from here.
				_startPosition = currentLocation
                ObjectSelectionBox.Invalidate()
			Else
                Dim idx As Integer
                ' Without the left button, only the cursor changes, to show which mode a press
                ' here would start.
                Select Case GetTransformAtPoint(e.Location, idx)
                    Case Transformation.Size
                        ObjectSelectionBox.Cursor = Cursors.SizeAll
                    Case Transformation.Rotate
                        ObjectSelectionBox.Cursor = _rotateCursor
                    Case Else
                        ObjectSelectionBox.Cursor = _moveCursor
                End Select
			End If
		End Sub

		Public Overrides Sub OnMouseUp(c As Control, e As MouseEventArgs)
			If _objectSelections Is Nothing Then
				Return
			End If

            ' With no active selection a click picks one.
            If _transformation <> Transformation.None OrElse _objectSelections.Active Is Nothing Then
                ' Two or more applied changes count as a drag, which keeps the current active
                ' selection.
                If _changeCounter >= 2 Then
                    Return
                End If
                Dim closest As Double = [Double].MaxValue
                Dim selection As ObjectSelection = Nothing
                Dim location = e.Location
                For Each sel In _objectSelections
                    If Not sel.HitTest(location) Then
                        Continue For
                    End If
                    Dim center = sel.GetCenter()
                    ' Centers are truncated to whole pixels. Centers (10,10) and (30,30) with a
                    ' click at (25,25) give squared distances 450 and 50, so the second is chosen.
                    ' Ties keep the earlier selection, and a click that hits nothing leaves the
                    ' active selection unchanged.
                    Dim diff As New Size(CInt(Fix(center.X)) - location.X, CInt(Fix(center.Y)) - location.Y)
                    Dim squaredDistance As Double = diff.Width * diff.Width + diff.Height * diff.Height
                    If squaredDistance < closest Then
                        selection = sel
                        closest = squaredDistance
                    End If
                Next
                If selection IsNot Nothing Then
                    _objectSelections.Active = selection
                    ObjectSelectionBox.Invalidate()
                End If
            End If
		End Sub
	End Class
End Namespace
