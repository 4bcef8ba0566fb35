/*
 * Exercises the SentiSight sample's code inside a fresh data folder set up by DataFolder. It
 * covers the template database and its SQLite file, saving and loading of options, the image
 * folder, file and video loaders, the options dialog and the geometry helpers. The loaders get
 * their paths through private fields set by reflection. Picture draws a plain image with a small
 * white square, which serves as frame content.
 */
using System;
using System.Data.SQLite;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Neurotec.Drawing;
using Neurotec.Images;
using Neurotec.Media;
using Neurotec.Samples.Forms;
using Neurotec.Samples.Source;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.Samples.Tests
{
	public class SourceTests : DataFolder
	{
		internal static Bitmap Picture(int width, int height, Color color)
		{
			Bitmap bitmap = new Bitmap(width, height);
			using (Graphics g = Graphics.FromImage(bitmap))
			{
				g.Clear(color);
				// The square starts at a quarter of the width and height and is one eighth of
				// each, so a 40x30 picture gets a 5x3 square at (10,7).
				g.FillRectangle(Brushes.White, width / 4, height / 4, width / 8, height / 8);
			}
			return bitmap;
		}

		private static void SetField(object target, string name, object value)
		{
			// If the field name is not found, GetField gives null and SetValue throws
			// NullReferenceException.
			target.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(target, value);
		}

		private string StoredIds()
		{
			string file = Path.Combine(_folder, "SentiSightSample", "SentiSight.db");
			using (SQLiteConnection connection = new SQLiteConnection("Data Source=" + file))
			using (SQLiteCommand command = new SQLiteCommand("SELECT TemplateId FROM Templates ORDER BY Id", connection))
			{
				connection.Open();
				using (SQLiteDataReader reader = command.ExecuteReader())
				{
					string ids = "";
					while (reader.Read()) ids += reader.GetString(0) + ";";
					return ids;
				}
			}
		}

		[Fact]
		public void DatabaseAppendsChecksRemovesAndClearsInTheFile()
		{
			Database database = new Database();
			int changes = 0;
			database.OnDatabaseChanged += d => changes++;
			database.Append("first", new byte[] { 1, 2 });
			database.Append("second", new byte[] { 3 });
			Assert.Equal("first;second;", StoredIds());
			Assert.Equal("second", database.GetTemplateId(1));
			Assert.Null(database.GetRecord(5));
			// Indexes out of range give a null record and an empty id instead of throwing.
			Assert.Equal("", database.GetTemplateId(-1));

			string checkedChanges = "";
			database.OnCheckedChanged += (index, check) => checkedChanges += index + ":" + check + " ";
			// Setting the same value twice raises one event, and SetChecked raises none, as the
			// recorded string shows.
			database.SetRecordChecked(1, false);
			database.SetRecordChecked(1, false);
			database.SetChecked(0, false);
			Assert.Equal("1:False ", checkedChanges);
			Assert.False(database.GetCheked(0));

			database.RemoveAt(0);
			Assert.Equal("second;", StoredIds());
			database.Clear();
			Assert.Equal("", StoredIds());
			database.Append("third", new byte[] { 4 });
			// The five changes are two appends, a removal, a clear and the last append; check
			// changes are not counted.
			Assert.Equal(5, changes);

			// The database reads its file when it starts again.
			Database reopened = new Database();
			reopened.Load();
			Assert.Equal(1, reopened.Count);
			Assert.Equal("third", reopened.GetTemplateId(0));
			Assert.Equal(new byte[] { 4 }, reopened.GetRecord(0).Template);
		}

		[Fact]
		public void OptionsSaveAndLoadBackWithDefaultsForMissingOrBrokenFiles()
		{
			string file = Path.Combine(_folder, "options.cfg");
			// A missing file gives the defaults, including a threshold of 60.
			Options options = Options.Load(file);
			Assert.Equal(60m, options.MatchingThreshold);
			options.MatchingThreshold = 75;
			options.TransformType = SERecTransformType.Similarity;
			options.ActiveShapeColor = Color.Red;
			Assert.True(options.Save());

			Options loaded = Options.Load(file);
			// Load also replaces the shared Options.Instance with the object it returns.
			Assert.Same(loaded, Options.Instance);
			Assert.Equal(75m, loaded.MatchingThreshold);
			Assert.Equal(SERecTransformType.Similarity, loaded.TransformType);
			Assert.Equal(Color.Red.ToArgb(), loaded.ActiveShapeColor.ToArgb());

			File.WriteAllText(file, "<Options><broken");
			Assert.Equal(60m, Options.Load(file).MatchingThreshold);
		}

		[Fact]
		public void DirectoryAndFileLoadersReadTheirImages()
		{
			foreach (string name in new[] { "a.png", "b.bmp" })
				using (Bitmap bitmap = Picture(40, 30, Color.Blue))
					bitmap.Save(Path.Combine(_folder, name), name.EndsWith("png") ? System.Drawing.Imaging.ImageFormat.Png : System.Drawing.Imaging.ImageFormat.Bmp);
			File.WriteAllText(Path.Combine(_folder, "notes.txt"), "");

			ImageDirectoryLoader directory = new ImageDirectoryLoader();
			Assert.False(directory.Load());
			SetField(directory, "_path", _folder);
			Assert.True(directory.Load());
			// The text file is not counted; only the png and bmp are.
			Assert.Equal(2, directory.ImageCount);

			ImageFileLoader files = new ImageFileLoader();
			SetField(files, "_filenames", new[] { Path.Combine(_folder, "b.bmp") });
			Assert.True(files.Load());
			using (NImage image = files.GetImage(0))
			{
				Assert.Equal(40u, image.Width);
				Assert.Equal(30u, image.Height);
			}
		}

		[Fact]
		public void VideoLoaderReadsFramesInAndOutOfOrder()
		{
			string file = Path.Combine(_folder, "video.avi");
			Color[] colors = { Color.Red, Color.Lime, Color.Blue, Color.Yellow };
			using (NMediaWriter writer = new NMediaWriter(file, 32, 24, 10))
				foreach (Color color in colors)
					using (Bitmap bitmap = Picture(32, 24, color))
					using (NImage image = NImage.FromBitmap(bitmap))
						writer.WriteVideoSample(image);

			using (VideoLoader loader = new VideoLoader(file))
			{
				Assert.True(loader.Load());
				Assert.Equal(4, loader.ImageCount);
				// Frames are read out of order and repeated to check that the loader can seek
				// backwards.
				foreach (int index in new[] { 0, 1, 3, 2, 0 })
				{
					using (NImage image = loader.GetImage(index))
					using (Bitmap bitmap = image.ToBitmap())
					{
						// (28,20) lies outside the white square, which spans (8,6) to (12,9) at
						// 32x24, and a tolerance of 40 per channel allows for colour changes in
						// the written video.
						Color pixel = bitmap.GetPixel(28, 20);
						Assert.True(Math.Abs(pixel.R - colors[index].R) < 40 && Math.Abs(pixel.G - colors[index].G) < 40 && Math.Abs(pixel.B - colors[index].B) < 40, index + ": " + pixel);
					}
				}
				Assert.Throws<ArgumentOutOfRangeException>(() => loader.GetImage(4));
			}
			// A missing file makes Load return false rather than throw.
			Assert.False(new VideoLoader(Path.Combine(_folder, "missing.avi")).Load());
		}

		[Fact]
		public void OptionsFormOkWritesOptionsEngineAndFile()
		{
			string file = Path.Combine(_folder, "options.cfg");
			Options.Load(file);
			using (SEEngine engine = new SEEngine())
			using (OptionsForm form = new OptionsForm(engine))
			{
				form.Show();
				((NumericUpDown)form.Controls.Find("matchingThresholdUpDown", true)[0]).Value = 80;
				((ComboBox)form.Controls.Find("comboTransformType", true)[0]).SelectedIndex = 2;
				((Button)form.Controls.Find("btnOk", true)[0]).PerformClick();

				Assert.Equal(DialogResult.OK, form.DialogResult);
				Assert.Equal(80m, Options.Instance.MatchingThreshold);
				Assert.Equal(80, engine.Recognition.Threshold);
				Assert.Equal(SERecTransformType.Affine, engine.Recognition.TransformType);
				Assert.Equal(80m, Options.Load(file).MatchingThreshold);
			}
		}

		[Fact]
		public void GeometryUtilsEdgeCases()
		{
			PointD p;
			// (4,3) is exactly the tolerance of 3 away from the segment and counts as a hit, while
			// 3.1 does not.
			Assert.True(GeometryUtils.SegmentPointTest(new PointD(0, 0), new PointD(10, 0), new PointD(4, 3), 3, out p));
			Assert.Equal(4, p.X);
			Assert.False(GeometryUtils.SegmentPointTest(new PointD(0, 0), new PointD(10, 0), new PointD(4, 3.1), 3, out p));
			// (0,1) is 1 from the end point, yet the test expects no hit; the zero-length segment
			// gives no hit either.
			Assert.False(GeometryUtils.SegmentPointTest(new PointD(0, 0), new PointD(10, 0), new PointD(0, 1), 3, out p));
			Assert.False(GeometryUtils.SegmentPointTest(new PointD(2, 2), new PointD(2, 2), new PointD(2, 3), 3, out p));
			// A point at (4.9,-4.9) counts as near the origin, but (5,0) does not.
			Assert.True(GeometryUtils.HitPoint(new PointF(4.9f, -4.9f), new PointF(0, 0)));
			Assert.False(GeometryUtils.HitPoint(new PointF(5, 0), new PointF(0, 0)));
			Assert.Equal(1, GeometryUtils.CosAngleBetween(new PointF(0, 0), new PointF(1, 0), new PointF(2, 0)));
			// A first leg of zero length gives NaN, not an exception.
			Assert.True(double.IsNaN(GeometryUtils.CosAngleBetween(new PointF(0, 0), new PointF(0, 0), new PointF(2, 0))));
		}
	}
}
