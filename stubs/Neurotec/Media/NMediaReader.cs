// Stand-in: reads the video frames of a RIFF AVI file whose first video stream holds uncompressed
// (24-bit BGR, bottom-up unless the height is negative) or MJPEG frames.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Neurotec.Images;

namespace Neurotec.Media
{
	public sealed class NMediaReader : IDisposable
	{
		private readonly bool _loop;
		private FileStream _stream;
		private readonly List<long> _frameOffsets = new List<long>();
		private readonly List<int> _frameSizes = new List<int>();
		private int _streamCount;
		private int _videoStream = -1;
		private bool _formatRead;
		private uint _scale;
		private uint _rate;
		private int _width;
		private int _height;
		private int _bitCount;
		private bool _isMjpeg;
		private bool _started;
		private int _index;

		/// <summary>
		/// Reads the file's headers and lists its video frames. Only video is read. With loop the
		/// stream starts over after its last frame instead of ending.
		/// </summary>
		public NMediaReader(string fileName, NMediaType mediaType, bool loop)
		{
			_loop = loop;
			_stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read);
			try
			{
				BinaryReader reader = new BinaryReader(_stream);
				if (_stream.Length < 12 || ReadFourCC(reader) != "RIFF") throw new FormatException("Not a RIFF file");
				long end = Math.Min(8 + (long)reader.ReadUInt32(), _stream.Length);
				if (ReadFourCC(reader) != "AVI ") throw new FormatException("Not an AVI file");
				Walk(reader, 12, end, false);
				if (!_formatRead) throw new FormatException("The file has no video stream");
				if (!_isMjpeg && _bitCount != 24) throw new NotSupportedException("Only uncompressed 24-bit and MJPEG frames are read");
				if (_rate == 0 || _scale == 0) throw new FormatException("The video stream has no frame rate");
			}
			catch
			{
				_stream.Dispose();
				throw;
			}
		}

		private static string ReadFourCC(BinaryReader reader)
		{
			return Encoding.ASCII.GetString(reader.ReadBytes(4));
		}

		/// <summary>
		/// Reads the chunks between position and end: descends into the header, stream and movie
		/// lists, takes the first video stream's header and format, and lists that stream's frames.
		/// </summary>
		private void Walk(BinaryReader reader, long position, long end, bool inMovie)
		{
			while (position + 8 <= end)
			{
				_stream.Position = position;
				string id = ReadFourCC(reader);
				long size = reader.ReadUInt32(), data = position + 8;
				if (id == "LIST")
				{
					string type = ReadFourCC(reader);
					if (type == "strl") _streamCount++;
					if (type == "hdrl" || type == "strl" || type == "movi" || type == "rec ")
						Walk(reader, data + 4, Math.Min(data + size, end), inMovie || type == "movi");
				}
				else if (inMovie)
				{
					// Frames of stream n are "nndc" (compressed) or "nndb" (uncompressed) chunks.
					if (_videoStream >= 0 && (id == _videoStream.ToString("00") + "dc" || id == _videoStream.ToString("00") + "db"))
					{
						_frameOffsets.Add(data);
						_frameSizes.Add((int)size);
					}
				}
				else if (id == "strh" && _videoStream < 0)
				{
					if (ReadFourCC(reader) == "vids")
					{
						_videoStream = _streamCount - 1;
						_stream.Position = data + 20;
						_scale = reader.ReadUInt32();
						_rate = reader.ReadUInt32();
					}
				}
				else if (id == "strf" && _videoStream == _streamCount - 1 && !_formatRead)
				{
					// A BITMAPINFOHEADER: size, width, height, planes, bit count, compression.
					reader.ReadUInt32();
					_width = reader.ReadInt32();
					_height = reader.ReadInt32();
					reader.ReadUInt16();
					_bitCount = reader.ReadUInt16();
					string compression = ReadFourCC(reader);
					_isMjpeg = compression.ToUpperInvariant() == "MJPG";
					if (compression != "\0\0\0\0" && !_isMjpeg) throw new NotSupportedException("Only uncompressed and MJPEG frames are read");
					_formatRead = true;
				}
				position = data + size + (size & 1);
			}
		}

		/// <summary>
		/// The time stamp of frame index: index * scale / rate seconds.
		/// </summary>
		private TimeSpan GetTimeStamp(int index)
		{
			return new TimeSpan((long)((decimal)index * _scale * TimeSpan.TicksPerSecond / _rate));
		}

		/// <summary>
		/// Starts (or starts over) at the first frame.
		/// </summary>
		public void Start()
		{
			_started = true;
			_index = 0;
		}

		public void Stop()
		{
			_started = false;
		}

		/// <summary>
		/// The time stamp of the frame that the next read returns. Setting it moves to the frame whose
		/// time span holds the value (past the last frame, to the end).
		/// </summary>
		public TimeSpan Position
		{
			get { return GetTimeStamp(_index); }
			set
			{
				int index = (int)Math.Min(_frameOffsets.Count, Math.Max(0, (long)((decimal)value.Ticks * _rate / _scale / TimeSpan.TicksPerSecond)));
				while (index < _frameOffsets.Count && GetTimeStamp(index + 1) <= value) index++;
				while (index > 0 && GetTimeStamp(index) > value) index--;
				_index = index;
			}
		}

		public NImage ReadVideoSample()
		{
			TimeSpan timeStamp, duration;
			return ReadVideoSample(out timeStamp, out duration);
		}

		/// <summary>
		/// The next frame, which the caller disposes, with its time stamp and duration; null at the end
		/// of the stream.
		/// </summary>
		public NImage ReadVideoSample(out TimeSpan timeStamp, out TimeSpan duration)
		{
			if (!_started) throw new InvalidOperationException("The reader is not started");
			if (_index >= _frameOffsets.Count && _loop) _index = 0;
			timeStamp = GetTimeStamp(_index);
			duration = TimeSpan.Zero;
			if (_index >= _frameOffsets.Count) return null;
			duration = GetTimeStamp(_index + 1) - timeStamp;
			return Decode(_index++);
		}

		private NImage Decode(int index)
		{
			// An empty chunk repeats the frame before it.
			while (index > 0 && _frameSizes[index] == 0) index--;
			byte[] data = new byte[_frameSizes[index]];
			_stream.Position = _frameOffsets[index];
			if (_stream.Read(data, 0, data.Length) != data.Length) throw new EndOfStreamException("The frame is cut short");
			if (_isMjpeg)
			{
				using (MemoryStream memory = new MemoryStream(data))
				using (Bitmap bitmap = new Bitmap(memory))
				{
					return NImage.FromBitmap(bitmap);
				}
			}
			int width = _width, height = Math.Abs(_height), stride = (width * 3 + 3) & ~3;
			if (data.Length < (long)stride * height) throw new EndOfStreamException("The frame is cut short");
			using (Bitmap bitmap = new Bitmap(width, height, PixelFormat.Format24bppRgb))
			{
				BitmapData bits = bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
				try
				{
					for (int y = 0; y < height; y++)
					{
						int row = _height > 0 ? height - 1 - y : y;
						Marshal.Copy(data, row * stride, new IntPtr(bits.Scan0.ToInt64() + (long)y * bits.Stride), width * 3);
					}
				}
				finally
				{
					bitmap.UnlockBits(bits);
				}
				return NImage.FromBitmap(bitmap);
			}
		}

		public void Dispose()
		{
			if (_stream != null)
			{
				_stream.Dispose();
				_stream = null;
			}
		}
	}
}
