using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Neurotec.Devices;
using Neurotec.Samples.Controls;
using Xunit;

namespace Neurotec.Samples.Tests
{
	public class CameraThreadControlerTests
	{
		[Fact]
		public void WizardShowsTheCamerasFramesAndMovesOnOnceTheThreadStops()
		{
			Support.OnUiThread(() =>
			{
				using (Form form = new Form())
				{
					WizardControl wizard = new WizardControl { HideTabs = true, Dock = DockStyle.Fill };
					TabPage camera = new TabPage(), done = new TabPage();
					BitmapView view = new BitmapView { Dock = DockStyle.Fill };
					camera.Controls.Add(view);
					wizard.TabPages.AddRange(new[] { camera, done });
					form.Controls.Add(wizard);
					form.Show();

					CameraThreadControler controler = new CameraThreadControler { Camera = Support.Camera() };
					controler.OnFrameCaptured += image => view.Image = image.ToBitmap();
					// Selecting the done page happens in the stop event, so the assert after Stop
					// expects that event to have run by the time Stop returns.
					controler.OnCameraStopped += () => wizard.SelectedTab = done;
					Assert.True(controler.Start());
					Support.Until(() => view.Image != null);
					Assert.Equal(new Size(40, 30), view.Image.Size);
					Assert.Equal(Support.Colors[0].ToArgb(), view.Image.GetPixel(0, 0).ToArgb());
					controler.Stop();
					Assert.Same(done, wizard.SelectedTab);
					Assert.False(controler.Camera.IsCapturing);
				}
			});
		}

		[Fact]
		public void FramesComeInTurnThenTheStopEventAndNoMore()
		{
			Support.OnUiThread(() =>
			{
				CameraThreadControler controler = new CameraThreadControler { Camera = Support.Camera() };
				List<object> events = new List<object>();
				controler.OnFrameCaptured += image =>
				{
					using (Bitmap bitmap = image.ToBitmap())
					{
						// The lock here and in the Until condition keeps the list consistent if a
						// handler runs on another thread.
						lock (events) events.Add(bitmap.GetPixel(0, 0).ToArgb());
					}
				};
				controler.OnCameraStopped += () => { lock (events) events.Add("stopped"); };
				controler.Start();
				Support.Until(() => { lock (events) return events.Count >= 4; });
				controler.Stop();
				// Four frames from three files come as red, lime, blue and then red again, so the
				// camera wraps round to the first file.
				Assert.Equal(new object[] { Support.Colors[0].ToArgb(), Support.Colors[1].ToArgb(), Support.Colors[2].ToArgb(), Support.Colors[0].ToArgb() }, events.GetRange(0, 4));
				Assert.Equal("stopped", events[events.Count - 1]);
				Assert.Single(events, "stopped");
			});
		}

		[Fact]
		public void AFrameThatCannotBeReadStopsTheCameraWithItsError()
		{
			Support.OnUiThread(() =>
			{
				string folder = Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "broken")).FullName;
				File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "frames", "0.png"), Path.Combine(folder, "0.png"), true);
				// The second file has a png name but holds text, so reading it fails after one
				// good frame.
				File.WriteAllText(Path.Combine(folder, "1.png"), "not an image");
				CameraThreadControler controler = new CameraThreadControler { Camera = Support.Camera(folder) };
				bool stopped = false, shown = false;
				controler.OnCameraStopped += () => stopped = true;
				// Every 50 ms the timer closes any modal form, which is where the expected error
				// box appears, so that box does not hold the UI thread and stopped can become
				// true.
				using (Timer timer = new Timer { Interval = 50 })
				{
					timer.Tick += (sender, e) =>
					{
						foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToArray())
						{
							shown = true;
							box.Close();
						}
					};
					timer.Start();
					controler.Start();
					Support.Until(() => stopped);
				}
				Assert.True(shown);
				Assert.False(controler.Camera.IsCapturing);
			});
		}

		[Fact]
		public void WhileBusyStartAndACameraChangeAreRefused()
		{
			Support.OnUiThread(() =>
			{
				NCamera first = Support.Camera(), second = Support.Camera();
				CameraThreadControler controler = new CameraThreadControler { Camera = first };
				Assert.True(controler.Start());
				Assert.False(controler.Start());
				// Assert.Throws passes only for exactly Exception, not for a subclass.
				Assert.Throws<Exception>(() => controler.Camera = second);
				Assert.Same(first, controler.Camera);
				controler.Stop();
				controler.Camera = second;
				Assert.True(controler.Start());
				Assert.True(second.IsCapturing);
				controler.Stop();
			});
		}
	}
}
