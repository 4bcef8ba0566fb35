/*
 * Checks SEShape as a polygon: validity by point count and crossing edges, signed distance from a
 * test point to the outline, rotation, scaling and translation about the centre, and editing or
 * cloning its point list.
 */
using System;
using System.Linq;
using Neurotec.Drawing;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.SentiSight.Tests
{
	public class ShapeTests
	{
		private static SEShape Square(double left, double top, double size)
		{
			SEShape shape = new SEShape();
			shape.Points.Add(new PointD(left, top));
			shape.Points.Add(new PointD(left + size, top));
			shape.Points.Add(new PointD(left + size, top + size));
			// Add returns the new point's index, so the fourth point gets 3.
			Assert.Equal(3, shape.Points.Add(new PointD(left, top + size)));
			return shape;
		}

		[Fact]
		public void ShapeBuiltPointByPointIsValidUnlessTooFewPointsOrCrossing()
		{
			using (SEShape shape = new SEShape())
			{
				shape.Points.Add(new PointD(0, 0));
				shape.Points.Add(new PointD(10, 0));
				// Two points are too few; a third makes the shape valid.
				Assert.False(shape.IsValid);
				shape.Points.Add(new PointD(10, 10));
				Assert.True(shape.IsValid);
				shape.Points.Add(new PointD(0, 10));
				Assert.True(shape.IsValid);
				// Swapping two corners makes a bow tie whose edges cross.
				shape.Points[1] = new PointD(10, 10);
				shape.Points[2] = new PointD(10, 0);
				Assert.False(shape.IsValid);
			}
		}

		[Fact]
		public void TestPointIsPositiveInsideWithDistanceToOutline()
		{
			using (SEShape shape = Square(0, 0, 10))
			{
				// The value is the signed distance to the outline: (2,5) lies 2 inside the left
				// edge and (13,5) lies 3 outside the right edge. The overload called with false is
				// checked only for its sign.
				Assert.Equal(2, shape.TestPoint(new PointD(2, 5)), 6);
				Assert.Equal(-3, shape.TestPoint(new PointD(13, 5)), 6);
				Assert.True(shape.TestPoint(new PointD(5, 5), false) > 0);
				Assert.False(shape.TestPoint(new PointD(-1, 5), false) > 0);
			}
		}

		[Fact]
		public void RotateScaleAndTranslateActAboutTheCentre()
		{
			using (SEShape shape = Square(0, 0, 10))
			{
				// Corner (0,0) sits at offset (-5,-5) from the centre (5,5). A quarter turn moves
				// it to offset (5,-5), that is (10,0); scaling by 2 then gives (15,-5), and the
				// translation moves the centre to (6,7).
				shape.Rotate(Math.PI / 2);
				Assert.Equal(Math.PI / 2, shape.Heading, 6);
				Assert.Equal(10, shape.Points[0].X, 6);
				Assert.Equal(0, shape.Points[0].Y, 6);
				shape.Scale(2);
				Assert.Equal(15, shape.Points[0].X, 6);
				Assert.Equal(-5, shape.Points[0].Y, 6);
				shape.Translate(new PointD(1, 2));
				Assert.Equal(6, shape.Center.X, 6);
				Assert.Equal(7, shape.Center.Y, 6);
				Assert.Throws<ArgumentOutOfRangeException>(() => shape.Scale(0));
			}
		}

		[Fact]
		public void PointsInsertRemoveSetAndCloneChangesIndependently()
		{
			using (SEShape shape = Square(0, 0, 10))
			using (SEShape clone = (SEShape)shape.Clone())
			{
				// Inserting (5,-5) at index 1, removing (0,0), and then overwriting index 0 leaves
				// X values 5, 10, 10 and 0.
				shape.Points.Insert(1, new PointD(5, -5));
				shape.Points.RemoveAt(0);
				shape.Points[0] = new PointD(5, -6);
				Assert.Equal(new[] { 5.0, 10, 10, 0 }, shape.Points.ToArray().Select(p => p.X));
				Assert.Equal(-6, shape.Points[0].Y);
				// Only indexes 0 to 3 exist.
				Assert.Throws<ArgumentOutOfRangeException>(() => shape.Points.RemoveAt(4));

				// The clone keeps the original four points, and clearing it leaves the source
				// shape untouched.
				Assert.Equal(4, clone.Points.Count);
				Assert.Equal(0, clone.Points[0].X);
				clone.Points.Clear();
				Assert.Equal(4, shape.Points.Count);
			}
		}
	}
}
