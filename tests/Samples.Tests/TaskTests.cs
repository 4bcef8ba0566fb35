/*
 * Drives the sample app's LearnTask and RecognizeTask through a real SEEngine on scenes drawn in
 * code. In the first test a region is outlined with DrawSelectionTool clicks, committed when the
 * task moves to the next image, and proposed there by recognition. It is then named through
 * dialogs that a timer answers, saved to a Database, and finally found by a fresh RecognizeTask
 * that reads the same Database. The second test checks that clearing a frame takes its committed
 * region out of both the task's model and the engine.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Neurotec.Images;
using Neurotec.Samples.Controls;
using Neurotec.Samples.Forms;
using Neurotec.Samples.Source;
using Neurotec.Samples.Tasks;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.Samples.Tests
{
	public class TaskTests : DataFolder
	{
		/// <summary>
		/// A textured patch (96 x 64) at the given place on a background of another texture.
		/// </summary>
		private static NImage Scene(int x, int y)
		{
			// The background uses seed 7, 8-pixel blocks and contrast 50, while the patch uses
			// seed 1, 6-pixel blocks and contrast 110. The patch therefore stands out, and the
			// same x and y always give the same pixels.
			using (Bitmap bitmap = Texture(320, 240, 8, 7, 50))
			{
				using (Graphics g = Graphics.FromImage(bitmap))
				using (Bitmap patch = Texture(96, 64, 6, 1, 110))
					g.DrawImage(patch, x, y, 96, 64);
				return NImage.FromBitmap(bitmap);
			}
		}

		private static Bitmap Texture(int width, int height, int block, int seed, int contrast)
		{
			// A fixed seed makes every call with the same arguments paint the same bitmap. Red and
			// green each lie in 128-contrast to 128+contrast-1, because the upper bound of Next is
			// exclusive, and blue stays 128. With contrast 110, red spans 18 to 237.
			Random random = new Random(seed);
			Bitmap bitmap = new Bitmap(width, height);
			using (Graphics g = Graphics.FromImage(bitmap))
				for (int y = 0; y < height; y += block)
					for (int x = 0; x < width; x += block)
						using (SolidBrush brush = new SolidBrush(Color.FromArgb(128 + random.Next(-contrast, contrast), 128 + random.Next(-contrast, contrast), 128)))
							g.FillRectangle(brush, x, y, block, block);
			// The caller owns the bitmap and disposes it.
			return bitmap;
		}

		private static void Click(Tool tool, Control box, int x, int y)
		{
			// Sends only a left-button press with one click and no wheel delta; no move or release
			// follows.
			tool.OnMouseDown(box, new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
		}

		/// <summary>
		/// Answers the dialogs that open while action runs: each TextEntryForm gets the next ID and
		/// OK, any other form (a message box) is closed and counted.
		/// </summary>
		private static int AnswerDialogs(Queue<string> ids, Action action)
		{
			HashSet<Form> answered = new HashSet<Form>();
			int messages = 0;
			// A Windows Forms timer ticks on the UI message loop, so the handler runs only while
			// action pumps messages, as it does while a modal dialog is shown.
			using (Timer timer = new Timer { Interval = 100 })
			{
				timer.Tick += (s, e) =>
				{
					// HashSet.Add returns true only the first time a form is seen, so each open
					// form, the non-modal ones included, is looked at once. ToArray takes a
					// snapshot because closing a form changes OpenForms during the loop.
					foreach (Form form in Application.OpenForms.Cast<Form>().Where(answered.Add).ToArray())
					{
						TextEntryForm entry = form as TextEntryForm;
						if (entry != null)
						{
							// Dequeue throws if more entry dialogs open than IDs were queued.
							entry.Value = ids.Dequeue();
							((Button)entry.Controls.Find("btnOK", true)[0]).PerformClick();
						}
						else if (form.Modal)
						{
							messages++;
							form.Close();
						}
					}
				};
				timer.Start();
				action();
			}
			// Only modal forms that are not entry dialogs are counted.
			return messages;
		}

		[Fact]
		public void LearnedSelectionIsProposedAgainSavedAndRecognized()
		{
			Database database = new Database();
			database.OnDatabaseChanged += d => { };
			// The record "taken" sits at index 0 so that a duplicate ID can be refused later.
			database.Append("taken", new byte[] { 1 });
			using (SEEngine engine = new SEEngine())
			using (ObjectSelectionBox box = new ObjectSelectionBox())
			using (NImage first = Scene(40, 40), second = Scene(180, 130))
			{
				LearnTask task = new LearnTask(engine, 2, database);
				string quality;
				task.SetCurrentImage(0, first, out quality);
				ObjectSelections selections = task.ObjectSelections;
				Assert.Empty(selections);
				DrawSelectionTool draw = new DrawSelectionTool(box);
				box.SetObjectSelections(selections);
				box.Tool = draw;
				// The four corners (40,40), (136,40), (136,104) and (40,104) trace the 96 x 64
				// patch drawn by Scene(40, 40). The fifth click lands next to the first corner,
				// after which one uncommitted region exists.
				Click(draw, box, 40, 40);
				Click(draw, box, 136, 40);
				Click(draw, box, 136, 104);
				Click(draw, box, 40, 104);
				Click(draw, box, 41, 41);
				Assert.False(Assert.Single(selections).IsCommited);

				// Moving on commits the drawn region, and recognition proposes it on the next image.
				task.SetCurrentImage(1, second, out quality);
				// The quality is returned as text holding an integer between 1 and 100.
				Assert.InRange(int.Parse(quality), 1, 100);
				ObjectSelection proposed = Assert.Single(task.ObjectSelections);
				// The second scene's patch at (180,130) measuring 96 x 64 has its centre at
				// (228,162), and each axis allows 4 pixels either way.
				Assert.InRange(proposed.GetCenter().X, 224, 232);
				Assert.InRange(proposed.GetCenter().Y, 158, 166);

				// An empty and a taken ID are refused with a message before "rose" is saved.
				Assert.Equal(2, AnswerDialogs(new Queue<string>(new[] { "", "taken", "rose" }), () => Assert.True(task.OnClose(null, false, out quality))));
				task.Dispose();
				// "rose" follows "taken" at index 1; removing index 0 leaves "rose" as the only
				// record for the recognition half.
				Assert.Equal("rose", database.GetTemplateId(1));
				database.RemoveAt(0);
			}

			using (SEEngine engine = new SEEngine())
			using (NImage second = Scene(180, 130))
			{
				RecognizeTask task = new RecognizeTask(engine, 1, database);
				// With this subscription, unchecking a record drops its detections on the current
				// image, as the asserts below show.
				database.OnCheckedChanged += task.OnCheckedChanged;
				string quality;
				task.SetCurrentImage(0, second, out quality);
				Assert.StartsWith("rose (", Assert.Single(task.ObjectSelections).Details);
				database.SetRecordChecked(0, false);
				Assert.Empty(task.ObjectSelections);
				database.SetRecordChecked(0, true);
				Assert.Single(task.ObjectSelections);
				task.Dispose();
			}
		}

		[Fact]
		public void ClearingAFrameTakesItsLastRegionOutOfTheModel()
		{
			using (SEEngine engine = new SEEngine())
			using (NImage first = Scene(40, 40), second = Scene(180, 130))
			{
				LearnTask task = new LearnTask(engine, 2, new Database());
				string quality;
				task.SetCurrentImage(0, first, out quality);
				// The square matches the patch at (40,40) in the first scene.
				task.ObjectSelections.Add(new ObjectSelection(0, 0, ObjectSelection.ShapeFromPoints(new[] { new PointF(40, 40), new PointF(136, 40), new PointF(136, 104), new PointF(40, 104) }), true));
				task.SetCurrentImage(1, second, out quality);
				// Leaving the frame and coming back commits the region.
				task.SetCurrentImage(0, first, out quality);
				Assert.True(task.ObjectSelections[0].IsCommited);
				// An edit since the commit leaves the region in the model until it is cleared.
				task.ObjectSelections[0].Translate(5, 0);
				// After ClearFrame the model is empty, the selections are empty and marked
				// invalid, and the engine holds no model IDs.
				task.ClearFrame();
				Assert.True(task.Model.IsEmpty);
				Assert.Empty(task.ObjectSelections);
				Assert.True(task.ObjectSelections.IsInvalid);
				Assert.Empty(engine.Recognition.GetModelIds());
				task.Dispose();
			}
		}
	}
}
