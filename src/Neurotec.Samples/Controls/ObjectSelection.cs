/*
 * Wraps one SEShape outline together with the flags that keep it in step with a SentiSight model.
 * Every accepted edit (translate, rotate, scale, or moving, inserting or adding a vertex) calls
 * Changed. Changed marks the outline for adding and, if it was already committed, also marks its
 * old entry for removal. Vertex edits are applied to the shape and undone if the shape becomes
 * invalid. ObjectSelections.Commit reads and clears the flags through CheckRemoveFromModel and
 * CheckAddToModel, then writes the new id back.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Neurotec.Drawing;
using Neurotec.SentiSight;
using Neurotec.Images;
using Neurotec.Samples.Source;

namespace Neurotec.Samples.Controls
{
	public class ObjectSelection
	{
		readonly SEShape _shape;

		/// <summary>
		/// _needsAdd means the shape must still be added to the model, and _needsRemove means the
		/// entry under _id must be removed first. _userEdited only switches the outline to dashed
		/// drawing.
		/// </summary>
		bool _needsAdd;
		bool _needsRemove;
		bool _userEdited;
		double _score;
		uint _id;
		string _details;

		public ObjectSelection(uint id, double score, SEShape shape, bool needsAdd)
		{
			_id = id;
			_score = score;
			_shape = shape;
			_needsAdd = needsAdd;
			_needsRemove = false;
			_userEdited = false;
		}

		/// <summary>
		/// When the points do not form a valid SEShape, the shape is disposed and an
		/// ArgumentException is thrown. Callers therefore get either a valid shape or an exception.
		/// </summary>
		public static SEShape ShapeFromPoints(IEnumerable<PointF> points)
		{
			SEShape shape = new SEShape();
			foreach (PointF pt in points)
			{
				shape.Points.Add(new Neurotec.Drawing.PointD(pt.X, pt.Y));
			}
			if (shape.IsValid)
			{
				return shape;
			}
			else
			{
				shape.Dispose();
				throw new ArgumentException("Could not create selection. Selected area is invalid.");
			}
		}

		public uint Id
		{
			get
			{
				return _id;
			}
			set
			{
				_id = value;
			}
		}

		/// <summary>
		/// Id is meaningful only after Commit has assigned it. An edited outline stays committed
		/// while its old entry waits for removal.
		/// </summary>
		public bool IsCommited
		{
			get
			{
				return !_needsAdd || _needsRemove;
			}
		}

		public string Details
		{
			get
			{
				return _details;
			}
			set
			{
				_details = value;
			}
		}

		/// <summary>
		/// Hit testing for Object Selection.
		/// </summary>
		/// <param name="point">Client coordinates.</param>
		/// <returns>true if the shape's point test for the point is positive, otherwise false.</returns>
		public bool HitTest(PointF point)
		{
			Neurotec.Drawing.PointD pt = new Neurotec.Drawing.PointD(point.X, point.Y);
			// Only a strictly positive TestPoint result counts as a hit.
			double testRes = _shape.TestPoint(pt, false);
			return (testRes > 0);
		}

		public void Translate(double x, double y)
		{
			Neurotec.Drawing.PointD pt = new Neurotec.Drawing.PointD(x, y);
			_shape.Translate(pt);
			Changed();
		}

		public void Rotate(double angle)
		{
			_shape.Rotate(angle);
			Changed();
		}

		public void Scale(double scale)
		{
			_shape.Scale(scale);
			Changed();
		}

		public PointF GetCenter()
		{
			Neurotec.Drawing.PointD center = _shape.Center;
			return new PointF((float)center.X, (float)_shape.Center.Y);
		}

		public PointF[] GetTransformPoints()
		{
			int ptCount = GetTransformPointCount();
			PointF[] result = new PointF[ptCount];
			for (int i = 0; i < ptCount; i++)
			{
				Neurotec.Drawing.PointD pointD = _shape.Points[i];
				result[i].X = (float)pointD.X;
				result[i].Y = (float)pointD.Y;
			}
			return result;
		}

		/// <summary>
		/// Adds the offset to one vertex, so (10,10) moved by (2,-3) becomes (12,7). If the shape
		/// is then invalid, the old vertex is put back and nothing is marked changed.
		/// </summary>
		public void TransformPoint(int pointIndex, double x, double y)
		{
			Neurotec.Drawing.PointD oldPoint = _shape.Points[pointIndex];
			Neurotec.Drawing.PointD newPoint = oldPoint;
			newPoint.X += x;
			newPoint.Y += y;
			_shape.Points[pointIndex] = newPoint;
			if (_shape.IsValid)
			{
				Changed();
			}
			else
			{
				_shape.Points[pointIndex] = oldPoint;
			}
		}

		public void RemovePoint(int pointIndex)
		{
			int pointCount = _shape.Points.Count;
			// Outlines of three or fewer vertices are left unchanged.
			if (pointCount <= 3) return;
			Neurotec.Drawing.PointD pt = _shape.Points[pointIndex];
			_shape.Points.RemoveAt(pointIndex);
			
			if (_shape.IsValid)
			{
				Changed();
			}
			else
			{
				_shape.Points.Insert(pointIndex, pt);
			}
		}

		public void InsertPoint(int pointIndex, PointF point)
		{
			Neurotec.Drawing.PointD newPt = new Neurotec.Drawing.PointD(point.X, point.Y);
			_shape.Points.Insert(pointIndex, newPt);
			if (_shape.IsValid)
			{
				Changed();
			}
			else
			{
				_shape.Points.RemoveAt(pointIndex);
			}
		}

		public void AddPoint(PointF point)
		{
			Neurotec.Drawing.PointD newPt = new Neurotec.Drawing.PointD(point.X, point.Y);
			// Add returns the new index, which the rollback uses to remove the vertex.
			int addedIndex = _shape.Points.Add(newPt);
			if (_shape.IsValid)
			{
				Changed();
			}
			else
			{
				_shape.Points.RemoveAt(addedIndex);
			}
		}


		/// <summary>
		/// User-edited outlines draw dashed and untouched ones solid, while vertex squares are always
		/// solid. Details text is centered with a black shadow offset by one pixel.
		/// </summary>
		public void Draw(Graphics g, bool selected)
		{
			Color color = selected ? Options.Instance.ActiveShapeColor : Options.Instance.InactiveShapeColor;
			using (Pen dashedPen = new Pen(color, 2))
			{
				using (Pen solidPen = (Pen)dashedPen.Clone())
				{
					dashedPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
					solidPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
					Pen pen = _userEdited ? dashedPen : solidPen;
					PointF[] pts = GetTransformPoints();
					if (pts.Length > 0)
					{
						System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath();
						// Starting from the last vertex makes the first segment the closing edge,
						// so the outline is drawn closed.
						PointF pre = pts[pts.Length - 1];
						for (int i = 0; i < pts.Length; i++)
						{
							path.AddLine(pre, pts[i]);
							pre = pts[i];
						}
						g.DrawPath(pen, path);
						path.Dispose();
						path = new System.Drawing.Drawing2D.GraphicsPath();
						for (int i = 0; i < pts.Length; i++)
						{
							// Each 7x7 square spans three pixels on either side of its vertex.
							path.AddRectangle(new RectangleF(pts[i].X - 3, pts[i].Y - 3, 7, 7));
						}
						g.DrawPath(solidPen, path);
						path.Dispose();
					}
					if (!string.IsNullOrEmpty(_details))
					{
						Font font = new Font(FontFamily.GenericSansSerif, 8);
						SizeF sf = g.MeasureString(_details, font);
						PointF center = GetCenter();
						center.X -= sf.Width / 2;
						center.Y -= sf.Height / 2;
						g.DrawString(_details, font, Brushes.Black, center.X + 1, center.Y + 1);
						g.DrawString(_details, font, Brushes.FloralWhite, center);
						font.Dispose();
					}
				}
			}
		}

		public bool CheckRemoveFromModel(out uint id)
		{
			if (_needsRemove)
			{
				id = _id;
				_needsRemove = false;
				return true;
			}

			id = 0;
			return false;
		}

		/// <summary>
		/// Returns the held shape itself, not a copy, and always a null mask. The add flag is
		/// cleared here, so a second call returns false until the next edit.
		/// </summary>
		public bool CheckAddToModel(out SEShape shape, out NImage mask)
		{
			mask = null;
			if (_needsAdd)
			{
				shape = _shape;
				_needsAdd = false;
				return true;
			}
			
			shape = null;
			return false;
		}

		/// <summary>
		/// An outline not yet added only needs adding. An outline already in the model needs its
		/// old entry removed and the edited shape added again.
		/// </summary>
		void Changed()
		{
			if (!_needsAdd)
			{
				_needsRemove = true;
				_needsAdd = true;
			}

			_userEdited = true;
		}

		private int GetTransformPointCount()
		{
			return _shape.Points.Count;
		}
	}
}
