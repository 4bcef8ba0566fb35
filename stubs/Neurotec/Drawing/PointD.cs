// Stand-in: a point of two doubles, as native code lays it out, and the geometry namespace.
using System.Runtime.InteropServices;

namespace Neurotec.Drawing
{
	[StructLayout(LayoutKind.Sequential)]
	public struct PointD
	{
		public double X;
		public double Y;

		public PointD(double x, double y)
		{
			X = x;
			Y = y;
		}
	}
}

namespace Neurotec.Geometry
{
	/// <summary>
	/// Named by the engine's type map as a type it depends on; it holds nothing of its own.
	/// </summary>
	public static class NGeometry
	{
	}
}
