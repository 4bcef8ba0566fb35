/*
 * A console front end for SampleListGenerator. It scans the folder tree for samples, turns the
 * remaining arguments into selected filters, writes the page, and reports the page path and how
 * many samples it shows.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace Neurotec.SampleExplorer
{
	internal static class Program
	{
		/// <summary>
		/// Loads every sample under the base folder given first, applies each further
		/// Category=Item argument as a selected filter and writes the sample list page.
		/// </summary>
		private static int Main(string[] args)
		{
			// Without a base folder, the usage is printed and the exit code is 1.
			if (args.Length == 0)
			{
				Console.WriteLine("Usage: SampleExplorer.exe <samples folder> [Category=Item ...]");
				Console.WriteLine("Categories: Language, Type, Modality, Product");
				return 1;
			}

			string basePath = Path.GetFullPath(args[0]);
			string[] folders = Directory.GetDirectories(basePath, "*", SearchOption.AllDirectories);
			// Ordinal sorting keeps the sample order the same whatever order the file system
			// returns.
			Array.Sort(folders, StringComparer.Ordinal);
			List<SampleInfo> samples = new List<SampleInfo>();
			foreach (string folder in folders)
			{
				// A folder counts as a sample only when it has info.xml under .doc or _doc. A
				// sample that fails to load is reported and skipped, so the others are still
				// listed.
				if (File.Exists(Path.Combine(folder, Path.Combine(".doc", "info.xml"))) || File.Exists(Path.Combine(folder, Path.Combine("_doc", "info.xml"))))
				{
					try
					{
						samples.Add(SampleInfo.LoadFromFolder(folder, basePath));
					}
					catch (Exception ex)
					{
						Console.Error.WriteLine("Skipped {0}: {1}", folder, ex.Message);
					}
				}
			}

			using (SampleListGenerator generator = new SampleListGenerator(samples))
			{
				for (int i = 1; i < args.Length; i++)
				{
					// Splits only at the first '=': "Product=A=B" gives category "Product" and
					// item "A=B", and an argument with no '=' gives an empty item.
					string[] filter = args[i].Split(new char[] { '=' }, 2);
					generator.CategoryChange(filter[0], filter.Length > 1 ? filter[1] : "", true);
				}

				string page = generator.WriteHtml();
				// Splitting on the marker yields one piece more than its number of occurrences, so
				// 4 pieces mean 3 shown samples.
				int shown = File.ReadAllText(page).Split(new string[] { "class=\"name_installed\"" }, StringSplitOptions.None).Length - 1;
				Console.WriteLine(page);
				Console.WriteLine("{0} of {1} samples shown", shown, samples.Count);
			}
			return 0;
		}
	}
}
