' Wraps one SentiSight shape as an editable polygon and tracks whether it must be added to or
' removed from the model. Each vertex edit changes the shape, checks SEShape.IsValid, and then
' either undoes the change or calls Changed. Changed flags the selection to be added again and, if
' it was already handed over, to have its old region removed. ObjectSelections.Commit reads those
' flags through CheckRemoveFromModel first and CheckAddToModel second, then writes the engine's
' region id back through Id.
Imports System.Drawing.Drawing2D
Imports Neurotec.SentiSight
Imports Neurotec.Images
Imports Neurotec.Drawing
Imports Neurotec.Samples.Source

Namespace Controls
    Public Class ObjectSelection
        ''' <summary>
        ''' CheckAddToModel hands this same instance to the engine, so later edits act on the shape
        ''' it received.
        ''' </summary>
        Private ReadOnly _shape As SEShape
		Private _needsAdd As Boolean
		Private _needsRemove As Boolean
		Private _userEdited As Boolean
		Private _score As Double
		Private _id As UInteger
		Private _details As String

		Public Sub New(id As UInteger, score As Double, shape As SEShape, needsAdd As Boolean)
			_id = id
			_score = score
			_shape = shape
			_needsAdd = needsAdd
			_needsRemove = False
			_userEdited = False
		End Sub

		''' <summary>
		''' An invalid result is disposed before the exception, so a caller never receives a shape
		''' it must clean up.
		''' </summary>
		Public Shared Function ShapeFromPoints(points As IEnumerable(Of PointF)) As SEShape
			Dim shape = New SEShape()
			For Each point In points
				shape.Points.Add(New PointD(point.X, point.Y))
			Next
			If shape.IsValid Then
				Return shape
			End If
			shape.Dispose()
			Throw New ArgumentException("Could not create selection. Selected area is invalid.")
		End Function

		Public Property Id() As UInteger
			Get
				Return _id
			End Get
			Set
				_id = Value
			End Set
		End Property

		''' <summary>
		''' True once CheckAddToModel has taken the pending add, or when the selection was created
		''' with needsAdd False; still true after an edit, while its old region waits for removal.
		''' </summary>
		Public ReadOnly Property IsCommited() As Boolean
			Get
				Return Not _needsAdd OrElse _needsRemove
			End Get
		End Property

		Public Property Details() As [String]
			Get
				Return _details
			End Get
			Set
				_details = Value
			End Set
		End Property

		Public Function HitTest(point As PointF) As Boolean
			' Only a positive score counts as a hit; zero and negative scores both mean outside.
			Dim resultScore As Double = _shape.TestPoint(New PointD(point.X, point.Y), False)
			Return resultScore > 0
		End Function

		''' <summary>
		''' Translate, Rotate and Scale mark the selection changed without any validity check.
		''' </summary>
		Public Sub Translate(x As Double, y As Double)
			_shape.Translate(New PointD(x, y))
			Changed()
		End Sub

		Public Sub Rotate(angle As Double)
			_shape.Rotate(angle)
			Changed()
		End Sub

		Public Sub Scale(scale As Double)
			_shape.Scale(scale)
			Changed()
		End Sub

		Public Function GetCenter() As PointF
			Return New PointF(CSng(_shape.Center.X), CSng(_shape.Center.Y))
		End Function

		Public Function GetTransformPoints() As PointF()
			Dim count As Integer = GetTransformPointCount()
			Dim points(count - 1) As PointF
			For i As Integer = 0 To count - 1
				Dim point As PointD = _shape.Points(i)
				points(i).X = CSng(point.X)
				points(i).Y = CSng(point.Y)
			Next
			Return points
		End Function

		''' <summary>
		''' Moves one vertex by the offset, not to it: vertex (10,20) with (3,-2) becomes (13,18).
		''' An invalid result writes the saved vertex back and flags nothing.
		''' </summary>
		Public Sub TransformPoint(pointIndex As Integer, x As Double, y As Double)
			Dim point As PointD = _shape.Points(pointIndex)
			Dim newPoint = point
			newPoint.X += x
			newPoint.Y += y
			_shape.Points(pointIndex) = newPoint
			If _shape.IsValid Then
				Changed()
			Else
				_shape.Points(pointIndex) = point
			End If
		End Sub

		Public Sub RemovePoint(pointIndex As Integer)
			' Keeps at least three vertices: with four, one removal is tried; with three or fewer
			' the call does nothing.
			If _shape.Points.Count <= 3 Then
				Return
			End If
			Dim point As PointD = _shape.Points(pointIndex)
			_shape.Points.RemoveAt(pointIndex)
			If _shape.IsValid Then
				Changed()
			Else
				_shape.Points.Insert(pointIndex, point)
			End If
		End Sub

		Public Sub InsertPoint(pointIndex As Integer, point As PointF)
			Dim newPoint As New PointD(point.X, point.Y)
			_shape.Points.Insert(pointIndex, newPoint)
			If _shape.IsValid Then
				Changed()
			Else
				_shape.Points.RemoveAt(pointIndex)
			End If
		End Sub

		Public Sub AddPoint(point As PointF)
			Dim newPoint As New PointD(point.X, point.Y)
			' The index returned by Add is used to take the same point back out if the shape
			' becomes invalid.
			Dim index As Integer = _shape.Points.Add(newPoint)
			If _shape.IsValid Then
				Changed()
			Else
				_shape.Points.RemoveAt(index)
			End If
		End Sub

		Public Sub Draw(g As Graphics, selected As Boolean)
			Dim color As Color = CType(IIf(selected, Options.Instance.ActiveShapeColor, Options.Instance.InactiveShapeColor), Color)
            Using dashedPen = New Pen(color, 2), solidPen = DirectCast(dashedPen.Clone(), Pen)
                dashedPen.DashStyle = DashStyle.Dash
                solidPen.DashStyle = DashStyle.Solid
                ' A dashed outline marks a selection edited since creation; the vertex handles
                ' always use the solid pen.
                Dim pen As Pen = CType(IIf(_userEdited, dashedPen, solidPen), Pen)
                Dim points = GetTransformPoints()
                If points.Length > 0 Then
                    ' Draw lines around polygon
                    Dim path As New GraphicsPath()
                    ' Starting from the last point makes the first segment close the polygon back
                    ' to vertex 0.
                    Dim lastPoint As PointF = points(points.Length - 1)
                    For i As Integer = 0 To points.Length - 1
                        path.AddLine(lastPoint, points(i))
                        lastPoint = points(i)
                    Next
                    g.DrawPath(pen, path)
                    path.Dispose()
                    ' Draw little rectangles around the vertexes
                    path = New GraphicsPath()
                    For i As Integer = 0 To points.Length - 1
                        path.AddRectangle(New RectangleF(points(i).X - 3, points(i).Y - 3, 7, 7))
                    Next
                    g.DrawPath(solidPen, path)
                    path.Dispose()
                End If
                If Not [String].IsNullOrEmpty(_details) Then
                    Dim font As New Font(FontFamily.GenericSansSerif, 8)
                    Dim size As SizeF = g.MeasureString(_details, font)
                    Dim location As PointF = GetCenter()
                    ' Centers the text on the shape center; a width of 41.6 rounds to 42 and
                    ' halves to 21.
                    location.X -= CLng(size.Width) \ 2
                    location.Y -= CLng(size.Height) \ 2
                    g.DrawString(_details, font, Brushes.Black, location.X + 1, location.Y + 1)
                    g.DrawString(_details, font, Brushes.FloralWhite, location)
                    font.Dispose()
                End If
            End Using
		End Sub

		Public Function CheckRemoveFromModel(<System.Runtime.InteropServices.Out()> ByRef id As UInteger) As Boolean
			' The flag is cleared, so a later Commit does not remove the same id again.
			If _needsRemove Then
				id = _id
				_needsRemove = False
				Return True
			End If
			id = 0
			Return False
		End Function

		Public Function CheckAddToModel(<System.Runtime.InteropServices.Out()> ByRef shape As SEShape, <System.Runtime.InteropServices.Out()> ByRef mask As NImage) As Boolean
			' The mask is always Nothing, so the engine gets the shape without a mask.
			mask = Nothing
			If _needsAdd Then
				shape = _shape
				_needsAdd = False
				Return True
			End If
			shape = Nothing
			Return False
		End Function

		Private Sub Changed()
			' A selection still waiting to be added needs no removal. One already handed to the
			' model is flagged for both, so Commit removes the old region before adding the edited
			' shape.
			If Not _needsAdd Then
				_needsRemove = True
				_needsAdd = True
			End If
			_userEdited = True
		End Sub

		Private Function GetTransformPointCount() As Integer
			Return _shape.Points.Count
		End Function
	End Class
End Namespace
