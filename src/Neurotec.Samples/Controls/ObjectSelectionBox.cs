/*
 * Image view that shows a bitmap, draws every ObjectSelection over it and hands mouse and key
 * input to the current Tool. Mouse positions are mapped back through the inverted center and
 * scroll transforms before they reach the tool. When the tool or the selection collection changes,
 * the old tool is deactivated and the current one is activated with the current collection.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Neurotec.SentiSight;
using Neurotec.Images;
using Neurotec.Gui;
using Neurotec.Samples.Tasks;
using Neurotec.Samples.Source;

namespace Neurotec.Samples.Controls
{
	public class ObjectSelectionBox : NView
	{
		Tool _tool;
		ObjectSelections _objectSelections;
		Tasks.Task _task;

		private Bitmap _bitmap;

		public ObjectSelectionBox()
		{
			this.CanPan = true;
			this.Zoom = 1;
			this.ZoomToFit = false;
		}

		#region Public methods

		public void SetData(NImage image)
		{
			Clear();
			if (image != null)
			{
				_bitmap = image.ToBitmap();
				DataChanged((int)image.Width, (int)image.Height);
			}
		}

		/// <summary>
		/// A null collection also empties the collection of the assigned task, if there is one.
		/// </summary>
		public void SetObjectSelections(ObjectSelections selections)
		{
			if (selections == null)
			{
				if (_task != null && _task.ObjectSelections != null) _task.ObjectSelections.Clear();
			}

			if (_tool != null)
			{
				_tool.Deactivate();
			}
			_objectSelections = selections;
			if (_tool != null)
			{
				_tool.Activate(_objectSelections);
			}
			this.Invalidate();
		}

		/// <summary>
		/// Drops the collection reference and disposes the held bitmap. SetData and SetImage call
		/// this first, so a bitmap passed to SetImage or returned by GetImage is disposed on the
		/// next Clear, SetData or SetImage.
		/// </summary>
		public void Clear()
		{
			_objectSelections = null;
			if (_bitmap != null)
			{
				_bitmap.Dispose();
				_bitmap = null;
			}
			DataChanged();
		}

		public Bitmap GetImage()
		{
			return _bitmap;
		}

		public void SetImage(Bitmap bitmap)
		{
			Clear();
			_bitmap = bitmap;
			if (bitmap != null)
			{
				DataChanged(bitmap.Width, bitmap.Height);
			}
		}

		#endregion
		
		#region Public properties

		public Tool Tool
		{
			get
			{
				return _tool;
			}

			set
			{
				if (_tool != null)
				{
					_tool.Deactivate();
				}
				_tool = value;
				if (_tool != null)
				{
					_tool.Activate(_objectSelections);
				}
				this.Refresh();
			}
		}

		public Tasks.Task Task
		{
			get
			{
				return _task;
			}
			set
			{
				_task = value;
			}
		}

		#endregion

		#region Private methods

		/// <summary>
		/// Combines the center and scroll transforms, inverts the result and maps the location
		/// through it. The result is in whole pixels, because Point holds integers.
		/// </summary>
		private MouseEventArgs TransformMouseEvents(MouseEventArgs e)
		{
			Point[] pt = new Point[1];
			
			pt[0] = e.Location;

			Matrix matrix = new Matrix();
			matrix.Multiply(GetCenterTransformation());
			matrix.Multiply(GetScrollTransformation());
			matrix.Invert();
			matrix.TransformPoints(pt);
			matrix.Dispose();
			Point p = pt[0];
			return new MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta);
		}

		#endregion

		#region Overrided methods

		protected override void OnMouseDown(MouseEventArgs e)
		{
			_tool.OnMouseDown(this, TransformMouseEvents(e));
			base.OnMouseDown(e);
		}

		protected override void OnMouseDoubleClick(MouseEventArgs e)
		{
			_tool.OnMouseDoubleClick(this, TransformMouseEvents(e));
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			_tool.OnMouseMove(this, TransformMouseEvents(e));
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			_tool.OnMouseUp(this, TransformMouseEvents(e));
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			_tool.OnKeyDown(this, e);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			PrepareGraphics(g, new Matrix());
			if (_bitmap != null)
			{
				g.DrawImage(_bitmap, 0, 0, _bitmap.Width, _bitmap.Height);
			}
			if (_objectSelections != null)
			{
				ObjectSelection active = _objectSelections.Active;
				// The active selection is drawn in the active color and all others in the inactive
				// color. The tool overlay is painted afterwards so it appears above them.
				foreach (ObjectSelection objSel in _objectSelections)
				{
					objSel.Draw(g, objSel == active);
				}
			}
			if (_tool != null)
			{
				_tool.OnPaint(e);
			}
			base.OnPaint(e);
		}
        #endregion
    }
}
