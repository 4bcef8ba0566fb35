using System;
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
	}
}
