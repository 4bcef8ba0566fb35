/*
 * Converts an NImage into a XAML WriteableBitmap by copying its pixels directly into the bitmap's
 * native pixel buffer. WriteTo reuses the bitmap it is given when the size matches and otherwise
 * creates a new one. ToBitmapSource passes null, so it always gets a fresh bitmap.
 */
using System;

namespace Neurotec.Images
{
	#region Windows 8 extensions

	public static class NImageExtensions
	{
		public static Windows.UI.Xaml.Media.Imaging.WriteableBitmap WriteTo(this NImage image, Windows.UI.Xaml.Media.Imaging.WriteableBitmap bitmap)
		{
			NPixelFormat pixelFormat = image.PixelFormat;
			uint width = image.Width;
			uint height = image.Height;

			if (pixelFormat.PixelType == NPixelType.Undefined)
			{
				throw new NotSupportedException("NImage with undefined pixel type conversion to Bitmap is not supported");
			}

			// The int casts below need each dimension to fit in Int32.
			if (width > Int32.MaxValue || height > Int32.MaxValue)
			{
				throw new NotSupportedException("NImage with dimensions greater than Int32.MaxValue conversion to WritableBitmap is not supported");
			}

			// A null or differently sized bitmap is replaced, so callers must use the returned
			// bitmap, not the argument.
			if (bitmap == null || bitmap.PixelWidth != (int)image.Width || bitmap.PixelHeight != (int)image.Height)
			{
				bitmap = new Windows.UI.Xaml.Media.Imaging.WriteableBitmap((int)image.Width, (int)image.Height);
			}

			var nativeBuffer = bitmap.PixelBuffer;
			var byteAccess = (Neurotec.Interop.IBufferByteAccess)(bitmap.PixelBuffer);
			IntPtr pData;
			byteAccess.Buffer(out pData);
			using (var buffer = new Neurotec.IO.NBuffer(pData, nativeBuffer.Length, false))
			{
				// Each row is width*4 bytes, one per channel in BGR order plus alpha; for example,
				// a width of 640 gives a 2560-byte stride.
				image.CopyTo(NPixelFormat.RgbA8U, image.Width, image.Height, image.Width * 4u, buffer, 0U, 0U, NRasterByteOrder.Bgr);
			}

			// Invalidate so update will be visible
			bitmap.Invalidate();
			return bitmap;
		}

		public static Windows.UI.Xaml.Media.Imaging.BitmapSource ToBitmapSource(this NImage image)
		{
			return image.WriteTo(null);
		}
	}

	#endregion
}
