using System;
using System.Drawing;
using Neurotec.Images;
using Xunit;

namespace Neurotec.SentiSight.Tests
{
	/// <summary>
	/// Images made in code: a background of random colour blocks, a textured patch, and plain
	/// coloured rectangles that stand for a holder (red) and an object (blue).
	/// </summary>
	internal static class TestImages
	{
		public const int Width = 320, Height = 240;

		public static NImage Scene(int seed, Rectangle? patch, Rectangle? holder = null, Rectangle? item = null)
		{
			using (Bitmap bitmap = Texture(Width, Height, 8, seed, 60))
			{
				using (Graphics g = Graphics.FromImage(bitmap))
				{
					if (patch != null)
						using (Bitmap texture = Texture(96, 64, 6, 1, 100))
							g.DrawImage(texture, patch.Value);
					if (holder != null)
						g.FillRectangle(Brushes.Red, holder.Value);
					if (item != null)
						g.FillRectangle(Brushes.Blue, item.Value);
				}
				return NImage.FromBitmap(bitmap);
			}
		}

		/// <summary>
		/// Blocks of the given side whose levels lie within contrast of the middle.
		/// </summary>
		public static Bitmap Texture(int width, int height, int block, int seed, int contrast)
		{
			Random random = new Random(seed);
			Bitmap bitmap = new Bitmap(width, height);
			using (Graphics g = Graphics.FromImage(bitmap))
				for (int y = 0; y < height; y += block)
					for (int x = 0; x < width; x += block)
					{
						int level = 128 + random.Next(-contrast, contrast + 1);
						using (SolidBrush brush = new SolidBrush(Color.FromArgb(level, 255 - level, level / 2)))
							g.FillRectangle(brush, x, y, block, block);
					}
			return bitmap;
		}

		/// <summary>
		/// White in the rectangle, black elsewhere.
		/// </summary>
		public static NImage Mask(Rectangle r)
		{
			using (Bitmap bitmap = new Bitmap(Width, Height))
			{
				using (Graphics g = Graphics.FromImage(bitmap))
					g.FillRectangle(Brushes.White, r);
				return NImage.FromBitmap(bitmap);
			}
		}

		public static SEShape Polygon(params double[] xy)
		{
			SEShape shape = new SEShape();
			for (int i = 0; i < xy.Length; i += 2)
				shape.Points.Add(new Neurotec.Drawing.PointD(xy[i], xy[i + 1]));
			return shape;
		}

		public static SEShape Box(Rectangle r)
		{
			return Polygon(r.Left, r.Top, r.Right, r.Top, r.Right, r.Bottom, r.Left, r.Bottom);
		}

		/// <summary>
		/// Learns the patch at its place in a scene as one region of the model, generalized.
		/// </summary>
		public static uint LearnPatch(SEEngine engine, SEModel model, Rectangle place)
		{
			uint[] refIds;
			using (NImage image = Scene(2, place))
			using (SEShape shape = Box(place))
				Assert.Equal(SEStatus.Ok, engine.Learning.AddToModel(model, image, null, new[] { shape }, out refIds)[0]);
			Assert.Equal(SEStatus.Ok, engine.Learning.GeneralizeModel(model));
			return refIds[0];
		}
	}
}
