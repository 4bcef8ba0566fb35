/*
 * Lets the user draw new polygon selections and reshape existing ones on an ObjectSelectionBox,
 * which passes in mouse positions already mapped to image coordinates. Each click adds a vertex,
 * and clicking the first vertex, double-clicking or pressing Return turns the vertices into a new
 * ObjectSelection that is added to the shared ObjectSelections and made active. While no polygon
 * is in progress, a press on an existing vertex grabs it and a press near an edge inserts a new
 * vertex and grabs that. Dragging then moves the grabbed vertex. The shared collection is received
 * only in Activate.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using Neurotec.Samples.Source;
using Neurotec.SentiSight;

namespace Neurotec.Samples.Controls
{
	public class DrawSelectionTool : Tool
	{
		/// <summary>
		/// Vertices of the polygon being drawn, in click order. While this is empty no drawing is
		/// in progress, and only then can existing outlines be grabbed or split.
		/// </summary>
		private readonly List<PointF> _points;
		private readonly Cursor _sizeCursor;
		private readonly Cursor _moveCursor;
		private ObjectSelections _objectSelections = null;

		/// <summary>
		/// Grabbed selection and vertex index, where null and -1 mean nothing is grabbed. They stay
		/// set after the button is released, so Delete and the highlight ring still target that
		/// vertex.
		/// </summary>
		private ObjectSelection _objectSelection = null;
		private int _transformPointIndex = -1;
		/// <summary>
		/// Last drag position, so each move applies only the offset since this point.
		/// </summary>
		private PointF _startPt;

		/// <summary>
		/// Current pointer position, used as the loose end of the polygon being drawn.
		/// </summary>
		private PointF _hoverPos;

		public DrawSelectionTool(ObjectSelectionBox objectSelectionBox)
			:
			base(objectSelectionBox)
		{
			_points = new List<PointF>();
			_sizeCursor = Cursors.SizeAll;
			_moveCursor = Cursors.Hand;
		}

		public override void OnMouseDown(Control c, MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Left)
			{
				return;
			}

			PointF viewPt = new PointF(e.Location.X, e.Location.Y);
			// StartDragTransformPoint clears any earlier grab before testing, so when both tests
			// fail nothing stays grabbed.
			if (_points.Count == 0 && StartDragTransformPoint(viewPt))
			{
				ObjectSelectionBox.Invalidate();
				return;
			}
			else if (_points.Count == 0 && SplitSegment(c, viewPt))
			{
				ObjectSelectionBox.Invalidate();
				return;
			}
			else
			{
				bool hit = false;
				foreach (PointF pt in _points)
				{
					if (GeometryUtils.HitPoint(viewPt, pt))
					{
						// Only a hit on the first vertex closes the polygon. A hit on any other
						// drawn vertex adds nothing.
						if (pt == _points[0])
						{
							CreateSelection();
							ObjectSelectionBox.Invalidate();
						}
						hit = true;
						break;
					}
				}
				if (!hit)
				{
					ResetSelection();
					_points.Add(viewPt);
				}
			}
			ObjectSelectionBox.Invalidate();
		}

		public override void OnMouseDoubleClick(Control c, MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Left)
			{
				return;
			}

			if (_objectSelection != null)
			{
				return;
			}
			CreateSelection();
			ObjectSelectionBox.Invalidate();
		}




		public override void OnMouseMove(Control c, MouseEventArgs e)
		{
			PointF viewPt = new PointF(e.Location.X, e.Location.Y);
			// Any held button drags the grabbed vertex. With _startPt at (100,50) and the pointer
			// now at (103,48), the vertex moves by (3,-2) and _startPt becomes (103,48).
			if (e.Button != MouseButtons.None)
			{
				if (_objectSelection != null)
				{
					_objectSelection.TransformPoint(_transformPointIndex, viewPt.X - _startPt.X, viewPt.Y - _startPt.Y);
					_startPt = viewPt;
					ObjectSelectionBox.Invalidate();
				}
			}
			else if (e.Button == MouseButtons.None)
			{
				if (WouldDragTransformPoint(viewPt))
				{
					ObjectSelectionBox.Cursor = _sizeCursor;
				}
				else
				{
					ObjectSelectionBox.Cursor = _moveCursor;
				}
				_hoverPos = new PointF(e.Location.X, e.Location.Y);
				ObjectSelectionBox.Invalidate();
			}
		}

		public override void OnKeyDown(Control c, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Escape:
					// Escape discards the polygon in progress but leaves a grabbed vertex as it
					// is.
					if (_points.Count > 0)
					{
						_points.Clear();
						c.Invalidate();
					}
					break;
				case Keys.Back:
				case Keys.Delete:
                    DeletePoint(c);
					break;
				case Keys.Return:
					if (_points.Count > 0)
					{
						CreateSelection();
						c.Invalidate();
					}
					break;
			}
		}

		public override void OnPaint(PaintEventArgs e)
		{
			Pen pen = new Pen(Options.Instance.ActiveShapeColor, 2);
			Graphics g = e.Graphics;
			if (_points.Count > 0)
			{
				// The path runs from the last vertex to the pointer, back to the first vertex and
				// on through every vertex, so the preview is a closed outline through the pointer
				// with a small circle on each vertex.
				GraphicsPath path = new GraphicsPath();
				path.AddLine(_points[_points.Count - 1], _hoverPos);
				PointF lastPt = _hoverPos;
				foreach (PointF pt in _points)
				{
					path.AddLine(lastPt, pt);
					path.AddEllipse(pt.X - 2, pt.Y - 2, 5, 5);
					lastPt = pt;
				}
				g.DrawPath(pen, path);
				path.Dispose();
			}
			// An 11-pixel ring marks the vertex Delete would remove: the newest drawn vertex if
			// any, otherwise the grabbed one.
			PointF drawPt = new PointF();
			bool have = false;
			if (_points.Count > 0)
			{
				drawPt = _points[_points.Count - 1];
				have = true;
			}
			else if (_objectSelection != null && _transformPointIndex >= 0)
			{
				PointF[] pts = _objectSelection.GetTransformPoints();
                if (_transformPointIndex < pts.Length)
                {
                    drawPt = pts[_transformPointIndex];
                    have = true;
                }
			}
			if (have)
			{
				g.DrawEllipse(pen, drawPt.X - 5, drawPt.Y - 5, 11, 11);
			}
			pen.Dispose();
		}

		public override void Activate(ObjectSelections objectSelections)
		{
			this._objectSelections = objectSelections;
			_points.Clear();
			ResetSelection();
		}

		public override void Deactivate()
		{
		}

		/// <summary>
		/// With fewer than three points or no collection, no selection is made. The points are
		/// cleared in every case, so a shape rejected with an exception message is discarded too. A
		/// new selection starts with id 0 and needsAdd set, so Commit sends it to the model.
		/// </summary>
		private void CreateSelection()
		{
			ResetSelection();
			if (_objectSelections != null && _points.Count >= 3)
			{
				try
				{
					SEShape shape = ObjectSelection.ShapeFromPoints(_points);
					ObjectSelection objectSelection = new ObjectSelection(0, 0.0, shape, true);
					_objectSelections.Add(objectSelection);
					_objectSelections.Active = objectSelection;
				}
				catch (Exception ex)
				{
					MessageBox.Show(ex.Message);
				}
			}
			_points.Clear();
		}

		/// <summary>
		/// Tests each edge from vertex i-1 to vertex i of every selection with a tolerance of 3. On
		/// the first hit it inserts the point SegmentPointTest returns at index i, between the two
		/// ends, and grabs it for dragging.
		/// </summary>
		private bool SplitSegment(Control c, PointF viewPt)
		{
			Neurotec.Drawing.PointD pt = new Neurotec.Drawing.PointD(viewPt.X, viewPt.Y);
			if (_objectSelections == null) return false;
			foreach (var objSel in _objectSelections)
			{
				PointF[] sourcePts = objSel.GetTransformPoints();
				if (sourcePts.Length > 0)
				{
					Neurotec.Drawing.PointD prevPt = new Neurotec.Drawing.PointD(sourcePts[0].X, sourcePts[0].Y);
					for (int i = 1; i < sourcePts.Length; i++)
					{
						Neurotec.Drawing.PointD curPt = new Neurotec.Drawing.PointD(
							sourcePts[i].X, sourcePts[i].Y);
						Neurotec.Drawing.PointD resPt;
						if (GeometryUtils.SegmentPointTest(prevPt, curPt, pt,
							3, out resPt))
						{
							_objectSelection = objSel;
							_transformPointIndex = i;
							PointF newPt = new PointF((float)resPt.X, (float)resPt.Y);
							_objectSelection.InsertPoint(_transformPointIndex, newPt);
							_startPt = newPt;
							c.Invalidate();
							return true;
						}
						prevPt = curPt;
					}
				}
			}
			return false;
		}

        /// <summary>
        /// Drawn vertices take priority, and the grabbed vertex is removed only when no drawing is
        /// in progress. ObjectSelection.RemovePoint itself leaves outlines of three or fewer
        /// vertices unchanged.
        /// </summary>
        private bool DeletePoint(Control c)
		{
			if (_points.Count > 0)
			{
				_points.RemoveAt(_points.Count - 1);
				c.Invalidate();
				return true;
			}
			else if (_objectSelection != null && _transformPointIndex >= 0)
			{
				PointF[] pts = _objectSelection.GetTransformPoints();
                if (_transformPointIndex < pts.Length)
                {
                    _objectSelection.RemovePoint(_transformPointIndex);
                    c.Invalidate();
                    return true;
                }
			}
			return false;
		}


		/// <summary>
		/// The first vertex hit in collection order wins, and the press position becomes the drag
		/// origin.
		/// </summary>
		private bool StartDragTransformPoint(PointF viewPt)
		{
			ResetSelection();
			if (_objectSelections == null) return false;
			foreach (var objSel in _objectSelections)
			{
				PointF[] sourcePts = objSel.GetTransformPoints();
				for (int i = 0; i < sourcePts.Length; i++)
				{
					if (GeometryUtils.HitPoint(sourcePts[i], viewPt))
					{
						_objectSelection = objSel;
						_transformPointIndex = i;
						_startPt = viewPt;
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Uses the same hit test as StartDragTransformPoint but changes no state, and only picks
		/// the cursor.
		/// </summary>
		private bool WouldDragTransformPoint(PointF viewPt)
		{
			if (this._objectSelections != null)
			{
				foreach (var objSel in _objectSelections)
				{
					PointF[] sourcePts = objSel.GetTransformPoints();
					foreach (PointF pt in sourcePts)
					{
						if (GeometryUtils.HitPoint(pt, viewPt))
						{
							return true;
						}
					}
				}
			}
			return false;
		}

		private void ResetSelection()
		{
			_objectSelection = null;
			_transformPointIndex = -1;
		}


		public override string ToString()
		{
			return "Create/Edit Shape Tool";
		}

	}
}
