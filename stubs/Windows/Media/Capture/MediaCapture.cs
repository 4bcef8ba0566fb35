// Stand-in: Windows Runtime media capture. There is no capture device to open here, so
// initialization completes at once.
using System.Threading.Tasks;

namespace Windows.Media.Capture
{
	public sealed class MediaCapture
	{
		public Task InitializeAsync()
		{
			return Task.CompletedTask;
		}
	}
}
