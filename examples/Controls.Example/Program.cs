/*
 * Lists cameras through NDeviceManager and plays the first one's frames in a window, leaving
 * capture to a CameraThreadControler whose two events drive the view and the wizard. The window is
 * built completely before the controller is wired. Start runs once the form is shown. Stop is
 * called both from the button and when the form closes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Neurotec.Devices;
using Neurotec.Samples;
using Neurotec.Samples.Controls;

namespace Controls.Example
{
	/// <summary>
	/// A wizard with hidden tabs: the first page shows the frames of the first camera in STUB_CAMERAS,
	/// and its button stops the camera thread, whose stop event moves to the second page.
	/// </summary>
	public static class Program
	{
		[STAThread]
		public static int Main()
		{
			NDeviceManager manager = new NDeviceManager { DeviceTypes = NDeviceType.Camera };
			manager.Initialize();
			// With no camera the program exits with code 1 before any window is created.
			if (manager.Devices.Count == 0)
			{
				Console.Error.WriteLine("No camera: set STUB_CAMERAS to a folder of frames.");
				return 1;
			}

			Form form = new Form { Text = "Camera: " + manager.Devices[0], ClientSize = new Size(660, 540) };
			WizardControl wizard = new WizardControl { HideTabs = true, Dock = DockStyle.Fill };
			TabPage cameraPage = new TabPage("Camera"), stoppedPage = new TabPage("Stopped");
			BitmapView view = new BitmapView { Dock = DockStyle.Fill };
			Button stop = new Button { Text = "Stop and go on", Dock = DockStyle.Bottom };
			// The view is added first, so it is docked last and fills whatever space the
			// bottom-docked button leaves.
			cameraPage.Controls.AddRange(new Control[] { view, stop });
			stoppedPage.Controls.Add(new Label { Text = "The camera thread has stopped.", Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
			wizard.TabPages.AddRange(new[] { cameraPage, stoppedPage });
			form.Controls.Add(wizard);

			CameraThreadControler controler = new CameraThreadControler { Camera = manager.Devices[0] };
			controler.OnFrameCaptured += image =>
			{
				// The old bitmap is disposed only after the view holds the new one, so the view
				// never shows a disposed bitmap, and each frame's bitmap is released when the next
				// frame replaces it.
				Bitmap previous = view.Image;
				view.Image = image.ToBitmap();
				if (previous != null) previous.Dispose();
			};
			controler.OnCameraStopped += () => wizard.SelectedTab = stoppedPage;
			stop.Click += (sender, e) => controler.Stop();
			form.Shown += (sender, e) => controler.Start();
			form.FormClosing += (sender, e) => controler.Stop();
			Application.Run(form);
			return 0;
		}
	}
}
