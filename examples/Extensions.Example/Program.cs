using System;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using Neurotec.Images;
using Neurotec.Interop;
using Neurotec.Media;
using Windows.UI.Xaml.Media.Imaging;

namespace Extensions.Example
{
	/// <summary>
	/// Reads the image file named by the first argument into a WriteableBitmap, prints the bitmap's
	/// size and its first pixel's bytes, then initializes media capture.
	/// </summary>
	public static class Program
	{
		public static async Task<int> Main(string[] args)
		{
			if (args.Length != 1)
			{
				Console.Error.WriteLine("usage: Extensions.Example.exe <image file>");
				return 2;
			}
			WriteableBitmap bitmap;
			using (NImage image = NImage.FromFile(args[0]))
			{
				bitmap = image.WriteTo(null);
			}
			IntPtr pixels;
			((IBufferByteAccess)bitmap.PixelBuffer).Buffer(out pixels);
			byte[] first = new byte[4];
			Marshal.Copy(pixels, first, 0, first.Length);
			Console.WriteLine("{0}x{1}, first pixel B G R A: {2} {3} {4} {5}", bitmap.PixelWidth, bitmap.PixelHeight, first[0], first[1], first[2], first[3]);
			await NMediaCapture.InitializeAsync();
			Console.WriteLine("Media capture initialized");
			return 0;
		}
	}
}
