using System;
using System.Drawing;

using Neurotec.Drawing;

namespace Neurotec.Samples.Source
{
	/// <summary>
	/// Static helpers for hit-testing and editing shapes in image coordinates.
	/// </summary>
	public class GeometryUtils
	{
		/// <summary>
		/// returns the length of a vector (x,y)
		/// </summary>
		public static double VectorLength(double x, double y)
		{
			return Math.Sqrt(x * x + y * y);
		}

		/// <summary>
		/// returns if a point pt is in the neighbourhood of ptTarget. The point pt is 
		/// considered to be contained in the rectangle centered in ptTarget with a half size of 5.
		/// </summary>
		public static bool HitPoint(PointF pt, PointF ptTarget)
		{
			// The target area is a square with a half-size of 5 units and open edges. For example,
			// a difference of exactly 5 on either axis is a miss.
			return Math.Abs(pt.X - ptTarget.X) < 5 && Math.Abs(pt.Y - ptTarget.Y) < 5;
		}

		/// <summary>
		/// cos of the angle created by point a, point b and point c.
		/// </summary>
		public static Double CosAngleBetween(PointF a, PointF b, PointF c)
		{
			// Uses the vectors a->b and b->c, so the result is the cosine of the turn at b. For
			// a(0,0), b(1,0), c(2,0) the result is 1. If two points coincide, the division is 0/0
			// and gives NaN.
			Double xab = b.X - a.X, xbc = c.X - b.X;
			Double yab = b.Y - a.Y, ybc = c.Y - b.Y;
			return (xab * xbc + yab * ybc) / (VectorLength(b.X - a.X, b.Y - a.Y) * VectorLength(c.X - b.X, c.Y - b.Y));
		}

		/// <summary>
		///  Sets p as the real perpendicular distance point from p1-p2 line, if the distance is not greater than distanceThreshold.
		/// Returns true if the projection of p3 falls inside the p1-p2 segment and its distance is not greater than distanceThreshold.
		/// </summary>
		public static bool SegmentPointTest(PointD p1, PointD p2, PointD p3, double distanceThreshold, out PointD p)
		{
			// This is the squared segment length, so no square root is needed. Near-zero values
			// are rejected before they are used as a divisor.
			double distance = (p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y);
			p = new PointD();
			if (distance < double.Epsilon)
			{
				// points are equal
				return false;
			}

			// u is the projection parameter of p3 along p1->p2. For p1(0,0), p2(10,0), p3(4,3): u
			// = 40/100 = 0.4 and p = (4,0).
			double u = ((p3.X - p1.X) * (p2.X - p1.X) + (p3.Y - p1.Y) * (p2.Y - p1.Y)) / (distance);

			// Both endpoints are excluded, so a projection exactly onto p1 or p2 fails the test.
			if (u <= 0 || u >= 1)
			{
				return false;
			}

			p.X = p1.X + u * (p2.X - p1.X);
			p.Y = p1.Y + u * (p2.Y - p1.Y);

			distance = (p3.X - p.X) * (p3.X - p.X) + (p3.Y - p.Y) * (p3.Y - p.Y);
			// Squared values are compared. In the example the squared distance is 9, so a
			// threshold of 3 still passes because the test is not strict.
			if (distance > distanceThreshold * distanceThreshold)
			{
				return false;
			}
			return true;
		}
	}
}
