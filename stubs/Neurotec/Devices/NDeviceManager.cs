// Stand-in: the device manager. Its cameras are folders of image files, named in the environment
// variable STUB_CAMERAS (folders separated by ':'); without the variable there is no camera.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;
using Neurotec.Images;
using Neurotec.Media;

namespace Neurotec.Devices
{
	[Flags]
	public enum NDeviceType
	{
		Camera = 1,
	}

	public sealed class NDeviceManager
	{
		private ReadOnlyCollection<NCamera> _devices = new ReadOnlyCollection<NCamera>(new NCamera[0]);

		/// <summary>
		/// The kinds of device that Initialize lists.
		/// </summary>
		public NDeviceType DeviceTypes { get; set; }

		/// <summary>
		/// Kept as set; the folders are read once, by Initialize.
		/// </summary>
		public bool AutoPlug { get; set; }

		/// <summary>
		/// Empty until Initialize.
		/// </summary>
		public ReadOnlyCollection<NCamera> Devices
		{
			get { return _devices; }
		}

		/// <summary>
		/// Lists one camera per folder of STUB_CAMERAS that holds image files, in the variable's order,
		/// when DeviceTypes includes cameras. Each camera has one format, the size of its first image.
		/// </summary>
		public void Initialize()
		{
			List<NCamera> cameras = new List<NCamera>();
			string folders = Environment.GetEnvironmentVariable("STUB_CAMERAS");
			if ((DeviceTypes & NDeviceType.Camera) != 0 && !string.IsNullOrEmpty(folders))
			{
				string[] masks = NImages.GetOpenFileFilter().Split(';');
				foreach (string folder in folders.Split(new[] { ':' }, StringSplitOptions.RemoveEmptyEntries))
				{
					if (!Directory.Exists(folder)) continue;
					List<string> files = new List<string>();
					foreach (string file in Directory.GetFiles(folder))
					{
						if (Array.IndexOf(masks, "*" + Path.GetExtension(file).ToLowerInvariant()) >= 0) files.Add(file);
					}
					if (files.Count == 0) continue;
					files.Sort(StringComparer.Ordinal);
					NVideoFormat format;
					using (Image first = Image.FromFile(files[0]))
					{
						format = new NVideoFormat((uint)first.Width, (uint)first.Height);
					}
					string name = Path.GetFileName(folder.TrimEnd('/'));
					cameras.Add(new NCamera(name.Length > 0 ? name : folder, files.ToArray(), format));
				}
			}
			_devices = new ReadOnlyCollection<NCamera>(cameras);
		}
	}
}
