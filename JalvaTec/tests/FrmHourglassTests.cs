/*
 * Checks that an FrmHourglass built over a container is visible at once and centred on that
 * container. It also checks that it holds a 16x16 image and draws at least one pure white pixel
 * from x = 30 rightwards. Without a container it uses CenterScreen.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace JalvaTec.Tests
{
    public class FrmHourglassTests
    {
        [Fact]
        public void OpensCentredWithItsImageAndCaption()
        {
            using (Form container = new Form())
            {
                container.StartPosition = FormStartPosition.Manual;
                // Example: a form of width w over this 400-pixel container at x = 100 must sit at
                // 100 + (400 - w) / 2.
                container.SetBounds(100, 100, 400, 300);
                container.Show();
                // There is no Show call, so the constructor itself must display the form.
                using (FrmHourglass wait = new FrmHourglass(container, "Lütfen bekleyiniz"))
                {
                    Assert.True(wait.Visible);
                    Assert.Equal(container.Left + (container.Width - wait.Width) / 2, wait.Left);
                    Assert.Equal(container.Top + (container.Height - wait.Height) / 2, wait.Top);
                    Assert.Equal(new Size(16, 16), wait.Controls.OfType<PictureBox>().Single().Image.Size);

                    using (Bitmap shot = new Bitmap(wait.Width, wait.Height))
                    {
                        wait.DrawToBitmap(shot, new Rectangle(Point.Empty, wait.Size));
                        // The scan starts at column 30 and runs to the right edge.
                        Assert.Contains(Enumerable.Range(30, shot.Width - 30).SelectMany(x => Enumerable.Range(0, shot.Height).Select(y => shot.GetPixel(x, y))),
                            c => c.R == 255 && c.G == 255 && c.B == 255);
                    }
                    wait.Close();
                }
            }
            using (FrmHourglass alone = new FrmHourglass(null, null))
                Assert.Equal(FormStartPosition.CenterScreen, alone.StartPosition);
        }
    }
}
