/*
 * Keeps the full sample list and a filtered subset, derives four filter categories, and renders
 * the subset as a temporary HTML page. The constructor writes a stylesheet and six fixed images to
 * temp files that every page references. CategoryChange records a selection in _showedCategories
 * and rebuilds _showedItemList. WriteHtml then renders that list, linking each sample's folder,
 * installed solutions and binary through "sb:" URLs. RemoveTemporaryFiles clears only the per-page
 * files, while RemoveStaticFiles clears those plus the images and stylesheet.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Resources;
using System.Reflection;
using Microsoft.Win32;
using Neurotec.SampleExplorer.Properties;

namespace Neurotec.SampleExplorer
{
	internal class SampleListGenerator : IDisposable
	{
		/// <summary>
		/// Filter groups in the order Language, Type, Modality, Product; AvalableCategories returns
		/// them in this order.
		/// </summary>
		private List<Category> _categories = new List<Category>();
		/// <summary>
		/// Maps each selected item value to its category name. Selecting in any of the four
		/// categories first drops that category's earlier item, so each category holds at most one
		/// selection.
		/// </summary>
		private Dictionary<string, string> _showedCategories = new Dictionary<string, string>();
		private readonly List<SampleInfo> _sampleList;
		/// <summary>
		/// The subset WriteHtml renders; it starts as every sample and is rebuilt from _sampleList
		/// on each CategoryChange.
		/// </summary>
		private readonly List<SampleInfo> _showedItemList = new List<SampleInfo>();
		private ResourceManager _resMan;
		/// <summary>
		/// Page and thumbnail files made by WriteHtml, deleted by either Remove method.
		/// </summary>
		private readonly LinkedList<string> _temporaryFiles = new LinkedList<string>();
		readonly string _cssFileName = string.Empty;
		readonly List<string> _staticImageFiles = new List<string>();


		public SampleListGenerator(List<SampleInfo> sampleList)
		{
			this._sampleList = sampleList;
			this._showedItemList.AddRange(sampleList);
			// Languages and types are collected from the samples in first-seen order, with empty
			// languages left out; modalities and products are fixed lists matched later against
			// tag prefixes.
			List<string> languages = new List<string>();
			List<string> types = new List<string>();
			List<string> modalities = new List<string>() { "Faces", "Fingers", "Voices", "Iris", "Palms" };
			List<string> products = new List<string>() { "MegaMatcher Standard SDK", "MegaMatcher Extended SDK", "MegaMatcher On Card SDK", "VeriFinger Extended", "VeriFinger Standard", "VeriLook Extended", "VeriLook Standard", "VeriEye Extended", "VeriEye Standard", "VeriSpeak Extended", "VeriSpeak Standard", "SentiSight", "Surveillance" };
			foreach (SampleInfo item in sampleList)
			{
				if ((!languages.Contains(item.Language)) && !item.Language.Equals(""))
				{
					languages.Add(item.Language);
				}

				if (!types.Contains(item.SampleType))
				{
					types.Add(item.SampleType);
				}
			}

			_categories.Add(new Category("Language", languages));
			_categories.Add(new Category("Type", types));
			_categories.Add(new Category("Modality", modalities));
			_categories.Add(new Category("Product", products));

			// Any failure while writing the images or the stylesheet surfaces as one IOException.
			try
			{
				InitializeStaticFiles();

				// The stylesheet joins two resource strings in one temp file, whose path goes into
				// each page's link element.
				_cssFileName = Path.GetTempFileName();
				using (StreamWriter sr = new StreamWriter(_cssFileName))
				{
					sr.WriteLine(Resources.style);
					sr.WriteLine(Resources.styleEx);
					sr.Close();
				}
			}
			catch
			{
				throw new IOException("Failed to load sample list");
			}
		}

		/// <summary>
		/// Writes six resource images as GIF files; WriteHtml refers to them by position in
		/// _staticImageFiles.
		/// </summary>
		private void InitializeStaticFiles()
		{
			string imageFile;
			imageFile = Path.GetTempFileName() + ".gif";
			Resources.results_frame.Save(imageFile, ImageFormat.Gif);
			// Order matters: WriteHtml uses index 0 (results_frame), 3 (type_sample), 4
			// (type_tutorial) and 5 (spacer).
			_staticImageFiles.Add(imageFile);

			imageFile = Path.GetTempFileName() + ".gif";
			Resources.results_noframe.Save(imageFile, ImageFormat.Gif);
			_staticImageFiles.Add(imageFile);

			imageFile = Path.GetTempFileName() + ".gif";
			Resources.results_highlight.Save(imageFile, ImageFormat.Gif);
			_staticImageFiles.Add(imageFile);

			imageFile = Path.GetTempFileName() + ".gif";
			Resources.type_sample.Save(imageFile, ImageFormat.Gif);
			_staticImageFiles.Add(imageFile);

			imageFile = Path.GetTempFileName() + ".gif";
			Resources.type_tutorial.Save(imageFile, ImageFormat.Gif);
			_staticImageFiles.Add(imageFile);

			imageFile = Path.GetTempFileName() + ".gif";
			Resources.spacer.Save(imageFile, ImageFormat.Gif);
			_staticImageFiles.Add(imageFile);
		}

		private static void SafeDelete(string fileName)
		{
			try
			{
				File.Delete(fileName);
			}
			catch
			{
			}
		}

		/// <summary>
		/// The full cleanup: per-page files, the images with their placeholders, and the
		/// stylesheet. Pages written earlier lose their styling and images afterwards.
		/// </summary>
		public void RemoveStaticFiles()
		{
			foreach (string fileName in _temporaryFiles)
			{
				SafeDelete(fileName);
			}
			_temporaryFiles.Clear();

			// Each image file's name extends the empty placeholder that GetTempFileName made.
			foreach (string fileName in _staticImageFiles)
			{
				SafeDelete(fileName);
				SafeDelete(Path.ChangeExtension(fileName, null));
			}

			SafeDelete(_cssFileName);
		}

		/// <summary>
		/// Maps one of five display names to its ProgID and checks it against the top-level key
		/// names under HKEY_CLASSES_ROOT. The key list is read again on each call, and WriteHtml
		/// calls this once per project of each sample.
		/// </summary>
		public bool VisualStudioVersionExists(string Version)
		{
			string[] Classes = Registry.ClassesRoot.GetSubKeyNames();
			string progId = "";

			if (Version.Equals("Visual Studio 2005")) { progId = "VisualStudio.DTE.8.0"; }
			if (Version.Equals("Visual Studio 2008")) { progId = "VisualStudio.DTE.9.0"; }
			if (Version.Equals("Visual Studio 2010")) { progId = "VisualStudio.DTE.10.0"; }
			if (Version.Equals("Visual Studio 2012")) { progId = "VisualStudio.DTE.11.0"; }
			if (Version.Equals("Visual Studio 2013")) { progId = "VisualStudio.DTE.12.0"; }

			if (Classes.Contains(progId))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public List<string> AvalableCategories()
		{
			List<string> names = new List<string>();

			foreach (Category category in _categories)
			{
				names.Add(category.Name);
			}

			return names;
		}

		/// <summary>
		/// Returns a copy, so callers cannot alter the category; null for an unknown name.
		/// </summary>
		public List<string> AvalableSubCategories(string name)
		{
			foreach (Category category in _categories)
			{
				if (category.Name.Equals(name))
				{
					return new List<string>(category.SubCategories);
				}
			}

			return null;
		}

		/// <summary>
		/// Selecting replaces any earlier item of the same category, and an item starting with
		/// "All" only clears that category. Deselecting removes the item by its key, and then the
		/// shown list is rebuilt.
		/// </summary>
		public void CategoryChange(string category, string item, bool isSelected)
		{
			if (isSelected)
			{
				if (category.Equals("Language") || category.Equals("Modality") || category.Equals("Product") || category.Equals("Type"))
				{
					string removeKey = "";

					foreach (KeyValuePair<string, string> elements in _showedCategories)
					{
						if (elements.Value.Equals(category))
						{
							removeKey = elements.Key;
						}
					}

					if (!removeKey.Equals(""))
					{
						_showedCategories.Remove(removeKey);
					}
				}

				if (!item.StartsWith("All"))
				{
					_showedCategories.Add(item, category);
				}
			}
			else
			{
				_showedCategories.Remove(item);
			}

			_showedItemList.Clear();

			foreach (SampleInfo sampleInfo in _sampleList)
			{
				// The language test passes when the sample's language is selected, when no
				// language is selected, or when the sample has no language.
				if (_showedCategories.ContainsKey(sampleInfo.Language) == true || _showedCategories.ContainsValue("Language") == false || sampleInfo.Language.Equals(""))
				{
					if (_showedCategories.ContainsKey(sampleInfo.SampleType) == true || _showedCategories.ContainsValue("Type") == false)
					{
						// Each selected modality or product must be a prefix of at least one of
						// the sample's tags. For example, with "Faces" selected, a tag "Faces" or
						// "FacesX" satisfies it.
						if (_showedCategories.ContainsValue("Modality") == true || _showedCategories.ContainsValue("Product") == true)
						{
							Dictionary<string, bool> matchedData = new Dictionary<string, bool>();

							foreach (KeyValuePair<string, string> elements in _showedCategories)
							{
								if (elements.Value.Equals("Modality") || elements.Value.Equals("Product"))
								{
									matchedData.Add(elements.Key, false);
								}
							}

							foreach (string tag in sampleInfo.Tags)
							{
								foreach (string key in new List<string>(matchedData.Keys))
								{
									if (tag.StartsWith(key))
									{
										matchedData[key] = true;
									}
								}
							}

							bool isExists = true;

							foreach (bool matched in matchedData.Values)
							{
								// Logical AND of all flags: once one is false, the result stays
								// false.
								isExists = isExists == false ? false : matched;
							}

							if (isExists == false)
							{
								continue;
							}
						}

						this._showedItemList.Add(sampleInfo);

					}
				}
			}
		}

		public string WriteHtml()
		{
			// Each call makes a new page file, registered in _temporaryFiles so that a later
			// Remove call deletes it.
			string filePath = Path.GetTempFileName();

			_temporaryFiles.AddLast(filePath);
			using (TextWriter sw = File.CreateText(filePath))
			{
				sw.WriteLine("<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">");

				sw.WriteLine("<html xmlns=\"http://www.w3.org/1999/xhtml\">");
				// head
				sw.WriteLine("<head>");
				sw.WriteLine("<title>Neurotechnology Sample Explorer</title>");
				sw.WriteLine("<meta http-equiv=\"content-type\" content=\"text/html; charset=UTF-8\" />");
				sw.WriteLine("<link rel=\"stylesheet\" type=\"text/css\" href=\"{0}\"/>", _cssFileName);
				sw.WriteLine("</head>");
				// body
				sw.WriteLine("<body>");
				sw.WriteLine("<div id=\"wrap\">");
				sw.WriteLine("<div id=\"page-body\">");

				foreach (SampleInfo sampleInfo in _showedItemList)
				{
					sw.WriteLine("<table width=\"97%\" border=\"0\" cellpadding=\"0\" cellspacing=\"0\"><tr>");
					//------------------------ Thumbnail -----------------
					sw.WriteLine("<td rowspan=\"4\" valign=\"top\" align=\"center\" class=\"Screenshot\" style=\"background-image: url('file:///{0}'); background-repeat: no-repeat;\">", _staticImageFiles[0]);
					sw.WriteLine(string.Format("<img hspace=\"10\" width=\"128\" height=\"12\" style=\"position: relative; top: -12px; left: -10px;\" src=\"{0}\" />", _staticImageFiles[5]));
					if (sampleInfo.ThumbnailData != null)
					{
						// Each render writes every thumbnail to its own temp file; if the write
						// fails, only that image is left out of the page.
						string thumbnail = Path.GetTempFileName();
						try
						{
							File.WriteAllBytes(thumbnail, sampleInfo.ThumbnailData);
							_temporaryFiles.AddLast(thumbnail);
							sw.WriteLine("<img border=\"0\" onError=\"style.display = 'None'\" style=\"position: relative; top: -5px\" src=\"file:///{0}\"/>", thumbnail);
						}
						catch
						{
						}
					}
					sw.WriteLine("</td>");
					sw.WriteLine("<td valign=\"top\" width=\"100%\" class=\"name_installed\">");
					sw.WriteLine(sampleInfo.Title);
					sw.WriteLine("</td><td valign=\"top\" align=\"right\"><table cellpadding=\"0\" width=\"100%\" cellspacing=\"0\" border=\"0\"><tr><td>");
					// Index 3 is used when the type is "Samples" in any casing, and index 4 for
					// anything else.
					sw.WriteLine("<img class=\"difficulty\" width=\"90\" height=\"19\" src=\"{0}\" /></td></tr></table></td>", _staticImageFiles[(sampleInfo.SampleType.Equals("Samples", StringComparison.InvariantCultureIgnoreCase)) ? 3 : 4]);
					sw.WriteLine("</tr><tr><td colspan=\"2\" valign=\"top\"><p class=\"description_highlight\"></p></td></tr><tr><td colspan=\"2\" valign=\"top\"><p class=\"description\">");
					// Square brackets in the description become angle brackets, so "[b]x[/b]" is
					// emitted as "<b>x</b>" and info.xml can carry markup.
					sw.WriteLine(sampleInfo.Description.Replace('[', '<').Replace(']', '>'));
					sw.WriteLine("</p><p>&nbsp;</p></td></tr><tr><td colspan=\"2\" valign=\"top\" height=\"30\" style=\"padding-left: 22px\">");
					// Links are keyed by target path. A solution link is added only when
					// VisualStudioVersionExists accepts its name, and Run only when a binary was
					// found.
					Dictionary<string, string> linkData = new Dictionary<string, string>() { { sampleInfo.SampleFolder, "Open Folder" } };
					if (sampleInfo.ProjectFiles != null && sampleInfo.ProjectFiles.Length > 0)
					{
						foreach (SampleInfo.ProjectInfo projectInfo in sampleInfo.ProjectFiles)
						{
							if (VisualStudioVersionExists(projectInfo.ProjectName))
							{
								linkData.Add(projectInfo.ProjectPath, string.Format("Open {0} solution", projectInfo.ProjectName));
							}
						}
					}

					if (!string.IsNullOrEmpty(sampleInfo.BinaryFile))
					{
						linkData.Add(sampleInfo.BinaryFile, "Run");
					}

					foreach (KeyValuePair<string, string> link in linkData)
					{
						// The target is the raw path prefixed with "sb:", which the page's host is
						// left to interpret.
						sw.Write("<a class=\"links\" href=\"sb:{0}\">{1}</a> ", link.Key, link.Value);
					}

					sw.WriteLine("</td></tr></table>");
				}
				sw.WriteLine("</div>");
				// footer
				sw.WriteLine("<div id=\"page-footer\">");
				sw.WriteLine("<div class=\"copyright\">" + ((AssemblyCopyrightAttribute)(Assembly.GetExecutingAssembly()).GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false)[0]).Copyright);
				sw.WriteLine("</div>");

				sw.WriteLine("</div>");
				sw.WriteLine("</div>");
				sw.WriteLine("</body>");
				// end body
				sw.WriteLine("</html>");
			}
			return filePath;
		}

		/// <summary>
		/// Leaves the images and stylesheet in place so that later pages can still use them.
		/// </summary>
		public void RemoveTemporaryFiles()
		{
			foreach (string fileName in _temporaryFiles)
			{
				SafeDelete(fileName);
			}
			_temporaryFiles.Clear();
		}

		/// <summary>
		/// Releases only the resource manager; temp files stay until one of the Remove methods
		/// runs.
		/// </summary>
		public void Dispose()
		{
			if (_resMan != null)
			{
				_resMan.ReleaseAllResources();
				_resMan = null;
			}
		}

		private class Category
		{
			public Category(string name, List<string> subcategories)
			{
				this.Name = name;
				// Copies the list, so later changes to the caller's list do not alter the
				// category.
				this.SubCategories = new List<string>(subcategories);
			}

			public string Name
			{
				get;
				private set;
			}

			public List<string> SubCategories
			{
				get;
				private set;
			}
		}
	}
}
