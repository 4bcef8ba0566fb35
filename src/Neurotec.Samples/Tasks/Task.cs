using System;
using System.Windows.Forms;

using Neurotec.Images;

using Neurotec.Samples.Controls;

namespace Neurotec.Samples.Tasks
{
	/// <summary>
	/// Base for a learning or recognition session over a set of images; Count is the number of
	/// images.
	/// </summary>
	public abstract class Task : IDisposable
	{
		public abstract int Count { get; }

		public virtual bool OnKey()
		{
			return false;
		}

		public virtual void OnCheckedChanged(int index, bool check)
		{
		}

		/// <summary>
		/// Overload that discards the quality text.
		/// </summary>
		public bool OnClose(IWin32Window window, bool canCancel)
		{
			string quality;
			return OnClose(window, canCancel, out quality);
		}

		/// <summary>
		/// Return false to keep the session open. The base always allows closing.
		/// </summary>
		public virtual bool OnClose(IWin32Window window, bool canCancel, out string qualityString)
		{
			qualityString = null;
			return true;
		}

		/// <summary>
		/// Overload that discards the quality text.
		/// </summary>
		public void SetCurrentImage(int imageIndex, NImage image)
		{
			string quality;
			SetCurrentImage(imageIndex, image, out quality);
		}

		public virtual void SetCurrentImage(int imageIndex, NImage image, out string qualityString)
		{
			qualityString = null;
		}

		public abstract ObjectSelections ObjectSelections { get; }

		public virtual void ClearObjectSelections()
		{
		}

		public virtual void ClearFrame()
		{
		}

		public virtual void ReloadFrame()
		{
		}

		public virtual void Dispose()
		{
		}
	}
}
