/*
 * Declares callback signatures for database changes, stopped capturing, captured images and
 * database check toggles.
 */
using System.Windows.Forms;

using Neurotec.Images;

namespace Neurotec.Samples.Source
{
	public delegate void DatabaseChanged(Database d);
	public delegate void StoppedCapturing(ImageLoader loader);
	public delegate void ImageCaptured(NImage image);
	public delegate void DatabaseCheckedChange(int index, bool check);

}
