/*
 * Learns a textured patch from one scene and checks what recognition reports when the same patch
 * appears moved and scaled: position, size, score and transforms. It also covers how model IDs of
 * any object type are added, replaced and removed, and how tracking marks frames between full
 * recognitions.
 */
using System;
using System.Drawing;
using System.Linq;
using Neurotec.Drawing;
using Neurotec.Images;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.SentiSight.Tests
{
	public class RecognitionTests
	{
		private static readonly Rectangle Learned = new Rectangle(40, 40, 96, 64);
		// the patch 1.3 times as large, elsewhere
		private static readonly Rectangle Moved = new Rectangle(170, 120, 125, 83);

		[Fact]
		public void PatchLearnedFromOneImageIsFoundMovedAndScaledButNotInAnImageWithoutIt()
		{
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			{
				TestImages.LearnPatch(engine, model, Learned);
				Assert.Equal(SEStatus.Ok, engine.Recognition.AddModel(model, "patch"));
				using (NImage image = TestImages.Scene(3, Moved))
				{
					Assert.True(engine.Recognition.Recognize(image));
					using (SERecognitionDetails details = engine.Recognition.RecognitionDetails.Single())
					using (SEShape shape = details.Shape)
					{
						Assert.Equal("patch", details.ModelId);
						Assert.InRange(details.Score, engine.Recognition.Threshold, 100);
						Assert.False(details.IsTracked);
						Assert.InRange(shape.Center.X, 232.5 - 3, 232.5 + 3);
						Assert.InRange(shape.Center.Y, 161.5 - 3, 161.5 + 3);
						// The outline's width should be near 125, the moved patch's width.
						Assert.InRange(shape.Points.Max(p => p.X) - shape.Points.Min(p => p.X), 125 - 4, 125 + 4);
						Assert.True(shape.IsLocked);
						// the model-to-image transform undoes the image-to-model one and carries the outline
						double[,] forward = details.GetModelToImageTransform(), back = details.GetImageToModelTransform();
						for (int i = 0; i < 3; i++)
							for (int j = 0; j < 3; j++)
								Assert.Equal(i == j ? 1 : 0, Enumerable.Range(0, 3).Sum(k => forward[i, k] * back[k, j]), 6);
						using (SEShape similar = details.GetShape(SERecTransformType.Similarity))
							Assert.Equal(shape.Center.X, similar.Center.X, 6);
						// Nine is not a defined transform type, so it is out of range.
						Assert.Throws<ArgumentOutOfRangeException>(() => details.GetModelToImageTransform((SERecTransformType)9));
					}
				}
				// The same background without the patch yields no match and no details.
				using (NImage image = TestImages.Scene(3, null))
				{
					Assert.False(engine.Recognition.Recognize(image));
					Assert.Equal(0, engine.Recognition.RecognitionDetails.Count);
				}
			}
		}

		[Fact]
		public void RemoveModelAndRemoveAllModelsShowInModelIds()
		{
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			{
				TestImages.LearnPatch(engine, model, Learned);
				engine.Recognition.AddModel(model, "a");
				// Any object can serve as a model ID; here the engine itself does.
				engine.Recognition.AddModel(model, engine);
				// the same id again replaces the model
				engine.Recognition.AddModel(model, "a");
				object[] ids = engine.Recognition.GetModelIds();
				Assert.Equal(2, ids.Length);
				Assert.Equal("a", ids[0]);
				// The returned ID is another SEEngine object that wraps the same native handle, so
				// the two are compared by handle.
				using (SEEngine same = (SEEngine)ids[1])
					Assert.Equal(engine.SafeHandle.DangerousGetHandle(), same.SafeHandle.DangerousGetHandle());

				using (NImage image = TestImages.Scene(3, Moved))
				{
					Assert.True(engine.Recognition.Recognize(image));
					// The same model under two IDs gives one detail each.
					Assert.Equal(2, engine.Recognition.RecognitionDetails.Count);
					// a removed model's details go with it
					engine.Recognition.RemoveModel(engine);
					Assert.Equal(new object[] { "a" }, engine.Recognition.GetModelIds());
					Assert.Equal("a", engine.Recognition.RecognitionDetails[0].ModelId);
					Assert.Equal(1, engine.Recognition.RecognitionDetails.Count);
					// An ID that was never added throws.
					Assert.Throws<ArgumentException>(() => engine.Recognition.RemoveModel("b"));
					engine.Recognition.RemoveAllModels();
					Assert.Empty(engine.Recognition.GetModelIds());
					Assert.Equal(0, engine.Recognition.RecognitionDetails.Count);
					Assert.False(engine.Recognition.Recognize(image));
				}
			}
		}

		[Fact]
		public void TrackingMarksAModelFoundInTheFrameBeforeUntilAFullRecognitionIsDue()
		{
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			{
				TestImages.LearnPatch(engine, model, Learned);
				engine.Recognition.AddModel(model, "patch");
				engine.Recognition.UseTracking = true;
				// With period 3, frames 0 and 2 get a full recognition, and frame 1 is only
				// tracked.
				engine.Recognition.TrackingRecognitionPeriod = 3;
				bool[] tracked = new bool[4];
				int[] objectIds = new int[4];
				for (int frame = 0; frame < 4; frame++)
				{
					Rectangle place = Moved;
					// Each frame shifts the patch by (-5,+3), so the expected centre X is 232.5 -
					// 5 * frame.
					place.Offset(-5 * frame, 3 * frame);
					using (NImage image = TestImages.Scene(3, place))
						Assert.True(engine.Recognition.Recognize(image));
					using (SERecognitionDetails details = engine.Recognition.RecognitionDetails[0])
					using (SEShape shape = details.Shape)
					{
						Assert.InRange(shape.Center.X, 232.5 - 5 * frame - 3, 232.5 - 5 * frame + 3);
						tracked[frame] = details.IsTracked;
						objectIds[frame] = details.ObjectId;
					}
					// frames of another size than the tracking image size are not tracked
					if (frame == 2)
						engine.Recognition.TrackingImageSize = new Size(640, 480);
				}
				// Frame 1 is tracked and keeps frame 0's object ID. Frame 2 is due for a full
				// recognition and gets a new ID. Frame 3 is not tracked, because 640 x 480 differs
				// from the 320 x 240 frames.
				Assert.Equal(new[] { false, true, false, false }, tracked);
				Assert.Equal(objectIds[0], objectIds[1]);
				Assert.NotEqual(objectIds[1], objectIds[2]);
			}
		}
	}
}
