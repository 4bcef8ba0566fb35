/*
 * Serves video frames by index through an NMediaReader. Load decodes the file once, keeping only
 * the frame timestamps, then restarts the reader. GetImage reads forward and seeks only when a
 * request is not the frame after the previous one. Load must run before GetImage.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Neurotec.Images;
using Neurotec.Media;

namespace Neurotec.Samples.Source
{
	public class VideoLoader : ImageLoader
	{
		string _filename;
		NMediaReader _reader;
		int _previousFrame;
		List<TimeSpan> _frames = new List<TimeSpan>();

		public VideoLoader()
		{
		}

		public VideoLoader(string filename)
		{
			_filename = filename;
		}

		public override DialogResult ShowDialog(IWin32Window parent, bool save)
		{
			FileDialog dialog;
			if (save)
				dialog = new SaveFileDialog();
			else
				dialog = new OpenFileDialog();

			dialog.Filter = "AVI Files|*.avi|All Files|*.*";
			DialogResult result = dialog.ShowDialog(parent);
			if (result == DialogResult.OK)
				_filename = dialog.FileName;

			return result;
		}

		public override bool Load()
		{
			try
			{
				_previousFrame = -1;
				_frames.Clear();

				_reader = new NMediaReader(_filename, NMediaType.Video, false);
				_reader.Start();

				TimeSpan timeStamp, duration;
				while (true)
				{
					// Each frame is disposed at once; a null image ends the scan.
					using (NImage image = _reader.ReadVideoSample(out timeStamp, out duration))
					{
						if (image == null)
							break;
					}
					_frames.Add(timeStamp);
				}

				// unfortunately this is necessary
				_reader.Stop();
				// Stop then Start returns the reader to the beginning, which matches
				// _previousFrame of -1, so frame 0 is read without a seek.
				_reader.Start();

				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/* properties */

		public override Int32 ImageCount
		{
			get { return _frames.Count; }
		}

		public string Filename
		{
			get { return _filename; }
		}

		public override NImage GetImage(Int32 index)
		{
			if (index < 0) throw new ArgumentOutOfRangeException("index");
			if (index >= _frames.Count) throw new ArgumentOutOfRangeException("index");

			// After frame 4, a request for frame 5 reads straight on, while a request for 9 or 2
			// seeks to that frame's stored timestamp.
			if (index != _previousFrame + 1)
			{
				// we need to move to another position, so do it
				_reader.Position = _frames[index];
			}
			NImage image = _reader.ReadVideoSample();
			// Restarts once: a read that fails on a restarted reader gives null.
			if (image == null && _previousFrame != -1)
			{
				// restart, to workaround issue
				_reader.Start();
				_previousFrame = -1;
				return GetImage(index);
			}
			_previousFrame = index;
			return image;
		}

		public override void Dispose()
		{
			if (_reader != null)
				_reader.Dispose();
		}
	}
}
