/*
 * Hosts a NumericUpDown on a ToolStrip. Value reads and writes the inner control directly. The
 * inner control's ValueChanged is raised again as this item's ValueChanged, with the host item as
 * sender.
 */
using System;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Neurotec.Samples.Controls
{
	public class ToolStripNumericUpDown : ToolStripControlHost
	{
		public ToolStripNumericUpDown()
			: base(new NumericUpDown())
		{
		}

		public NumericUpDown NumericUpDownControl
		{
			get
			{
				return Control as NumericUpDown;
			}
		}

		public decimal Value
		{
			get
			{
				return NumericUpDownControl.Value;
			}
			set
			{
				NumericUpDownControl.Value = value;
			}
		}

		/// <summary>
		/// ToolStripControlHost calls these hooks for the hosted control, so the forwarding handler
		/// is attached and detached along with it.
		/// </summary>
		protected override void OnSubscribeControlEvents(Control c)
		{
			base.OnSubscribeControlEvents(c);
			NumericUpDown nud = (NumericUpDown)c;
			nud.ValueChanged += new EventHandler(OnValueChanged);
		}

		protected override void OnUnsubscribeControlEvents(Control c)
		{
			base.OnUnsubscribeControlEvents(c);
			NumericUpDown nud = (NumericUpDown)c;
			nud.ValueChanged -= new EventHandler(OnValueChanged);
		}

		public event EventHandler ValueChanged;

		private void OnValueChanged(object sender, EventArgs e)
		{
			if (ValueChanged != null)
			{
				ValueChanged(this, e);
			}
		}
	}
}
