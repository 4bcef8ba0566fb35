// Stand-in: a camera that plays the image files of a folder in name order, over and over, one frame
// every FrameInterval.
using System;
using System.Diagnostics;
using System.Threading;
using Neurotec.Images;
using Neurotec.Media;

namespace Neurotec.Devices
{
	public sealed class NCamera
	{
		/// <summary>
		/// The pace of the frames: ten a second.
		/// </summary>
		private static readonly TimeSpan FrameInterval = TimeSpan.FromMilliseconds(100);

		private readonly object _lock = new object();
		private readonly Stopwatch _clock = Stopwatch.StartNew();
		private readonly string _name;
		private readonly string[] _files;
		private readonly NVideoFormat _format;
		private bool _isCapturing;
		private int _next;
		private TimeSpan _due;

		internal NCamera(string name, string[] files, NVideoFormat format)
		{
			_name = name;
			_files = files;
			_format = format;
		}

		public bool IsCapturing
		{
			get
			{
				lock (_lock)
				{
					return _isCapturing;
				}
			}
		}

		/// <summary>
		/// Starts from the first file; does nothing while already capturing.
		/// </summary>
		public void StartCapturing()
		{
			lock (_lock)
			{
				if (_isCapturing) return;
				_isCapturing = true;
				_next = 0;
				_due = _clock.Elapsed;
			}
		}

		/// <summary>
		/// Also ends a GetFrame that is waiting for its frame, which then returns null.
		/// </summary>
		public void StopCapturing()
		{
			lock (_lock)
			{
				_isCapturing = false;
				Monitor.PulseAll(_lock);
			}
		}

		/// <summary>
		/// Waits until FrameInterval has passed since the previous frame, then returns the next file's
		/// image, which the caller disposes; after the last file comes the first again. Null when the
		/// camera is not capturing.
		/// </summary>
		public NImage GetFrame()
		{
			string file;
			lock (_lock)
			{
				while (_isCapturing)
				{
					TimeSpan wait = _due - _clock.Elapsed;
					if (wait <= TimeSpan.Zero) break;
					Monitor.Wait(_lock, wait);
				}
				if (!_isCapturing) return null;
				file = _files[_next];
				_next = (_next + 1) % _files.Length;
				_due = _clock.Elapsed + FrameInterval;
			}
			return NImage.FromFile(file);
		}

		/// <summary>
		/// The one format: the size of the folder's first image.
		/// </summary>
		public NMediaFormat[] GetFormats()
		{
			return new NMediaFormat[] { _format };
		}

		public NMediaFormat GetCurrentFormat()
		{
			return _format;
		}

		/// <summary>
		/// Takes only a format equal to the camera's own.
		/// </summary>
		public void SetCurrentFormat(NMediaFormat format)
		{
			if (!_format.Equals(format)) throw new ArgumentException("The camera does not offer this format", "format");
		}

		/// <summary>
		/// The name of the camera's folder.
		/// </summary>
		public override string ToString()
		{
			return _name;
		}
	}
}
