// Stand-in: media types and formats (a video format is a frame size and a pixel aspect ratio).
using System;

namespace Neurotec.Media
{
	public enum NMediaType
	{
		Video = 1,
	}

	/// <summary>
	/// An unsigned fraction.
	/// </summary>
	public struct NURational
	{
		private readonly uint _numerator;
		private readonly uint _denominator;

		public NURational(uint numerator, uint denominator)
		{
			_numerator = numerator;
			_denominator = denominator;
		}

		public uint Numerator
		{
			get { return _numerator; }
		}

		public uint Denominator
		{
			get { return _denominator; }
		}
	}

	public abstract class NMediaFormat
	{
	}

	/// <summary>
	/// Equal to another video format of the same size and pixel aspect ratio.
	/// </summary>
	public sealed class NVideoFormat : NMediaFormat, IEquatable<NVideoFormat>
	{
		private readonly uint _width;
		private readonly uint _height;
		private readonly NURational _pixelAspectRatio;

		/// <summary>
		/// Square pixels.
		/// </summary>
		internal NVideoFormat(uint width, uint height)
		{
			_width = width;
			_height = height;
			_pixelAspectRatio = new NURational(1, 1);
		}

		public uint Width
		{
			get { return _width; }
		}

		public uint Height
		{
			get { return _height; }
		}

		public NURational PixelAspectRatio
		{
			get { return _pixelAspectRatio; }
		}

		public bool Equals(NVideoFormat other)
		{
			return other != null && _width == other._width && _height == other._height
				&& _pixelAspectRatio.Numerator == other._pixelAspectRatio.Numerator && _pixelAspectRatio.Denominator == other._pixelAspectRatio.Denominator;
		}

		public override bool Equals(object obj)
		{
			return Equals(obj as NVideoFormat);
		}

		public override int GetHashCode()
		{
			return (int)(_width * 31 + _height);
		}

		/// <summary>
		/// As a format list shows it, e.g. "640 x 480".
		/// </summary>
		public override string ToString()
		{
			return string.Format("{0} x {1}", _width, _height);
		}
	}
}
