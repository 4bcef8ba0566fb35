/*
 * Builds throwaway sample trees in a temporary folder and checks SampleInfo.LoadFromFolder, tag
 * matching, the category filters and HTML page of SampleListGenerator, and the program's entry
 * point. Each sample folder holds a doc folder (.doc or _doc) with an info.xml in the
 * SampleExplorer namespace, giving a title, a description and tags. The path below the base folder
 * supplies the type, category and language, as in Samples/Biometrics/CS. Dispose deletes the whole
 * tree.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Neurotec.SampleExplorer;
using Xunit;

namespace Neurotec.SampleExplorer.Tests
{
	public class SampleExplorerTests : IDisposable
	{
		/// <summary>
		/// xUnit makes a new instance for every test, so each test gets its own folder and does not
		/// see another test's files.
		/// </summary>
		private readonly string _base = Path.Combine(Path.GetTempPath(), "sx" + Guid.NewGuid().ToString("N"));

		public void Dispose()
		{
			Directory.Delete(_base, true);
		}

		private string MakeSample(string relativePath, string title, string description, string docFolder, params string[] tags)
		{
			string folder = Path.Combine(_base, relativePath);
			Directory.CreateDirectory(Path.Combine(folder, docFolder));
			// Tags and text are put into the XML as they are; a description may carry [b] markup,
			// which the page turns into HTML.
			string tagXml = string.Concat(tags.Select(t => "<tag>" + t + "</tag>"));
			File.WriteAllText(Path.Combine(folder, docFolder, "info.xml"),
				"<?xml version=\"1.0\"?><sampleInfo xmlns=\"http://www.neurotechnology.com/SampleExplorer\"><title>" + title
				+ "</title><description>" + description + "</description>" + tagXml + "</sampleInfo>");
			return folder;
		}

		private List<SampleInfo> ThreeSamples()
		{
			return new List<SampleInfo>
			{
				SampleInfo.LoadFromFolder(MakeSample("Samples/Biometrics/CS/FaceDemo", "Face demo", "Finds [b]faces[/b]", ".doc", "Faces", "VeriLook Standard"), _base),
				SampleInfo.LoadFromFolder(MakeSample("Samples/Biometrics/VB/FingerDemo", "Finger demo", "Fingers", ".doc", "Fingers", "VeriFinger Standard"), _base),
				SampleInfo.LoadFromFolder(MakeSample("Tutorials/Objects", "Object tutorial", "Objects", "_doc", "SentiSight"), _base),
			};
		}

		private static string Page(SampleListGenerator generator)
		{
			return File.ReadAllText(generator.WriteHtml());
		}

		[Fact]
		public void LoadFromFolderReadsPathInfoBinaryProjectsTagsAndThumbnail()
		{
			string folder = MakeSample("Samples/Biometrics/CS/FaceDemo", "Face demo", "Finds faces", ".doc", "Faces", "SentiSight", "Faces");
			// The binary is looked for by the sample's folder name in bin/Win32_x86 under the base
			// folder.
			string bin = Directory.CreateDirectory(Path.Combine(_base, "bin", "Win32_x86")).FullName;
			File.WriteAllText(Path.Combine(bin, "FaceDemo.bat"), "");
			File.WriteAllText(Path.Combine(bin, "FaceDemo.exe"), "");
			foreach (string name in new[] { "FaceDemo.dproj", "FaceDemo.vs2013.sln", "FaceDemo.vs2005.sln", "Open Visual Basic 6 Project.bat" })
				File.WriteAllText(Path.Combine(folder, name), "");
			File.WriteAllBytes(Path.Combine(folder, ".doc", "thumb.png"), new byte[] { 1, 2, 3 });

			SampleInfo info = SampleInfo.LoadFromFolder(folder, _base);

			Assert.Equal(new[] { "Samples", "Biometrics", "CS" }, new[] { info.SampleType, info.Category, info.Language });
			Assert.Equal(Path.Combine(bin, "FaceDemo.exe"), info.BinaryFile);
			// Project names are expected in this order, with the Visual Studio versions oldest
			// first.
			Assert.Equal(new[] { "Visual Studio 2005", "Visual Studio 2013", "Delphi", "Visual Basic 6" }, info.ProjectFiles.Select(p => p.ProjectName));
			// The Faces tag, given twice, is kept once.
			Assert.Equal(new[] { "Faces", "SentiSight" }, info.Tags);
			Assert.Equal(new byte[] { 1, 2, 3 }, info.ThumbnailData);
			Assert.Equal("Face demo", info.Title);

			File.Delete(Path.Combine(bin, "FaceDemo.exe"));
			// When the .exe is gone, the .bat is taken instead.
			Assert.Equal(Path.Combine(bin, "FaceDemo.bat"), SampleInfo.LoadFromFolder(folder, _base).BinaryFile);
		}

		[Fact]
		public void LoadFromFolderWithoutLanguageFallsBackToDocFolderAndBundledThumbnail()
		{
			SampleInfo info = SampleInfo.LoadFromFolder(MakeSample("Tutorials/Objects", "Objects", "d", "_doc"), _base);

			Assert.Equal("", info.Language);
			Assert.Null(info.BinaryFile);
			Assert.Empty(info.ProjectFiles);
			Assert.Empty(info.Tags);
			// With no thumb.png, a bundled PNG is returned; the test recognises it by the PNG
			// signature bytes.
			Assert.Equal(new byte[] { 0x89, (byte)'P', (byte)'N', (byte)'G' }, info.ThumbnailData.Take(4));
		}

		[Fact]
		public void LoadFromFolderWithoutTitleOrInfoThrows()
		{
			string folder = MakeSample("Samples/X/CS/NoTitle", "t", "d", ".doc");
			File.WriteAllText(Path.Combine(folder, ".doc", "info.xml"), "<sampleInfo xmlns=\"http://www.neurotechnology.com/SampleExplorer\"><description>d</description></sampleInfo>");
			Assert.ThrowsAny<Exception>(() => SampleInfo.LoadFromFolder(folder, _base));
			// A folder with no doc folder fails with an IO error.
			Assert.ThrowsAny<IOException>(() => SampleInfo.LoadFromFolder(Directory.CreateDirectory(Path.Combine(_base, "Samples/X/CS/Empty")).FullName, _base));
		}

		[Fact]
		public void MatchScoresThreePerFoundTag()
		{
			SampleInfo info = ThreeSamples()[0];

			// An empty tag list scores 1, so any sample passes; two found tags out of three score
			// 6.
			Assert.Equal(1, info.Match(new string[0]));
			Assert.Equal(6, info.Match(new[] { "Faces", "VeriLook Standard", "Iris" }));
			Assert.Equal(0, info.Match(new[] { "Iris" }));
		}

		[Fact]
		public void CategoryChangeFiltersByEachCategory()
		{
			using (SampleListGenerator generator = new SampleListGenerator(ThreeSamples()))
			{
				Assert.Equal(new[] { "Language", "Type", "Modality", "Product" }, generator.AvalableCategories());
				Assert.Equal(new[] { "CS", "VB" }, generator.AvalableSubCategories("Language"));

				// Each check sets the filter for its category, and the page is written again and
				// read back after each change.
				generator.CategoryChange("Language", "CS", true);
				string page = Page(generator);
				// The tutorial has no language and passes any language filter.
				Assert.Contains("Face demo", page);
				Assert.Contains("Object tutorial", page);
				Assert.DoesNotContain("Finger demo", page);

				// A second item of the same category replaces the first.
				generator.CategoryChange("Language", "VB", true);
				page = Page(generator);
				Assert.Contains("Finger demo", page);
				Assert.DoesNotContain("Face demo", page);

				generator.CategoryChange("Language", "All languages", true);
				generator.CategoryChange("Type", "Tutorials", true);
				page = Page(generator);
				Assert.Contains("Object tutorial", page);
				Assert.DoesNotContain("Finger demo", page);

				// Modality AND Product must both prefix some tag.
				generator.CategoryChange("Type", "All types", true);
				generator.CategoryChange("Modality", "Faces", true);
				// VeriFinger matches the finger demo's VeriFinger Standard tag by prefix, but that
				// sample has no Faces tag, so no sample passes.
				generator.CategoryChange("Product", "VeriFinger", true);
				page = Page(generator);
				Assert.DoesNotContain("Face demo", page);
				Assert.DoesNotContain("Finger demo", page);

				// Unchecking drops the product filter; the tutorial stays out because its only
				// tag, SentiSight, does not start with Faces.
				generator.CategoryChange("Product", "VeriFinger", false);
				page = Page(generator);
				Assert.Contains("Face demo", page);
				Assert.DoesNotContain("Object tutorial", page);
				generator.RemoveTemporaryFiles();
				generator.RemoveStaticFiles();
			}
		}

		[Fact]
		public void WriteHtmlWritesTitlesMarkupBadgesAndLinks()
		{
			List<SampleInfo> samples = ThreeSamples();
			string bin = Directory.CreateDirectory(Path.Combine(_base, "bin", "Win32_x86")).FullName;
			File.WriteAllText(Path.Combine(bin, "FaceDemo.exe"), "");
			// Reloading picks up the .exe written after the first load, so the page gets a Run
			// link.
			samples[0] = SampleInfo.LoadFromFolder(samples[0].SampleFolder, _base);

			using (SampleListGenerator generator = new SampleListGenerator(samples))
			{
				string page = Page(generator);

				Assert.Contains("Finds <b>faces</b>", page);
				Assert.Contains("<a class=\"links\" href=\"sb:" + samples[0].SampleFolder + "\">Open Folder</a>", page);
				Assert.Contains("<a class=\"links\" href=\"sb:" + Path.Combine(bin, "FaceDemo.exe") + "\">Run</a>", page);
				Assert.Contains("Copyright", page);
				// There is one difficulty badge line per sample; the two lines under Samples are
				// equal and the tutorial's differs.
				string[] badges = page.Split('\n').Where(l => l.Contains("class=\"difficulty\"")).ToArray();
				Assert.Equal(3, badges.Length);
				Assert.Equal(badges[0], badges[1]);
				Assert.NotEqual(badges[0], badges[2]);
				Assert.True(page.IndexOf("Face demo") < page.IndexOf("Finger demo") && page.IndexOf("Finger demo") < page.IndexOf("Object tutorial"));
			}
		}

		[Fact]
		public void StartLoadsTreeAppliesFiltersAndPrintsPage()
		{
			ThreeSamples();
			MakeSample("Samples/Broken/CS/NoInfo", "t", "d", ".doc");
			// A sample whose info.xml is broken is expected to be named on standard error while
			// the others still load.
			File.WriteAllText(Path.Combine(_base, "Samples/Broken/CS/NoInfo/.doc/info.xml"), "not xml");
			TextWriter oldOut = Console.Out, oldError = Console.Error;
			StringWriter output = new StringWriter(), error = new StringWriter();
			Console.SetOut(output);
			Console.SetError(error);
			try
			{
				// Runs the program's Main with the base folder and two Category=Item filters while
				// the console is captured; the first output line is the page path and the second
				// is a count.
				typeof(SampleInfo).Assembly.EntryPoint.Invoke(null, new object[] { new[] { _base, "Language=CS", "Type=Samples" } });
			}
			finally
			{
				Console.SetOut(oldOut);
				Console.SetError(oldError);
			}

			string[] lines = output.ToString().Split(new[] { '\n', '\r' }, StringSplitOptions.RemoveEmptyEntries);
			Assert.Equal("1 of 3 samples shown", lines[1]);
			string page = File.ReadAllText(lines[0]);
			Assert.Contains("Face demo", page);
			Assert.DoesNotContain("Object tutorial", page);
			Assert.Contains("NoInfo", error.ToString());
		}
	}
}
