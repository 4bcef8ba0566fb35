/*
 * Creates a Windows MediaCapture object and awaits its initialization; the instance is not kept
 * afterward.
 */
using System;
using System.Threading.Tasks;

namespace Neurotec.Media
{
	#region Windows 8 extensions

	public static class NMediaCapture
	{
		public static async Task InitializeAsync()
		{
			var mediaCapture = new Windows.Media.Capture.MediaCapture();
			await mediaCapture.InitializeAsync();
		}
	}

	#endregion
}
