/*
 * Learns one model from a polygon on an image and recognizes it in another image, as a console
 * program. It exits with code 2 on wrong arguments, 1 when any learning step fails, and 0
 * otherwise, including when nothing is found.
 */
using System;
using System.Globalization;
using Neurotec.Drawing;
using Neurotec.Images;
using Neurotec.SentiSight;

namespace Neurotec.SentiSight.Example
{
	/// <summary>
	/// Learns the region inside a polygon of one image, adds the model under a name and prints where
	/// it is recognized in a second image.
	/// </summary>
	internal static class Program
	{
		private static int Main(string[] args)
		{
			if (args.Length != 4)
			{
				Console.Error.WriteLine("usage: SentiSight.Example <learn image> <x1,y1;x2,y2;...> <name> <recognize image>");
				return 2;
			}
			using (SEEngine engine = new SEEngine())
			using (SEModel model = engine.CreateModel())
			using (SEShape shape = new SEShape())
			{
				// "10,20;110,20;110,80" gives the three points (10,20), (110,20) and (110,80). The
				// invariant culture makes '.' the decimal mark in every locale, and an entry
				// without a comma throws.
				foreach (string point in args[1].Split(';'))
				{
					string[] xy = point.Split(',');
					shape.Points.Add(new PointD(double.Parse(xy[0], CultureInfo.InvariantCulture), double.Parse(xy[1], CultureInfo.InvariantCulture)));
				}
				uint[] refIds;
				SEStatus status;
				using (NImage image = NImage.FromFile(args[0]))
					status = engine.Learning.AddToModel(model, image, null, new[] { shape }, out refIds)[0];
				// Each step runs only while the previous one returned Ok, so the status printed
				// below is the first failure.
				if (status == SEStatus.Ok)
					status = engine.Learning.GeneralizeModel(model);
				if (status == SEStatus.Ok)
					status = engine.Recognition.AddModel(model, args[2]);
				if (status != SEStatus.Ok)
				{
					Console.Error.WriteLine("Learning failed: {0}", status);
					return 1;
				}
				using (NImage image = NImage.FromFile(args[3]))
				{
					if (!engine.Recognition.Recognize(image))
					{
						Console.WriteLine("Nothing found");
						return 0;
					}
				}
				foreach (SERecognitionDetails details in engine.Recognition.RecognitionDetails)
				{
					// Each details object and its shape are disposed as soon as their line has
					// been printed.
					using (details)
					using (SEShape found = details.Shape)
					{
						PointD center = found.Center;
						Console.WriteLine(string.Format(CultureInfo.InvariantCulture, "{0}: score {1:F1}, centre ({2:F1}, {3:F1})", details.ModelId, details.Score, center.X, center.Y));
					}
				}
			}
			return 0;
		}
	}
}
