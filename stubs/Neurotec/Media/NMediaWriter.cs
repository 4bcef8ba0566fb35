// Stand-in: writes frames into a RIFF AVI file with one MJPEG video stream, the format that
// NMediaReader reads.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using Neurotec.Images;

namespace Neurotec.Media
{
	public sealed class NMediaWriter : IDisposable
	{
		private const int KeyFrameFlag = 0x10;

		private FileStream _stream;
		private readonly BinaryWriter _writer;
		private readonly List<long> _frameOffsets = new List<long>();
		private readonly List<int> _frameSizes = new List<int>();
		private readonly long _totalFramesPosition;
		private readonly long _suggestedBufferPosition;
		private readonly long _lengthPosition;
		private readonly long _streamBufferPosition;
		private readonly long _movieStart;
		private int _largestFrame;

		/// <summary>
		/// Creates (or replaces) the file and writes its headers: frames of width x height pixels,
		/// frameRate frames a second.
		/// </summary>
		public NMediaWriter(string fileName, uint width, uint height, double frameRate)
		{
			_stream = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite);
			_writer = new BinaryWriter(_stream);
			uint scale = 1000, rate = (uint)Math.Round(frameRate * scale);

			WriteFourCC("RIFF");
			_writer.Write(0u);
			WriteFourCC("AVI ");
			long headerList = BeginList("hdrl");

			// The main header (AVIMAINHEADER).
			WriteFourCC("avih");
			_writer.Write(56u);
			_writer.Write((uint)Math.Round(1000000 / frameRate));
			_writer.Write(0u);
			_writer.Write(0u);
			_writer.Write((uint)KeyFrameFlag);
			_totalFramesPosition = _stream.Position;
			_writer.Write(0u);
			_writer.Write(0u);
			_writer.Write(1u);
			_suggestedBufferPosition = _stream.Position;
			_writer.Write(0u);
			_writer.Write(width);
			_writer.Write(height);
			_writer.Write(new byte[16]);

			long streamList = BeginList("strl");
			// The stream header (AVISTREAMHEADER).
			WriteFourCC("strh");
			_writer.Write(56u);
			WriteFourCC("vids");
			WriteFourCC("MJPG");
			_writer.Write(0u);
			_writer.Write((ushort)0);
			_writer.Write((ushort)0);
			_writer.Write(0u);
			_writer.Write(scale);
			_writer.Write(rate);
			_writer.Write(0u);
			_lengthPosition = _stream.Position;
			_writer.Write(0u);
			_streamBufferPosition = _stream.Position;
			_writer.Write(0u);
			_writer.Write(uint.MaxValue);
			_writer.Write(0u);
			_writer.Write((short)0);
			_writer.Write((short)0);
			_writer.Write((short)width);
			_writer.Write((short)height);

			// The stream format (BITMAPINFOHEADER).
			WriteFourCC("strf");
			_writer.Write(40u);
			_writer.Write(40u);
			_writer.Write((int)width);
			_writer.Write((int)height);
			_writer.Write((ushort)1);
			_writer.Write((ushort)24);
			WriteFourCC("MJPG");
			_writer.Write(width * height * 3);
			_writer.Write(new byte[16]);
			EndList(streamList);
			EndList(headerList);

			_movieStart = BeginList("movi");
		}

		private void WriteFourCC(string fourCC)
		{
			_writer.Write(Encoding.ASCII.GetBytes(fourCC));
		}

		/// <summary>
		/// Writes a list's header and returns the position of its size.
		/// </summary>
		private long BeginList(string type)
		{
			WriteFourCC("LIST");
			long sizePosition = _stream.Position;
			_writer.Write(0u);
			WriteFourCC(type);
			return sizePosition;
		}

		private void EndList(long sizePosition)
		{
			Patch(sizePosition, (uint)(_stream.Position - sizePosition - 4));
		}

		private void Patch(long position, uint value)
		{
			long end = _stream.Position;
			_stream.Position = position;
			_writer.Write(value);
			_stream.Position = end;
		}

		/// <summary>
		/// Appends the image, JPEG-compressed, as the next frame.
		/// </summary>
		public void WriteVideoSample(NImage image)
		{
			byte[] data;
			using (Bitmap bitmap = image.ToBitmap())
			using (MemoryStream memory = new MemoryStream())
			{
				bitmap.Save(memory, ImageFormat.Jpeg);
				data = memory.ToArray();
			}
			WriteFourCC("00dc");
			_writer.Write((uint)data.Length);
			_frameOffsets.Add(_stream.Position - 8);
			_frameSizes.Add(data.Length);
			_writer.Write(data);
			if ((data.Length & 1) != 0) _writer.Write((byte)0);
			_largestFrame = Math.Max(_largestFrame, data.Length);
		}

		/// <summary>
		/// Ends the movie list, writes the index and the frame counts, and closes the file.
		/// </summary>
		public void Close()
		{
			if (_stream == null) return;
			EndList(_movieStart);
			// Index entries: chunk id, flags, offset from the "movi" type, size.
			WriteFourCC("idx1");
			_writer.Write((uint)(16 * _frameOffsets.Count));
			for (int i = 0; i < _frameOffsets.Count; i++)
			{
				WriteFourCC("00dc");
				_writer.Write((uint)KeyFrameFlag);
				_writer.Write((uint)(_frameOffsets[i] - (_movieStart + 4)));
				_writer.Write((uint)_frameSizes[i]);
			}
			Patch(4, (uint)(_stream.Position - 8));
			Patch(_totalFramesPosition, (uint)_frameOffsets.Count);
			Patch(_suggestedBufferPosition, (uint)_largestFrame);
			Patch(_lengthPosition, (uint)_frameOffsets.Count);
			Patch(_streamBufferPosition, (uint)_largestFrame);
			_writer.Flush();
			_stream.Dispose();
			_stream = null;
		}

		public void Dispose()
		{
			Close();
		}
	}
}
