/*
 * Tool that only switches the view's cursor to a hand when activated, while all mouse and key
 * events fall through to the base no-ops.
 */
using System.Windows.Forms;

namespace Neurotec.Samples.Controls
{
	public class PanTool : Tool
	{
		public PanTool(ObjectSelectionBox objectSelectionBox)
			:
			base(objectSelectionBox)
		{
			
		}

		public override void Activate(ObjectSelections selections)
		{
			ObjectSelectionBox.Cursor = Cursors.Hand;
		}

		public override void Deactivate()
		{
		}

		public override void OnPaint(PaintEventArgs e)
		{
		}

		public override string ToString()
		{
			return "Pan Tool";
		}
	}
}
