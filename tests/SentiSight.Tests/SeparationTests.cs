/*
 * Builds a background model by feeding the engine's separation part the same empty scene until it
 * reports completion. Frames with a red holder and a blue object are then separated into a mask, a
 * background and a segmented image. The second test saves an object model learnt from the holder
 * alone, loads it as the holder model, and resets it to show the holder leave and re-enter the
 * mask.
 */
using System;
using System.Drawing;
using Neurotec.Images;
using Neurotec.IO;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.SentiSight.Tests
{
	public class SeparationTests
	{
		/// <summary>
		/// The holder is centred at (130,180) and the item at (150,115); the item's bottom edge at
		/// y 150 touches the holder's top.
		/// </summary>
		private static readonly Rectangle Holder = new Rectangle(100, 150, 60, 60), Item = new Rectangle(120, 80, 60, 70);

		private static void AccumulateBackground(SEEngine engine, out int frames)
		{
			bool complete = false;
			// Calls continue until AccumulateBackground returns true or 100 calls have been made.
			// The increment runs after each call, so frames ends equal to the number of calls.
			for (frames = 0; !complete && frames < 100; frames++)
				using (NImage image = TestImages.Scene(5, null))
				{
					NImage background;
					complete = engine.Separation.AccumulateBackground(image, out background);
					background.Dispose();
				}
		}

		/// <summary>
		/// Whether the mask holds the pixel at the centre of the rectangle.
		/// </summary>
		private static bool Masked(NImage mask, Rectangle r)
		{
			using (Bitmap bitmap = mask.ToBitmap())
				return bitmap.GetPixel(r.X + r.Width / 2, r.Y + r.Height / 2).R == 255;
		}

		[Fact]
		public void BackgroundCompletesAfterEnoughFramesThenSeparationMasksAnObjectInFrontOfIt()
		{
			using (SEEngine engine = new SEEngine())
			using (NImage bare = TestImages.Scene(5, null))
			using (NImage scene = TestImages.Scene(5, null, null, Item))
			{
				NImage mask, background, segmented;
				// Separation before any background has been accumulated throws.
				Assert.Throws<InvalidOperationException>(() => engine.Separation.Separate(bare, out mask, out background, out segmented));
				int frames;
				AccumulateBackground(engine, out frames);
				// Completion takes more than one frame and comes before the 100-frame cap.
				Assert.InRange(frames, 2, 99);
				Assert.Equal(new Size(TestImages.Width, TestImages.Height), engine.Separation.ImageSize);

				Assert.True(engine.Separation.Separate(scene, out mask, out background, out segmented));
				using (mask)
				using (background)
				using (segmented)
				using (Bitmap cut = segmented.ToBitmap())
				using (Bitmap back = background.ToBitmap())
				{
					Assert.True(Masked(mask, Item));
					Assert.False(Masked(mask, Holder));
					// The segmented image keeps the object's pure blue and turns background pixels
					// black.
					Assert.Equal(Color.FromArgb(255, 0, 0, 255), cut.GetPixel(Item.X + 5, Item.Y + 5));
					Assert.Equal(Color.FromArgb(255, 0, 0, 0), cut.GetPixel(10, 10));
					using (Bitmap original = bare.ToBitmap())
						Assert.Equal(original.GetPixel(10, 10), back.GetPixel(10, 10));
				}
				// A frame with nothing in front of the background reports false, and its outputs
				// still need disposing.
				Assert.False(engine.Separation.Separate(bare, out mask, out background, out segmented));
				mask.Dispose();
				background.Dispose();
				segmented.Dispose();
				using (NImage other = NImage.FromBitmap(new Bitmap(16, 16)))
					Assert.Throws<ArgumentException>(() => engine.Separation.Separate(other, out mask, out background, out segmented));
			}
		}

		[Fact]
		public void LoadedHolderModelLeavesTheHolderOutOfTheMaskUntilReset()
		{
			using (SEEngine engine = new SEEngine())
			using (NImage holder = TestImages.Scene(5, null, Holder))
			using (NImage both = TestImages.Scene(5, null, Holder, Item))
			{
				int frames;
				AccumulateBackground(engine, out frames);
				NImage mask, background, segmented;
				bool[] held = new bool[3], item = new bool[3];
				// Step 0 is the baseline, step 1 loads the holder model, and step 2 resets it; the
				// item stays masked throughout.
				for (int step = 0; step < 3; step++)
				{
					// the holder alone teaches the emptied object model its colours, which then become the holder model
					if (step == 1)
					{
						engine.Separation.ResetObjectModel();
						Assert.True(engine.Separation.Separate(holder, out mask, out background, out segmented));
						mask.Dispose();
						background.Dispose();
						segmented.Dispose();
						using (NBuffer buffer = engine.Separation.SaveObjectModel())
						{
							// SaveObjectModel(buffer) writes into the given buffer and
							// LoadHolderModel reads from it; both return the model's size in
							// bytes.
							Assert.Equal(engine.Separation.GetObjectModelSize(), engine.Separation.SaveObjectModel(buffer));
							Assert.Equal(engine.Separation.GetObjectModelSize(), engine.Separation.LoadHolderModel(buffer));
						}
					}
					if (step == 2)
						engine.Separation.ResetHolderModel();
					Assert.True(engine.Separation.Separate(both, out mask, out background, out segmented));
					using (mask)
					{
						held[step] = Masked(mask, Holder);
						item[step] = Masked(mask, Item);
					}
					background.Dispose();
					segmented.Dispose();
				}
				Assert.Equal(new[] { true, false, true }, held);
				Assert.Equal(new[] { true, true, true }, item);

				using (NBuffer empty = new NBuffer(IntPtr.Zero, 0, false))
					Assert.Throws<ArgumentException>(() => engine.Separation.SaveObjectModel(empty));
				// Eight bytes that hold no saved model are refused with a format error.
				Assert.Throws<FormatException>(() => engine.Separation.LoadObjectModel(new byte[8]));
			}
		}
	}
}
