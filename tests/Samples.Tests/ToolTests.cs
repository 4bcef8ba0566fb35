/*
 * Exercises TransformTool on an ObjectSelectionBox in two ways. Drags sent straight to the tool's
 * mouse handlers move, scale and rotate the active selection. A ClickBox subclass routes clicks
 * through the box's own mouse handlers so that a click makes the selection it hits active.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Neurotec.Samples.Controls;
using Xunit;

namespace Neurotec.Samples.Tests
{
	public class ToolTests
	{
		private static MouseEventArgs Mouse(MouseButtons button, float x, float y)
		{
			// Fractional coordinates are truncated to int.
			return new MouseEventArgs(button, 1, (int)x, (int)y, 0);
		}

		private static void Drag(Tool tool, Control box, PointF from, PointF to)
		{
			tool.OnMouseDown(box, Mouse(MouseButtons.Left, from.X, from.Y));
			// Four moves each cover another quarter of the way, so the last one lands on the
			// target. From (120,120) to (140,130) the X positions are 125, 130, 135 and 140.
			for (int step = 1; step <= 4; step++)
				tool.OnMouseMove(box, Mouse(MouseButtons.Left, from.X + (to.X - from.X) * step / 4, from.Y + (to.Y - from.Y) * step / 4));
			tool.OnMouseUp(box, Mouse(MouseButtons.Left, to.X, to.Y));
		}

		[Fact]
		public void TransformToolMovesScalesAndRotatesTheActiveSelection()
		{
			using (ObjectSelectionBox box = new ObjectSelectionBox())
			{
				ObjectSelections selections = new ObjectSelections();
				ObjectSelection selection = new ObjectSelection(0, 0, ObjectSelection.ShapeFromPoints(new[] { new PointF(100, 100), new PointF(140, 100), new PointF(140, 140), new PointF(100, 140) }), true);
				selections.Add(selection);
				selections.Active = selection;
				TransformTool tool = new TransformTool(box);
				box.SetObjectSelections(selections);
				box.Tool = tool;

				// A drag that starts inside the region moves it by (20,10), so the centre goes
				// from (120,120) to (140,130).
				Drag(tool, box, new PointF(120, 120), new PointF(140, 130));
				Assert.Equal(new PointF(140, 130), selection.GetCenter());

				// Dragging a corner away from the centre doubles the size about the centre.
				Drag(tool, box, new PointF(120, 110), new PointF(100, 90));
				// Corner 0 sits at (120,110), 20 from the centre on each axis. Dragging it to
				// (100,90) makes that 40, so the opposite corner goes from (160,150) to (180,170).
				Assert.Equal(new PointF(100, 90), selection.GetTransformPoints()[0]);
				Assert.Equal(new PointF(180, 170), selection.GetTransformPoints()[2]);

				// Dragging outside the region turns it by the angle swept about the centre.
				Drag(tool, box, new PointF(200, 130), new PointF(140, 190));
				PointF corner = selection.GetTransformPoints()[0];
				Assert.Equal(180, corner.X, 3);
				Assert.Equal(90, corner.Y, 3);
				Assert.Equal(new PointF(140, 130), selection.GetCenter());
			}
		}

		/// <summary>
		/// Calls the box's protected OnMouseDown and OnMouseUp, so the click reaches the tool
		/// through the box itself.
		/// </summary>
		private class ClickBox : ObjectSelectionBox
		{
			public void ClickAt(int x, int y)
			{
				OnMouseDown(Mouse(MouseButtons.Left, x, y));
				OnMouseUp(Mouse(MouseButtons.Left, x, y));
			}
		}

		[Fact]
		public void TransformToolClickThroughTheBoxActivatesTheSelectionHit()
		{
			using (ClickBox box = new ClickBox { Size = new Size(200, 200) })
			using (Bitmap image = new Bitmap(200, 200))
			{
				ObjectSelections selections = new ObjectSelections();
				// Two 60 x 60 squares span x 10 to 70 and x 110 to 170, both at y 10 to 70.
				foreach (int left in new[] { 10, 110 })
					selections.Add(new ObjectSelection(0, 0, ObjectSelection.ShapeFromPoints(new[] { new PointF(left, 10), new PointF(left + 60, 10), new PointF(left + 60, 70), new PointF(left, 70) }), true));
				selections.Active = selections[0];
				box.SetImage(image);
				box.SetObjectSelections(selections);
				box.Tool = new TransformTool(box);
				// The point (140,40) lies inside the second square only.
				box.ClickAt(140, 40);
				Assert.Same(selections[1], selections.Active);
				// With no active selection a click picks one too.
				selections.Active = null;
				box.ClickAt(40, 40);
				Assert.Same(selections[0], selections.Active);
			}
		}
	}
}
