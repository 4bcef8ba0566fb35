/*
 * Base class for the input tools of an ObjectSelectionBox, which forwards paint, mouse and key
 * events to its current tool. Every hook does nothing by default. Activate must be implemented and
 * receives the box's current selection collection, which can be null.
 */
using System.Windows.Forms;

namespace Neurotec.Samples.Controls
{
	public abstract class Tool
	{
		protected ObjectSelectionBox ObjectSelectionBox;

		protected Tool(ObjectSelectionBox objectSelectionBox)
		{
			this.ObjectSelectionBox = objectSelectionBox;
		}

		public virtual void OnPaint(PaintEventArgs e)
		{
		}

		public abstract override string ToString();

		public virtual void OnMouseDoubleClick(Control c, MouseEventArgs e)
		{
		}

		public virtual void OnMouseDown(Control c, MouseEventArgs e)
		{
		}

		public virtual void OnMouseMove(Control c, MouseEventArgs e)
		{
		}

		public virtual void OnMouseUp(Control c, MouseEventArgs e)
		{
		}

		public virtual void OnKeyDown(Control c, KeyEventArgs e)
		{
		}

		public abstract void Activate(ObjectSelections selections);

		public virtual void Deactivate()
		{
		}
	}
}
