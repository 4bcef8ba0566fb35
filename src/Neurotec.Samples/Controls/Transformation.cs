/*
 * Enumerates four transformation modes: none, move, size and rotate.
 */
using System.Windows.Forms;

using Neurotec.SentiSight;
using Neurotec.Images;

namespace Neurotec.Samples.Controls
{
	public enum Transformation
	{
		None,
		Move,
		Size,
		Rotate
	}
}
