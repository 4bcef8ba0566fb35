/*
 * Checks the learning side of SEEngine: the per-region statuses for bad masks, crossing shapes and
 * flat images, and the rule that recognition accepts a model only when it is non-empty and
 * generalized. It also covers region quality, removal by reference ID, and a save and load round
 * trip that gives the same bytes and the same recognition score.
 */
using System;
using System.Drawing;
using Neurotec.Images;
using Neurotec.IO;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.SentiSight.Tests
{
	public class LearningTests
	{
		/// <summary>
		/// Matches the 96 x 64 size of the patch that TestImages.Scene draws.
		/// </summary>
		private static readonly Rectangle Patch = new Rectangle(40, 40, 96, 64);

		[Fact]
		public void StatusesForEmptyMaskInvalidShapeNothingToLearnAndModelsNotReadyForRecognition()
		{
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			using (NImage image = TestImages.Scene(2, Patch))
			using (NImage black = NImage.FromBitmap(new Bitmap(TestImages.Width, TestImages.Height)))
			using (NImage small = NImage.FromBitmap(new Bitmap(8, 8)))
			using (SEShape bowTie = TestImages.Polygon(40, 40, 100, 100, 100, 40, 40, 100))
			using (SEShape outside = TestImages.Polygon(400, 10, 420, 10, 420, 30))
			{
				uint[] refIds;
				// Each mask and shape pair gives one region. The black mask is empty, the bow
				// tie's edges cross, and the triangle lies at x 400 to 420, outside the 320 x 240
				// image.
				Assert.Equal(new[] { SEStatus.MaskIsEmpty, SEStatus.ShapeNotValid, SEStatus.NothingToLearn },
					engine.Learning.AddToModel(model, image, new[] { black, null, null }, new[] { null, bowTie, outside }, out refIds));
				// A region that fails gets reference ID 0.
				Assert.Equal(new uint[3], refIds);
				uint refId;
				// a flat image has nothing to learn
				Assert.Equal(SEStatus.NothingToLearn, engine.Learning.AddToModel(model, black, out refId));
				// An 8 x 8 mask does not match the 320 x 240 image, so this throws rather than
				// returning a status.
				Assert.Throws<ArgumentException>(() => engine.Learning.AddToModel(model, image, new[] { small }, null, out refIds));
				Assert.True(model.IsEmpty);
				Assert.Equal(SEStatus.ModelIsEmpty, engine.Learning.GeneralizeModel(model));
				Assert.Equal(SEStatus.ModelIsEmpty, engine.Recognition.AddModel(model, "m"));

				// Learning the whole image succeeds, but recognition still refuses the model until
				// it is generalized and registers nothing.
				Assert.Equal(SEStatus.Ok, engine.Learning.AddToModel(model, image, out refId));
				Assert.Equal(SEStatus.ModelIsNotGeneralized, engine.Recognition.AddModel(model, "m"));
				Assert.Empty(engine.Recognition.GetModelIds());
			}
		}

		[Fact]
		public void QualityFollowsContrastAndRemoveFromModelDropsOneRegion()
		{
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			using (Bitmap faint = TestImages.Texture(TestImages.Width, TestImages.Height, 8, 4, 30))
			using (NImage image = TestImages.Scene(2, Patch))
			using (NImage faintImage = NImage.FromBitmap(faint))
			using (NImage mask = TestImages.Mask(Patch))
			using (SEShape shape = TestImages.Box(Patch))
			{
				uint[] refIds, faintIds;
				// Learning the same shape twice gives two distinct reference IDs.
				Assert.Equal(new[] { SEStatus.Ok, SEStatus.Ok }, engine.Learning.AddToModel(model, image, null, new[] { shape, shape }, out refIds));
				Assert.Equal(SEStatus.Ok, engine.Learning.AddToModel(model, faintImage, new[] { mask }, null, out faintIds)[0]);
				Assert.NotEqual(refIds[0], refIds[1]);
				// The faint texture has contrast 30, against the scene background's 60, and scores
				// lower quality.
				Assert.True(model.GetQuality(refIds[0]) > model.GetQuality(faintIds[0]));
				Assert.Equal(SEStatus.Ok, engine.Learning.GeneralizeModel(model));
				Assert.True(model.IsGeneralized);

				// Removing any region undoes generalization. The removed ID then becomes unknown
				// both to GetQuality and to a second removal.
				engine.Learning.RemoveFromModel(model, refIds[0]);
				Assert.False(model.IsGeneralized);
				Assert.Throws<ArgumentException>(() => model.GetQuality(refIds[0]));
				Assert.Throws<ArgumentException>(() => engine.Learning.RemoveFromModel(model, refIds[0]));
				engine.Learning.RemoveFromModel(model, refIds[1]);
				engine.Learning.RemoveFromModel(model, faintIds[0]);
				Assert.True(model.IsEmpty);
			}
		}

		[Fact]
		public void ModelSavedAndLoadedHasTheSameContentIsRecognizedTheSameAndClearEmptiesIt()
		{
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			using (SEModel loaded = engine.CreateModel())
			using (NImage image = TestImages.Scene(3, new Rectangle(150, 110, 110, 73)))
			{
				uint refId = TestImages.LearnPatch(engine, model, Patch);
				byte[] saved;
				using (NBuffer buffer = model.Save())
					saved = buffer.ToArray();
				// The loaded model keeps the quality and generalized state, and saving it again
				// gives the same bytes.
				loaded.Load(saved);
				Assert.Equal(model.GetQuality(refId), loaded.GetQuality(refId));
				Assert.True(loaded.IsGeneralized);
				using (NBuffer buffer = loaded.Save())
					Assert.Equal(saved, buffer.ToArray());

				double[] scores = new double[2];
				SEModel[] models = { model, loaded };
				// Each model is registered alone under ID 0 or 1, so details[0] always belongs to
				// it.
				for (int i = 0; i < 2; i++)
				{
					engine.Recognition.RemoveAllModels();
					Assert.Equal(SEStatus.Ok, engine.Recognition.AddModel(models[i], i));
					Assert.True(engine.Recognition.Recognize(image));
					using (SERecognitionDetails details = engine.Recognition.RecognitionDetails[0])
					{
						Assert.Equal(i, details.ModelId);
						scores[i] = details.Score;
					}
				}
				Assert.Equal(scores[0], scores[1]);

				// Clear also resets the generalized flag and forgets the reference IDs.
				loaded.Clear();
				Assert.True(loaded.IsEmpty);
				Assert.False(loaded.IsGeneralized);
				Assert.Throws<ArgumentException>(() => loaded.GetQuality(refId));
			}
		}
	}
}
