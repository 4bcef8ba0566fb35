// Stand-in: a Windows Store bitmap whose pixels (4 bytes each, blue, green, red, alpha, rows
// without padding) lie in unmanaged memory that it allocates; nothing draws it.
using System;
using System.Runtime.InteropServices;
using Neurotec.Interop;
using Windows.Storage.Streams;

namespace Windows.UI.Xaml.Media.Imaging
{
	public class BitmapSource
	{
		internal BitmapSource(int pixelWidth, int pixelHeight)
		{
			PixelWidth = pixelWidth;
			PixelHeight = pixelHeight;
		}

		public int PixelWidth { get; private set; }

		public int PixelHeight { get; private set; }
	}

	public sealed class WriteableBitmap : BitmapSource
	{
		private readonly PixelMemory _pixelBuffer;

		public WriteableBitmap(int pixelWidth, int pixelHeight)
			: base(pixelWidth, pixelHeight)
		{
			_pixelBuffer = new PixelMemory((uint)pixelWidth * (uint)pixelHeight * 4u);
		}

		/// <summary>
		/// The pixels; the object also gives their address through IBufferByteAccess.
		/// </summary>
		public IBuffer PixelBuffer
		{
			get { return _pixelBuffer; }
		}

		/// <summary>
		/// Asks for a redraw; there is no screen here, so nothing follows.
		/// </summary>
		public void Invalidate()
		{
		}

		private sealed class PixelMemory : IBuffer, IBufferByteAccess
		{
			private readonly IntPtr _memory;
			private readonly uint _length;

			public PixelMemory(uint length)
			{
				_length = length;
				_memory = Marshal.AllocHGlobal(new IntPtr(length));
				Marshal.Copy(new byte[length], 0, _memory, (int)length);
			}

			~PixelMemory()
			{
				Marshal.FreeHGlobal(_memory);
			}

			public uint Length
			{
				get { return _length; }
			}

			public void Buffer(out IntPtr value)
			{
				value = _memory;
			}
		}
	}
}
