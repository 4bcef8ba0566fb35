/*
 * Checks the AutoScrollMinSize that BitmapView sets: the image's own size, 1x1 when there is no
 * image, and the view's size once the background layout is Stretch.
 */
using System.Drawing;
using System.Windows.Forms;
using Neurotec.Samples.Controls;
using Xunit;

namespace Neurotec.Samples.Tests
{
	public class BitmapViewTests
	{
		[Fact]
		public void DrawSizeIsTheImagesOrStretchedTheViewsAndOneForNoImage()
		{
			Support.OnUiThread(() =>
			{
				using (BitmapView view = new BitmapView { Size = new Size(300, 200) })
				using (Bitmap bitmap = new Bitmap(40, 30))
				{
					view.Image = bitmap;
					Assert.Equal(new Size(40, 30), view.AutoScrollMinSize);
					view.Image = null;
					Assert.Equal(new Size(1, 1), view.AutoScrollMinSize);
					// With Stretch the scroll area follows the 300x200 view instead of the 40x30
					// bitmap.
					view.BackgroundImageLayout = ImageLayout.Stretch;
					view.Image = bitmap;
					Assert.Equal(new Size(300, 200), view.AutoScrollMinSize);
				}
			});
		}
	}
}
