' Lets the user draw a new polygon selection point by point, or edit the corners of the selections
' already in the shared collection. Clicks in empty space add points to _points. Clicking the
' first point again, double-clicking or pressing Enter turns three or more points into a new
' ObjectSelection, which is added to the collection and made active. With no polygon in progress,
' a press on a corner picks it and a press near an edge inserts a corner there; dragging then
' moves the picked corner. Activate must supply the collection first, or nothing is created or
' edited.
Option Strict On

Imports Neurotec.Drawing
Imports Neurotec.Samples.Source
Imports Neurotec.SentiSight
Imports System.Drawing.Drawing2D

Namespace Controls

	Public Class DrawSelectionTool
		Inherits Tool

		''' <summary>
		''' Set by Activate; while it is Nothing, corner picking, edge splitting and creating
		''' selections all do nothing.
		''' </summary>
		Private _objectSelections As ObjectSelections

		''' <summary>
		''' Points of the polygon being drawn, in view coordinates; empty when no drawing is in
		''' progress.
		''' </summary>
		Private ReadOnly _points As New List(Of PointF)()
		Private ReadOnly _sizeCursor As Cursor = Cursors.SizeAll
		Private ReadOnly _moveCursor As Cursor = Cursors.Hand

		Private _objectSelection As ObjectSelection

		''' <summary>
		''' Index of the picked corner in _objectSelection's transform points; -1 means no corner is
		''' picked.
		''' </summary>
		Private _transformPointIndex As Integer

		''' <summary>
		''' _startPt holds the pointer position at the last drag step, so each move applies only the
		''' new change; _hoverPos is the last hover position, used to draw the line that follows the
		''' pointer.
		''' </summary>
		Private _startPt, _hoverPos As PointF

		Public Sub New(objectSelectionBox As ObjectSelectionBox)
			MyBase.New(objectSelectionBox)
		End Sub

		Public Overrides Sub OnMouseDown(c As Control, e As MouseEventArgs)
			If e.Button <> MouseButtons.Left Then
				Return
			End If
			Dim pt As New PointF(e.Location.X, e.Location.Y)

			' Existing corners and edges are only hit-tested when no polygon is being drawn.
			If _points.Count = 0 AndAlso StartDragTransformPoint(pt) Then
				ObjectSelectionBox.Invalidate()
			ElseIf _points.Count = 0 AndAlso SplitSegment(c, pt) Then
				ObjectSelectionBox.Invalidate()
			Else
				' A click on a point already drawn adds no point; only the first point closes the
				' polygon.
				Dim hitProxyPt As Boolean = False
				For Each p As PointF In _points
					If GeometryUtils.HitPoint(pt, p) Then
						If p = _points(0) Then
							CreateSelection()
							ObjectSelectionBox.Invalidate()
						End If
						hitProxyPt = True
						Exit For
					End If
				Next
				If Not hitProxyPt Then
					' Any corner picked earlier is dropped before a new drawn point is added.
					ResetSelection()
					_points.Add(pt)
				End If
				ObjectSelectionBox.Invalidate()
			End If
		End Sub

		Public Overrides Sub OnMouseMove(c As Control, e As MouseEventArgs)
			Dim viewPt As New PointF(e.Location.X, e.Location.Y)
			If e.Button <> MouseButtons.None Then
				' Moves the picked corner by the move since the last event.
				If _objectSelection IsNot Nothing Then
					' Example: with _startPt at (10,10), a move to (13,8) shifts the corner by
					' (3,-2); the next event then measures from (13,8).
					_objectSelection.TransformPoint(_transformPointIndex, viewPt.X - _startPt.X, viewPt.Y - _startPt.Y)
					_startPt = viewPt
					ObjectSelectionBox.Invalidate()
				End If
			Else
				' Hovering only sets the cursor and the end of the line to the pointer.
				If WouldDragTransformPoint(viewPt) Then
					ObjectSelectionBox.Cursor = _sizeCursor
				Else
					ObjectSelectionBox.Cursor = _moveCursor
				End If
				_hoverPos = viewPt
				ObjectSelectionBox.Invalidate()
			End If
		End Sub

		Public Overrides Sub OnMouseDoubleClick(c As Control, e As MouseEventArgs)
			If e.Button <> MouseButtons.Left Then
				Return
			End If
			' A picked corner means the click was an edit, so no polygon is created.
			If _objectSelection IsNot Nothing Then
				Return
			End If
			CreateSelection()
			ObjectSelectionBox.Invalidate()
		End Sub

		Public Overrides Sub OnKeyDown(c As Control, e As KeyEventArgs)
			Select Case e.KeyCode
				Case Keys.Delete, Keys.Back
					DeletePoint(c)
				Case Keys.Enter
					If _points.Count > 0 Then
						CreateSelection()
						c.Invalidate()
					End If
				Case Keys.Escape
					If _points.Count > 0 Then
						_points.Clear()
						c.Invalidate()
					End If
			End Select
		End Sub

		Public Overrides Sub OnPaint(e As PaintEventArgs)
			Const d As Integer = 5
			Dim pen As New Pen(Options.Instance.ActiveShapeColor, 2)
			Dim g As Graphics = e.Graphics

			If _points.Count > 0 Then
				Dim path As New GraphicsPath()
				' The path goes from the last point to the pointer, then from the pointer to the
				' first point and along every point in order, so the outline is shown closed
				' through the pointer.
				path.AddLine(_points(_points.Count - 1), _hoverPos)
				Dim prev As PointF = _hoverPos
				For Each pt As PointF In _points
					path.AddLine(prev, pt)
					path.AddEllipse(pt.X - 2, pt.Y - 2, d, d)
					prev = pt
				Next
				g.DrawPath(pen, path)
				path.Dispose()
			End If

			' A larger ring marks the last drawn point or, if none, the picked corner. The index
			' is checked because the corner count can change.
			Dim dPt As PointF = New PointF()
			Dim hasPoint As Boolean = False
			If _points.Count > 0 Then
				dPt = _points(_points.Count - 1)
				hasPoint = True
			ElseIf _objectSelection IsNot Nothing AndAlso _transformPointIndex >= 0 Then
				Dim pts As PointF() = _objectSelection.GetTransformPoints()
				If _transformPointIndex < pts.Length Then
					dPt = pts(_transformPointIndex)
					hasPoint = True
				End If
			End If
			If hasPoint Then
				g.DrawEllipse(pen, dPt.X - d, dPt.Y - d, d * 2 + 1, d * 2 + 1)
			End If
			pen.Dispose()
		End Sub

		Public Overrides Sub Activate(objectSelections As ObjectSelections)
			Me._objectSelections = objectSelections
			Me._points.Clear()
			ResetSelection()
		End Sub

		Public Overrides Sub Deactivate()
		End Sub

		Private Sub CreateSelection()
			ResetSelection()
			' With fewer than three points no shape is made, but the points are still cleared. If
			' ShapeFromPoints fails, the message is shown and the drawing is discarded.
			If _objectSelections IsNot Nothing AndAlso _points.Count >= 3 Then
				Try
					Dim shape As SEShape = ObjectSelection.ShapeFromPoints(_points)
					Dim selection As New ObjectSelection(0, 0, shape, True)
					_objectSelections.Add(selection)
					_objectSelections.Active = selection
				Catch exp As Exception
					MessageBox.Show(exp.Message)
				End Try
			End If
			_points.Clear()
		End Sub

		Private Function SplitSegment(c As Control, viewPt As PointF) As Boolean
			Dim pt As New PointD(viewPt.X, viewPt.Y)
			If _objectSelections Is Nothing Then
				Return False
			End If

			For Each selection As ObjectSelection In _objectSelections
				Dim transformPoints As PointF() = selection.GetTransformPoints()
				If transformPoints.Length > 0 Then
					Dim lastPoint As New PointD(transformPoints(0).X, transformPoints(0).Y)
					' Only consecutive corner pairs (0-1, 1-2, ...) are tested, with a tolerance
					' of 3. Inserting at index i places the new corner between i-1 and i, and it
					' becomes the picked corner, so the same press can drag it.
					For i As Integer = 1 To transformPoints.Length - 1
						Dim pt2 As New PointD(transformPoints(i).X, transformPoints(i).Y)
						Dim intersectPoint As PointD
						If GeometryUtils.SegmentPointTest(lastPoint, pt2, pt, 3, intersectPoint) Then
							_objectSelection = selection
							_transformPointIndex = i
							Dim p As New PointF(CSng(intersectPoint.X), CSng(intersectPoint.Y))
							_objectSelection.InsertPoint(_transformPointIndex, p)
							_startPt = p
							c.Invalidate()
							Return True
						End If
						lastPoint = pt2
					Next
				End If
			Next
			Return False
		End Function

		Private Function DeletePoint(c As Control) As Boolean

			If _points.Count > 0 Then
				_points.RemoveAt(_points.Count - 1)
				c.Invalidate()
				Return True

			ElseIf _objectSelection IsNot Nothing AndAlso _transformPointIndex >= 0 Then
				Dim pts As PointF() = _objectSelection.GetTransformPoints()
				' Bound check, since the picked index may be past the end after other edits.
				If _transformPointIndex < pts.Length Then
					_objectSelection.RemovePoint(_transformPointIndex)
					c.Invalidate()
					Return True
				End If
			End If

			Return False

		End Function

		Private Function StartDragTransformPoint(viewPt As PointF) As Boolean
			' Clears any earlier pick, so a miss leaves no corner picked.
			ResetSelection()
			If _objectSelections Is Nothing Then
				Return False
			End If
			For Each selection As ObjectSelection In _objectSelections
				Dim transformPoints As PointF() = selection.GetTransformPoints()
				For idx As Integer = 0 To transformPoints.Length - 1
					If GeometryUtils.HitPoint(transformPoints(idx), viewPt) Then
						_objectSelection = selection
						_transformPointIndex = idx
						_startPt = viewPt
						Return True
					End If
				Next
			Next
			Return False
		End Function

		''' <summary>
		''' Performs the same search as StartDragTransformPoint but changes no state; it is used
		''' only to choose the hover cursor.
		''' </summary>
		Private Function WouldDragTransformPoint(viewPt As PointF) As Boolean
			If _objectSelections Is Nothing Then
				Return False
			End If
			For Each selection As ObjectSelection In _objectSelections
				Dim transformPoints As PointF() = selection.GetTransformPoints()
				For idx As Integer = 0 To transformPoints.Length - 1
					If GeometryUtils.HitPoint(transformPoints(idx), viewPt) Then
						Return True
					End If
				Next
			Next
			Return False
		End Function

		Private Sub ResetSelection()
			_objectSelection = Nothing
			_transformPointIndex = -1
		End Sub

		Public Overrides Function ToString() As String
			Return "Create/Edit Shape Tool"
		End Function
	End Class
End Namespace
