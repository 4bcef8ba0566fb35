using System;
using System.IO;

namespace Neurotec.Samples.Tests
{
	/// <summary>
	/// Gives each test a new folder, which Utils takes as the user's local data folder (the
	/// database and options live there), and deletes it afterwards.
	/// </summary>
	public abstract class DataFolder : IDisposable
	{
		protected readonly string _folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "samples" + Guid.NewGuid().ToString("N"))).FullName;

		protected DataFolder()
		{
			Environment.SetEnvironmentVariable("XDG_DATA_HOME", _folder);
		}

		public void Dispose()
		{
			Directory.Delete(_folder, true);
		}
	}
}
