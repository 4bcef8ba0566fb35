// Stand-in: native images (grayscale, RGB or RGBA, 8 bits a channel) and their conversion to and
// from System.Drawing bitmaps.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using Neurotec.Interop;
using Neurotec.IO;

namespace Neurotec.Images
{
	public enum NPixelType
	{
		Undefined,
		Grayscale,
		Rgb,
		RgbA,
	}

	public enum NRasterByteOrder
	{
		Rgb,
		Bgr,
	}

	public struct NPixelFormat : IEquatable<NPixelFormat>
	{
		public static readonly NPixelFormat Grayscale8U = new NPixelFormat(1);
		public static readonly NPixelFormat Rgb8U = new NPixelFormat(2);
		public static readonly NPixelFormat RgbA8U = new NPixelFormat(3);

		private readonly int _value;

		private NPixelFormat(int value)
		{
			_value = value;
		}

		internal int Value
		{
			get { return _value; }
		}

		public NPixelType PixelType
		{
			get { return (NPixelType)_value; }
		}

		public bool Equals(NPixelFormat other)
		{
			return _value == other._value;
		}

		public override bool Equals(object obj)
		{
			return obj is NPixelFormat && Equals((NPixelFormat)obj);
		}

		public override int GetHashCode()
		{
			return _value;
		}

		public static bool operator ==(NPixelFormat left, NPixelFormat right)
		{
			return left._value == right._value;
		}

		public static bool operator !=(NPixelFormat left, NPixelFormat right)
		{
			return left._value != right._value;
		}
	}

	public sealed class NImage : NObject
	{
		internal NImage(HNObject handle)
			: base(handle)
		{
		}

		/// <summary>
		/// This stub decodes files only through System.Drawing, so it opens only the formats that
		/// library reads (bitmap, JPEG, PNG, GIF, TIFF). The Neurotec library uses its own codecs,
		/// which also read biometric image formats such as WSQ.
		/// </summary>
		public static NImage FromFile(string fileName)
		{
			using (Bitmap bitmap = new Bitmap(fileName))
			{
				return FromBitmap(bitmap);
			}
		}

		/// <summary>
		/// An RGB copy of the bitmap's pixels with its resolution.
		/// </summary>
		public static NImage FromBitmap(Bitmap bitmap)
		{
			if (bitmap == null) throw new ArgumentNullException("bitmap");
			HNObject handle;
			NResult.Check(NativeCore.NImageCreate(NPixelFormat.Rgb8U.Value, (uint)bitmap.Width, (uint)bitmap.Height, out handle));
			NImage image = new NImage(handle);
			NResult.Check(NativeCore.NImageSetResolution(handle, bitmap.HorizontalResolution, bitmap.VerticalResolution, false));
			int format, stride;
			IntPtr data = image.GetPixels(out format, out stride);
			BitmapData bits = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
			try
			{
				byte[] row = new byte[bitmap.Width * 3];
				for (int y = 0; y < bitmap.Height; y++)
				{
					Marshal.Copy(new IntPtr(bits.Scan0.ToInt64() + (long)y * bits.Stride), row, 0, row.Length);
					for (int x = 0; x < row.Length; x += 3)
					{
						byte blue = row[x];
						row[x] = row[x + 2];
						row[x + 2] = blue;
					}
					Marshal.Copy(row, 0, new IntPtr(data.ToInt64() + (long)y * stride), row.Length);
				}
			}
			finally
			{
				bitmap.UnlockBits(bits);
			}
			return image;
		}

		/// <summary>
		/// A 32-bit copy (Mono draws 24-bit bitmaps larger than their view blank).
		/// </summary>
		public Bitmap ToBitmap()
		{
			int width = (int)Width, height = (int)Height;
			Bitmap bitmap = new Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format32bppRgb);
			BitmapData bits = bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, System.Drawing.Imaging.PixelFormat.Format32bppRgb);
			try
			{
				ReadRows(height, 4, NRasterByteOrder.Bgr, (y, row) => Marshal.Copy(row, 0, new IntPtr(bits.Scan0.ToInt64() + (long)y * bits.Stride), row.Length));
			}
			finally
			{
				bitmap.UnlockBits(bits);
			}
			float horzResolution = HorzResolution, vertResolution = VertResolution;
			if (horzResolution > 0 && vertResolution > 0) bitmap.SetResolution(horzResolution, vertResolution);
			return bitmap;
		}

		/// <summary>
		/// Writes the pixels converted to the given format into the buffer, rows stride bytes apart,
		/// the image's top left pixel at (left, top), clipped to width and height.
		/// </summary>
		public void CopyTo(NPixelFormat pixelFormat, uint width, uint height, long stride, NBuffer buffer, uint left, uint top, NRasterByteOrder byteOrder)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			int bytesPerPixel = pixelFormat == NPixelFormat.Grayscale8U ? 1 : pixelFormat == NPixelFormat.Rgb8U ? 3 : pixelFormat == NPixelFormat.RgbA8U ? 4 : 0;
			if (bytesPerPixel == 0) throw new NotSupportedException("Unsupported pixel format");
			long columns = Math.Min(Width, Math.Max(0, (long)width - left)), rows = Math.Min(Height, Math.Max(0, (long)height - top));
			if (stride < width * bytesPerPixel || (height > 0 && (height - 1) * stride + width * bytesPerPixel > buffer.Size))
				throw new ArgumentException("The buffer is too small for the image");
			IntPtr target = buffer.Ptr;
			ReadRows(rows, bytesPerPixel, byteOrder, (y, row) => Marshal.Copy(row, 0, new IntPtr(target.ToInt64() + (top + y) * stride + left * bytesPerPixel), (int)columns * bytesPerPixel));
		}

		private IntPtr GetPixels(out int format, out int stride)
		{
			uint width, height;
			UIntPtr rowSize;
			IntPtr data;
			NResult.Check(NativeCore.NImageGetInfo(SafeHandle, out format, out width, out height, out rowSize, out data));
			stride = (int)rowSize.ToUInt32();
			return data;
		}

		/// <summary>
		/// Hands each of the first rows on to write, converted to 1 (gray), 3 or 4 bytes a pixel, colours
		/// in the given order; the row array is reused from row to row.
		/// </summary>
		private void ReadRows(long rows, int bytesPerPixel, NRasterByteOrder byteOrder, Action<int, byte[]> write)
		{
			int format, stride;
			IntPtr data = GetPixels(out format, out stride);
			int sourceBytes = format == 1 ? 1 : format == 2 ? 3 : 4, width = (int)Width;
			byte[] source = new byte[width * sourceBytes], row = new byte[width * bytesPerPixel];
			for (int y = 0; y < rows; y++)
			{
				Marshal.Copy(new IntPtr(data.ToInt64() + (long)y * stride), source, 0, source.Length);
				for (int x = 0; x < width; x++)
				{
					int s = x * sourceBytes, t = x * bytesPerPixel;
					byte red = source[s], green = sourceBytes == 1 ? red : source[s + 1], blue = sourceBytes == 1 ? red : source[s + 2];
					byte alpha = sourceBytes == 4 ? source[s + 3] : (byte)255;
					if (bytesPerPixel == 1)
					{
						row[t] = (byte)((red * 77 + green * 150 + blue * 29) >> 8);
						continue;
					}
					row[t] = byteOrder == NRasterByteOrder.Bgr ? blue : red;
					row[t + 1] = green;
					row[t + 2] = byteOrder == NRasterByteOrder.Bgr ? red : blue;
					if (bytesPerPixel == 4) row[t + 3] = alpha;
				}
				write(y, row);
			}
		}

		private uint[] GetSize()
		{
			int format;
			uint width, height;
			UIntPtr stride;
			IntPtr data;
			NResult.Check(NativeCore.NImageGetInfo(SafeHandle, out format, out width, out height, out stride, out data));
			return new[] { width, height };
		}

		public uint Width
		{
			get { return GetSize()[0]; }
		}

		public uint Height
		{
			get { return GetSize()[1]; }
		}

		public NPixelFormat PixelFormat
		{
			get
			{
				int format, stride;
				GetPixels(out format, out stride);
				return format == 1 ? NPixelFormat.Grayscale8U : format == 2 ? NPixelFormat.Rgb8U : NPixelFormat.RgbA8U;
			}
		}

		private float GetResolution(out float vertResolution, out bool isAspectRatio)
		{
			float horzResolution;
			NResult.Check(NativeCore.NImageGetResolution(SafeHandle, out horzResolution, out vertResolution, out isAspectRatio));
			return horzResolution;
		}

		public float HorzResolution
		{
			get
			{
				float vertResolution;
				bool isAspectRatio;
				return GetResolution(out vertResolution, out isAspectRatio);
			}
		}

		public float VertResolution
		{
			get
			{
				float vertResolution;
				bool isAspectRatio;
				GetResolution(out vertResolution, out isAspectRatio);
				return vertResolution;
			}
		}

		public bool ResolutionIsAspectRatio
		{
			get
			{
				float vertResolution;
				bool isAspectRatio;
				GetResolution(out vertResolution, out isAspectRatio);
				return isAspectRatio;
			}
		}
	}

	/// <summary>
	/// The image file formats that NImage.FromFile reads.
	/// </summary>
	public static class NImages
	{
		/// <summary>
		/// This stub lists only the five formats that System.Drawing can decode. The Neurotec
		/// library's filters also cover its own formats, such as WSQ.
		/// </summary>
		private static readonly string[][] Formats =
		{
			new[] { "BMP files", "*.bmp" },
			new[] { "JPEG files", "*.jpg;*.jpeg" },
			new[] { "PNG files", "*.png" },
			new[] { "GIF files", "*.gif" },
			new[] { "TIFF files", "*.tif;*.tiff" },
		};

		/// <summary>
		/// The masks of every readable format, separated by ';'.
		/// </summary>
		public static string GetOpenFileFilter()
		{
			return string.Join(";", Array.ConvertAll(Formats, format => format[1]));
		}

		/// <summary>
		/// An OpenFileDialog filter: one entry per format, optionally led by all images and ended by all files.
		/// </summary>
		public static string GetOpenFileFilterString(bool addAllImages, bool addAllFiles)
		{
			string filter = string.Join("|", Array.ConvertAll(Formats, format => string.Format("{0} ({1})|{1}", format[0], format[1])));
			if (addAllImages) filter = string.Format("All images|{0}|{1}", GetOpenFileFilter(), filter);
			if (addAllFiles) filter += "|All files (*.*)|*.*";
			return filter;
		}
	}
}
