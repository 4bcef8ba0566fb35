/*
 * Shows a Bitmap inside an NView and reports the size it will be drawn at to the base view through
 * DataChanged. Setting Image from any thread marshals to the UI thread. It records a draw size,
 * which is the control's size when BackgroundImageLayout is Stretch and the bitmap's own size
 * otherwise, and then repaints. Painting prepares the graphics through NView and draws the bitmap
 * at that size.
 */
using System.Drawing;
using System.Windows.Forms;

using Neurotec.Devices;
using Neurotec.Gui;
using Neurotec.Images;

namespace Neurotec.Samples.Controls
{
	public class BitmapView : NView
	{
		private delegate void SetBitmapCallback(Bitmap bitmap);
		private Bitmap _image;
		private Size _drawSize;

		public Bitmap Image
		{
			get { return _image; }
			set { SetBitmap(value); }
		}

		private void SetBitmap(Bitmap bitmap)
		{
			// Invoke blocks the calling thread until the UI thread has run SetBitmap with the same
			// bitmap.
			if (InvokeRequired)
			{
				SetBitmapCallback d = new SetBitmapCallback(SetBitmap);
				Invoke(d, new object[] { bitmap });
				return;
			}

			_image = bitmap;
			if (_image != null)
			{
				if (BackgroundImageLayout == ImageLayout.Stretch)
				{
					_drawSize = new Size(Width, Height);
				}
				else
				{
					_drawSize = new Size(_image.Width, _image.Height);
				}
				DataChanged(_drawSize.Width, _drawSize.Height);
			}
			else
			{
				// With no image, a 1 by 1 size is reported and _drawSize keeps its previous value.
				DataChanged(1, 1);
			}

			Refresh();
		}

		protected override void OnResize(System.EventArgs eventargs)
		{
			// This reuses the size stored at the last SetBitmap. In Stretch mode it is not
			// recomputed from the new Width and Height, so the stretch follows the control only
			// from the next image.
			DataChanged(_drawSize.Width, _drawSize.Height);
			base.OnResize(eventargs);
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			Graphics g = pe.Graphics;
			g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

			// In the designer only a dashed outline is drawn.
			if (DesignMode)
			{
				using (Pen p = new Pen(Color.Black, 1f))
				{
					p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
					g.DrawRectangle(p, 0, 0, Width, Height);
				}
				return;
			}

			PrepareGraphics(g, new System.Drawing.Drawing2D.Matrix());

			if (_image != null)
			{
				g.DrawImage(_image, 0, 0, _drawSize.Width, _drawSize.Height);
			}
			base.OnPaint(pe);
		}
	}
}
