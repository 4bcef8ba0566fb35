/*
 * A TabControl that can hide its tab strip so the pages fill the whole control. When HideTabs is
 * on, Multiline is forced to true and DisplayRectangle returns the full client bounds. Otherwise
 * DisplayRectangle works out the page area from item size, row count, appearance and alignment.
 */
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace Neurotec.Samples.Controls
{
	[ToolboxBitmap(typeof(TabControl))]
	public class WizardControl : TabControl
	{
		#region Private fields

		private bool _hideTabs = false;

		#endregion

		[DefaultValue(false)]
		[RefreshProperties(RefreshProperties.All)]
		public bool HideTabs
		{
			get { return _hideTabs; }
			set
			{
				if (_hideTabs == value) return;
				_hideTabs = value;
				// Turning HideTabs off leaves Multiline as it currently is.
				if (value) Multiline = true;
				UpdateStyles();
			}
		}

		[RefreshProperties(RefreshProperties.All)]
		public new bool Multiline
		{
			get
			{
				return HideTabs || base.Multiline;
			}
			set
			{
				// While tabs are hidden, assigning false here has no effect.
				base.Multiline = HideTabs || value;
			}
		}

		public override Rectangle DisplayRectangle
		{
			get
			{
				if (HideTabs) return new Rectangle(0, 0, Width, Height);

				int tabLength;
				int tabHeight;
				// Top and Bottom precede Left in TabAlignment, so horizontal strips use
				// ItemSize.Height and vertical strips use ItemSize.Width.
				if (this.Alignment < TabAlignment.Left)
				{
					tabHeight = this.ItemSize.Height;
				}
				else
				{
					tabHeight = this.ItemSize.Width;
				}
				// For example, with a tab height of 18 and two rows, Normal appearance gives 5 +
				// 36 = 41, while button styles give (3 + 18) * 2 = 42.
				tabLength = (this.Appearance == TabAppearance.Normal)
				   ? 5 + (tabHeight * this.RowCount)
				   : (3 + tabHeight) * this.RowCount;

				switch (this.Alignment)
				{
					case TabAlignment.Left:
						return new Rectangle(tabLength, 4, Width - tabLength - 4, Height - 8);
					case TabAlignment.Right:
						return new Rectangle(4, 4, Width - tabLength - 4, Height - 8);
					case TabAlignment.Bottom:
						return new Rectangle(4, 4, Width - 8, Height - tabLength - 4);
					default:
						// Top alignment lands here: pages start below the strip, with 4 pixel
						// margins on the other sides.
						return new Rectangle(4, tabLength, Width - 8, Height - tabLength - 4);
				}
			}
		}
	}
}
