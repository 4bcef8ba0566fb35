/*
 * Builds the record for one sample from its folder on disk. The path segments below the base
 * folder give the type, category and optional language. The binary is looked up by folder name
 * under the base folder's bin\Win32_x86, and project files are looked up inside the sample folder.
 * Title, description and tags come from an info.xml deserialized into sampleInfo, and the
 * thumbnail from thumb.png or a built-in image. Match then scores a loaded record against a set of
 * tags.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.IO;
using System.Xml.Serialization;
using Neurotec.SampleExplorer.Properties;

namespace Neurotec.SampleExplorer
{
	public class SampleInfo
	{
		private readonly List<string> _tags = new List<string>();
		/// <summary>
		/// Private so that instances come only from LoadFromFolder, which fills every property.
		/// </summary>
		private SampleInfo()
		{
		}

		public static SampleInfo LoadFromFolder(string samplePath, string basePath)
		{
			SampleInfo result = new SampleInfo { SampleFolder = samplePath };
			// samplePath must start with basePath; for base "C:\S" and sample
			// "C:\S\Samples\Cat\CS\Foo", the parts are Samples, Cat, CS, Foo. With fewer than two
			// parts the indexing below throws IndexOutOfRangeException.
			string relativePath = samplePath.Substring(basePath.Length);
			string[] pathParts = relativePath.Split(new char[] { '/', '\\' }, StringSplitOptions.RemoveEmptyEntries);
			result.SampleType = pathParts[0];
			result.Category = pathParts[1];
			if (pathParts.Length >= 3)
			{
				result.Language = pathParts[2];
			}
			else
			{
				// An empty language is treated by SampleListGenerator.CategoryChange as passing
				// any language filter.
				result.Language = "";
			}

			string sampleName = Path.GetFileName(samplePath);
			string currentBinPath = Path.Combine(basePath, Path.Combine("bin", "Win32_x86"));

			result.BinaryFile = FindBinary(currentBinPath, sampleName);
			result.ProjectFiles = FindProjectFiles(samplePath, sampleName);

			sampleInfo sInfo = LoadInfo(samplePath);
			result.Title = sInfo.title;
			result.Description = sInfo.description;
			// A missing title or description fails the whole load, so no record without them is
			// ever returned.
			if (result.Title == null || result.Description == null)
			{
				throw new Exception();
			}
			result.ThumbnailData = LoadThumbnail(samplePath);
			if (sInfo.tag != null && sInfo.tag.Length > 0)
			{
				foreach (sampleInfoTag tag in sInfo.tag)
				{
					// Duplicate tag values from the XML are kept once.
					if (!result._tags.Contains(tag.Value))
					{
						result._tags.Add(tag.Value);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// An empty query scores 1 so that every sample counts as a match; otherwise each query tag
		/// found scores 3, e.g. ["a","b"] against tags {"a"} gives 3, and 0 means no match.
		/// </summary>
		public int Match(string[] tags)
		{
			if (tags.Length == 0)
			{
				return 1;
			}

			int result = 0;

			foreach (string tag in tags)
			{
				if (_tags.Contains(tag))
				{
					result += 3;
				}
			}

			return result;
		}

		/// <summary>
		/// An .exe is preferred over a .bat of the same name; null means no runnable file, and
		/// WriteHtml then omits the Run link.
		/// </summary>
		private static string FindBinary(string binPath, string sampleName)
		{
			string resultBinFile = Path.Combine(binPath, sampleName + ".exe");
			if (File.Exists(resultBinFile))
			{
				return resultBinFile;
			}

			resultBinFile = Path.Combine(binPath, sampleName + ".bat");
			if (File.Exists(resultBinFile))
			{
				return resultBinFile;
			}

			return null;
		}

		/// <summary>
		/// Results come in a fixed order: solutions by ascending version, then the .dproj, then the
		/// batch file.
		/// </summary>
		private static ProjectInfo[] FindProjectFiles(string samplePath, string sampleName)
		{
			List<ProjectInfo> result = new List<ProjectInfo>();

			string[] versionStrings = { "2005", "2008", "2010", "2012", "2013" };

			string tempPath;
			foreach (string versionString in versionStrings)
			{
				tempPath = Path.Combine(samplePath, string.Format("{0}.vs{1}.sln", sampleName, versionString));
				if (File.Exists(tempPath))
				{
					result.Add(new ProjectInfo(string.Format("Visual Studio {0}", versionString), tempPath));
				}
			}

			tempPath = Path.Combine(samplePath, sampleName + ".dproj");
			if (File.Exists(tempPath))
			{
				result.Add(new ProjectInfo("Delphi", tempPath));
			}

			string[] vb6ProjectNames = { "Open Visual Basic 6 Project.bat" };
			foreach (string vb6ProjectName in vb6ProjectNames)
			{
				tempPath = Path.Combine(samplePath, vb6ProjectName);
				if (File.Exists(tempPath))
				{
					result.Add(new ProjectInfo("Visual Basic 6", tempPath));
				}
			}

			return result.ToArray();
		}

		/// <summary>
		/// The ".doc" folder is preferred, with "_doc" as the fallback; if neither holds info.xml,
		/// File.OpenRead throws and LoadFromFolder fails with it.
		/// </summary>
		private static sampleInfo LoadInfo(string samplePath)
		{
			string filePath = Path.Combine(samplePath, Path.Combine(".doc", "info.xml"));
			if (!File.Exists(filePath))
			{
				filePath = Path.Combine(samplePath, Path.Combine("_doc", "info.xml"));
			}

			using (Stream source = File.OpenRead(filePath))
			{
				XmlSerializer seri = new XmlSerializer(typeof(sampleInfo));
				return (sampleInfo)seri.Deserialize(source);
			}
		}

		private static byte[] LoadThumbnail(string samplePath)
		{
			string filePath = Path.Combine(samplePath, Path.Combine(".doc", "thumb.png"));
			if (!File.Exists(filePath))
			{
				filePath = Path.Combine(samplePath, Path.Combine("_doc", "thumb.png"));
			}

			// Any read failure is replaced by the embedded thumb resource encoded as PNG, so a
			// missing thumbnail never fails the load.
			try
			{
				return File.ReadAllBytes(filePath);
			}
			catch
			{
				using (MemoryStream stream = new MemoryStream())
				{
					Resources.thumb.Save(stream, ImageFormat.Png);

					return stream.ToArray();
				}
			}
		}

		public string SampleType
		{
			get;
			private set;
		}

		public string Language
		{
			get;
			private set;
		}

		public string Category
		{
			get;
			private set;
		}

		public ProjectInfo[] ProjectFiles
		{
			get;
			private set;
		}

		public string BinaryFile
		{
			get;
			private set;
		}

		public string SampleFolder
		{
			get;
			private set;
		}

		public string Title
		{
			get;
			private set;
		}

		public string Description
		{
			get;
			private set;
		}
		/// <summary>
		/// Returns a read-only wrapper over the live tag list, so callers cannot add or remove
		/// tags.
		/// </summary>
		public ICollection<string> Tags
		{
			get
			{
				return _tags.AsReadOnly();
			}
		}
		public byte[] ThumbnailData
		{
			get;
			private set;
		}

		/// <summary>
		/// ProjectName is the display name that WriteHtml passes to VisualStudioVersionExists, and
		/// it also forms the link text.
		/// </summary>
		public class ProjectInfo
		{
			public ProjectInfo(string projectName, string projectPath)
			{
				ProjectName = projectName;
				ProjectPath = projectPath;
			}

			public string ProjectName
			{
				get;
				private set;
			}

			public string ProjectPath
			{
				get;
				private set;
			}
		}
	}
}
