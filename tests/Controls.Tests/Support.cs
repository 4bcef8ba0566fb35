using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using Neurotec.Devices;

namespace Neurotec.Samples.Tests
{
	/// <summary>
	/// Stand-in cameras over a folder of plain coloured frames, and one UI thread for every test: under
	/// Mono, windows and their posted messages belong to the thread that made the first of them.
	/// </summary>
	internal static class Support
	{
		public static readonly Color[] Colors = { Color.Red, Color.Lime, Color.Blue };

		private static readonly Control UiThread = StartUiThread();

		private static Control StartUiThread()
		{
			Control control = null;
			using (ManualResetEvent ready = new ManualResetEvent(false))
			{
				Thread thread = new Thread(() =>
				{
					control = new Control();
					control.CreateControl();
					ready.Set();
					Application.Run();
				});
				thread.IsBackground = true;
				thread.Start();
				ready.WaitOne();
			}
			return control;
		}

		/// <summary>
		/// Runs the test on the UI thread and rethrows what it threw.
		/// </summary>
		public static void OnUiThread(Action test)
		{
			Exception error = null;
			UiThread.Invoke((MethodInvoker)delegate
			{
				try
				{
					test();
				}
				catch (Exception e)
				{
					error = e;
				}
			});
			if (error != null) ExceptionDispatchInfo.Capture(error).Throw();
		}

		/// <summary>
		/// Pumps messages until the condition holds; fails after five seconds.
		/// </summary>
		public static void Until(Func<bool> condition)
		{
			DateTime end = DateTime.Now.AddSeconds(5);
			while (!condition() && DateTime.Now < end)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			Xunit.Assert.True(condition(), "timed out");
		}

		/// <summary>
		/// The frames in Colors, each 40x30, written once next to the test assembly.
		/// </summary>
		private static readonly string FramesFolder = WriteFrames();

		private static string WriteFrames()
		{
			string folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "frames");
			Directory.CreateDirectory(folder);
			for (int i = 0; i < Colors.Length; i++)
			{
				using (Bitmap bitmap = new Bitmap(40, 30))
				using (Graphics g = Graphics.FromImage(bitmap))
				{
					g.Clear(Colors[i]);
					bitmap.Save(Path.Combine(folder, i + ".png"), ImageFormat.Png);
				}
			}
			return folder;
		}

		/// <summary>
		/// A new camera over folder (FramesFolder when null), the first of STUB_CAMERAS while the
		/// manager lists them.
		/// </summary>
		public static NCamera Camera(string folder = null)
		{
			string cameras = Environment.GetEnvironmentVariable("STUB_CAMERAS");
			Environment.SetEnvironmentVariable("STUB_CAMERAS", folder ?? FramesFolder);
			try
			{
				NDeviceManager manager = new NDeviceManager { DeviceTypes = NDeviceType.Camera };
				manager.Initialize();
				return manager.Devices[0];
			}
			finally
			{
				Environment.SetEnvironmentVariable("STUB_CAMERAS", cameras);
			}
		}
	}
}
