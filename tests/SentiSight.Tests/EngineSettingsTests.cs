/*
 * Writes a value to each setting of the engine's learning, recognition and separation parts and
 * reads it back. It then checks which exceptions unknown property names, a zero thread count and
 * null arguments raise.
 */
using System;
using Neurotec.SentiSight;
using Xunit;

namespace Neurotec.SentiSight.Tests
{
	public class EngineSettingsTests
	{
		[Fact]
		public void SettingsWrittenThroughEachPartReadBack()
		{
			using (SEEngine engine = new SEEngine())
			{
				engine.Learning.Mode = SELrnMode.HighProfileEx;
				engine.Learning.GeneralizationThreshold = 42.5;
				engine.Learning.EnhanceMask = true;
				engine.Learning.FeatureType = SEFeatureType.Shape;
				engine.Recognition.Threshold = 70;
				engine.Recognition.Speed = SERecSpeed.High;
				engine.Recognition.TransformType = SERecTransformType.Similarity;
				engine.Recognition.TrackingRecognitionPeriod = 7;
				engine.Recognition.UseTracking = true;
				engine.Separation.UseAdaptiveAlg = true;
				engine.NumberOfThreads = 3;

				Assert.Equal(SELrnMode.HighProfileEx, engine.Learning.Mode);
				Assert.Equal(42.5, engine.Learning.GeneralizationThreshold);
				Assert.True(engine.Learning.EnhanceMask);
				Assert.Equal(SEFeatureType.Shape, engine.Learning.FeatureType);
				Assert.Equal(70, engine.Recognition.Threshold);
				Assert.Equal(SERecSpeed.High, engine.Recognition.Speed);
				Assert.Equal(SERecTransformType.Similarity, engine.Recognition.TransformType);
				Assert.Equal(7, engine.Recognition.TrackingRecognitionPeriod);
				Assert.True(engine.Recognition.UseTracking);
				Assert.True(engine.Separation.UseAdaptiveAlg);
				Assert.Equal(3, engine.NumberOfThreads);
				Assert.Equal("SEEngine", SEEngine.NativeType.Name);
			}
		}

		[Fact]
		public void UnknownPropertyOutOfRangeValueAndNullArgumentsRaise()
		{
			using (SEEngine engine = new SEEngine())
			{
				// An unknown name is refused both when read and when written.
				Assert.Throws<ArgumentException>(() => engine.GetProperty<int>("NoSuchSetting"));
				Assert.Throws<ArgumentException>(() => engine.SetProperty("NoSuchSetting", 1));
				// Zero threads is out of range, while 3 was accepted above.
				Assert.Throws<ArgumentOutOfRangeException>(() => engine.NumberOfThreads = 0);
				Assert.Throws<ArgumentNullException>(() => engine.Learning.GeneralizeModel(null));
				Assert.Throws<ArgumentNullException>(() => engine.Recognition.Recognize(null));
			}
		}
	}
}
