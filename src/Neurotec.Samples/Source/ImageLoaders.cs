/*
 * Gives a common way to pull images one at a time from a source the user picks. ShowDialog chooses
 * the source, Load builds the list, and ImageCount with GetImage read it by position. Two
 * implementations read image files from disk: one takes every matching file at the top level of a
 * chosen folder, the other a multi-file selection. Both GetImage methods decode the file again on
 * each call, refuse very large images in a 32-bit process, and resample images whose horizontal
 * and vertical resolutions differ.
 */
using System;
using System.IO;
using System.Collections;
using System.Windows.Forms;

using Neurotec.Drawing;
using Neurotec.Images;
using Neurotec.IO;
using Neurotec.Samples.Source;

namespace Neurotec.Samples.Source
{
	public abstract class ImageLoader : IDisposable
	{
		public abstract DialogResult ShowDialog(IWin32Window parent, bool save);
		public abstract bool Load();

		public abstract int ImageCount { get; }
		public abstract NImage GetImage(int index);
		public virtual String GetImageDescription(int index)
		{
			return String.Empty;
		}

		public abstract void Dispose();

		protected bool CheckImageSize(NImage image)
		{
			// IntPtr.Size of 4 means a 32-bit process. Above 8,000,000 pixels the image is
			// refused, so 4000 x 2500 (10,000,000) fails while 2000 x 2000 passes.
			if ((IntPtr.Size == 4) && (image.Width * image.Height > 8000000))
			{
				MessageBox.Show("32 bit sample can't process image this large", "Image to large", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}
			return true;
		}
	}

	public class ImageDirectoryLoader : ImageLoader
	{
		private readonly string _pattern;
		private readonly ArrayList _filenames;
		private string _path;

		public ImageDirectoryLoader()
		{
			// A semicolon-separated list of file masks; Load runs a separate directory search for
			// each one.
			_pattern = NImages.GetOpenFileFilter();
			_filenames = new ArrayList();
		}

		public override DialogResult ShowDialog(IWin32Window parent, bool save)
		{
			FolderBrowserDialog folder = new FolderBrowserDialog();
			DialogResult result = folder.ShowDialog(parent);
			if (result == DialogResult.OK)
				_path = folder.SelectedPath;

			return result;
		}

		public override bool Load()
		{
			if (!string.IsNullOrEmpty(_path) && Directory.Exists(_path))
			{
				// add selected filenames
				string[] masks = _pattern.Split(';');
				foreach (string mask in masks)
				{
					// Each mask's results are appended to the entries already in the list, so a
					// file matching two masks is listed once per mask.
					_filenames.AddRange(Directory.GetFiles(_path, mask, SearchOption.TopDirectoryOnly));
				}
				return true;
			}

			return false;
		}

		public override int ImageCount
		{
			get { return (_filenames.Count); }
		}

		public override NImage GetImage(int index)
		{
			NImage image = NImage.FromFile((string)_filenames[index]);
			if (!CheckImageSize(image))
			{
				image.Dispose();
				return null;
			}
			// Scales to the larger resolution. With horizontal 300 and vertical 600 dpi carried by
			// the bitmap, a 1000-pixel width becomes ceil(600 * 1000 / 300) = 2000, while the
			// height keeps its size.
			if (image.VertResolution != image.HorzResolution)
			{
				using (System.Drawing.Bitmap bitmap = image.ToBitmap())
				{
					float resolution = Math.Max(image.VertResolution, image.HorzResolution);
					using (System.Drawing.Bitmap newBitmap = new System.Drawing.Bitmap(bitmap, (int)Math.Ceiling(resolution * bitmap.Width / bitmap.HorizontalResolution),
						(int)Math.Ceiling(resolution * bitmap.Height / bitmap.VerticalResolution)))
					{
						// The decoded original is disposed and an NImage built from the resampled
						// bitmap is returned; the caller owns whatever GetImage returns.
						image.Dispose();
						return NImage.FromBitmap(newBitmap);
					}
				}
			}
			return image;
		}

		public override void Dispose()
		{
			// nothing to do
		}
	}

	public class ImageFileLoader : ImageLoader
	{
		private string[] _filenames;

		public override DialogResult ShowDialog(IWin32Window parent, bool save)
		{
			OpenFileDialog dialog = new OpenFileDialog();
			dialog.Filter = NImages.GetOpenFileFilterString(true, true);
			dialog.Multiselect = true;
			DialogResult result = dialog.ShowDialog(parent);
			if (result == DialogResult.OK)
				_filenames = dialog.FileNames;

			return result;
		}

		public override bool Load()
		{
			// True when the dialog returned at least one file; ShowDialog must have succeeded
			// first.
			return _filenames.Length >= 1;
		}

		public override int ImageCount
		{
			get { return (_filenames.Length); }
		}

		public override NImage GetImage(int index)
		{
			NImage image = NImage.FromFile(_filenames[index]);
			if (!CheckImageSize(image))
			{
				image.Dispose();
				return null;
			}
			if (image.VertResolution != image.HorzResolution)
			{
				using (System.Drawing.Bitmap bitmap = image.ToBitmap())
				{
					float resolution = Math.Max(image.VertResolution, image.HorzResolution);
					using (System.Drawing.Bitmap newBitmap = new System.Drawing.Bitmap(bitmap, (int)Math.Ceiling(resolution * bitmap.Width / bitmap.HorizontalResolution),
						(int)Math.Ceiling(resolution * bitmap.Height / bitmap.VerticalResolution)))
					{
						image.Dispose();
						return NImage.FromBitmap(newBitmap);
					}
				}
			}
			return image;
		}

		public override void Dispose()
		{
			// nothing to do
		}
	}
}
