using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Neurotec.Images;
using Neurotec.Interop;
using Windows.UI.Xaml.Media.Imaging;
using Xunit;

namespace Neurotec.Extensions.Tests
{
	public class NImageExtensionsTests
	{
		private static NImage Image(int width, int height)
		{
			using (Bitmap bitmap = new Bitmap(width, height))
			{
				for (int y = 0; y < height; y++)
				{
					// Red is 10 times x and green is 100 plus y, so pixel (2,1) reads back as 200,
					// 101, 20, 255.
					for (int x = 0; x < width; x++) bitmap.SetPixel(x, y, Color.FromArgb(10 * x, 100 + y, 200));
				}
				return NImage.FromBitmap(bitmap);
			}
		}

		private static byte[] Pixels(WriteableBitmap bitmap)
		{
			IntPtr data;
			((IBufferByteAccess)bitmap.PixelBuffer).Buffer(out data);
			byte[] bytes = new byte[bitmap.PixelBuffer.Length];
			Marshal.Copy(data, bytes, 0, bytes.Length);
			return bytes;
		}

		[Fact]
		public void WriteToPutsEveryPixelInBlueGreenRedAlphaOrder()
		{
			using (NImage image = Image(3, 2))
			{
				WriteableBitmap bitmap = image.WriteTo(null);
				Assert.Equal(new[] { 3, 2 }, new[] { bitmap.PixelWidth, bitmap.PixelHeight });
				Assert.Equal(new byte[]
				{
					200, 100, 0, 255, 200, 100, 10, 255, 200, 100, 20, 255,
					200, 101, 0, 255, 200, 101, 10, 255, 200, 101, 20, 255,
				}, Pixels(bitmap));
			}
		}

		[Fact]
		public void WriteToReusesOnlyABitmapOfTheSameSize()
		{
			using (NImage image = Image(3, 2))
			{
				WriteableBitmap same = new WriteableBitmap(3, 2);
				Assert.Same(same, image.WriteTo(same));
				Assert.Equal(200, Pixels(same)[0]);
				foreach (WriteableBitmap other in new[] { new WriteableBitmap(3, 3), new WriteableBitmap(2, 2) })
				{
					WriteableBitmap written = image.WriteTo(other);
					Assert.NotSame(other, written);
					Assert.Equal(new[] { 3, 2 }, new[] { written.PixelWidth, written.PixelHeight });
					// A target of another size is left as it was allocated, all zero.
					Assert.Equal(0, Pixels(other)[0]);
				}
			}
		}

		[Fact]
		public void ToBitmapSourceMakesANewBitmapEachTime()
		{
			using (NImage image = Image(2, 2))
			{
				BitmapSource first = image.ToBitmapSource(), second = image.ToBitmapSource();
				Assert.NotSame(first, second);
				Assert.Equal(Pixels((WriteableBitmap)first), Pixels((WriteableBitmap)second));
			}
		}
	}
}
