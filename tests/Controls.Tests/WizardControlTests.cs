/*
 * Checks WizardControl's DisplayRectangle on a 300x200 control with one 60x20 tab of fixed size.
 * With HideTabs the page takes the whole control and Multiline stays on whatever is set, while
 * with tabs shown the page sits inside the border beside a single row of tabs.
 */
using System.Drawing;
using System.Windows.Forms;
using Neurotec.Samples.Controls;
using Xunit;

namespace Neurotec.Samples.Tests
{
	public class WizardControlTests
	{
		private static WizardControl Wizard()
		{
			WizardControl wizard = new WizardControl { Size = new Size(300, 200), SizeMode = TabSizeMode.Fixed, ItemSize = new Size(60, 20) };
			wizard.TabPages.Add(new TabPage("one"));
			return wizard;
		}

		[Fact]
		public void HiddenTabsGiveThePageTheWholeControlAndKeepMultilineOn()
		{
			Support.OnUiThread(() =>
			{
				using (WizardControl wizard = Wizard())
				{
					wizard.HideTabs = true;
					wizard.Multiline = false;
					Assert.Equal(new Rectangle(0, 0, 300, 200), wizard.DisplayRectangle);
					Assert.True(wizard.Multiline);
					Assert.True(((TabControl)wizard).Multiline);
					wizard.HideTabs = false;
					wizard.Multiline = false;
					Assert.False(((TabControl)wizard).Multiline);
				}
			});
		}

		[Fact]
		public void ShownTabsLeaveTheStripOfTheirAlignmentAndAppearance()
		{
			Support.OnUiThread(() =>
			{
				using (WizardControl wizard = Wizard())
				{
					wizard.CreateControl();
					Assert.Equal(1, wizard.RowCount);
					foreach (TabAppearance appearance in new[] { TabAppearance.Normal, TabAppearance.Buttons, TabAppearance.FlatButtons })
					{
						wizard.Appearance = appearance;
						// The strip is the tab size plus 5 for Normal tabs or 3 for buttons; for
						// example Normal at Top gives a page starting at y 25 that is 196 - 25 =
						// 171 high.
						int across = appearance == TabAppearance.Normal ? 5 + 20 : 3 + 20;
						int side = appearance == TabAppearance.Normal ? 5 + 60 : 3 + 60;
						wizard.Alignment = TabAlignment.Top;
						Assert.Equal(new Rectangle(4, across, 292, 196 - across), wizard.DisplayRectangle);
						wizard.Alignment = TabAlignment.Bottom;
						Assert.Equal(new Rectangle(4, 4, 292, 196 - across), wizard.DisplayRectangle);
						wizard.Alignment = TabAlignment.Left;
						// Left and Right use the tab width of 60, so Normal at Left gives a page
						// starting at x 65 that is 296 - 65 = 231 wide.
						Assert.Equal(new Rectangle(side, 4, 296 - side, 192), wizard.DisplayRectangle);
						wizard.Alignment = TabAlignment.Right;
						Assert.Equal(new Rectangle(4, 4, 296 - side, 192), wizard.DisplayRectangle);
					}
				}
			});
		}
	}
}
