using System;
using System.IO;

namespace Neurotec.Samples
{
	public static class Utils
	{
		/// <summary>
		/// The product's folder in the user's local application data, made if missing.
		/// </summary>
		public static string GetUserLocalDataDir(string productName)
		{
			string path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), productName);
			Directory.CreateDirectory(path);
			return path;
		}
	}
}
