using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Welvoro.CoolSim.Forms.Views
{
    using Graphics = System.Drawing.Graphics;
	/// <summary>
	/// Progress bar drawn by the control itself, so BackColor to ForeColor appears as a vertical
	/// gradient.
	/// </summary>
	public class NewProgressBar : System.Windows.Forms.ProgressBar
	{
		public NewProgressBar()
		{
			this.SetStyle(ControlStyles.UserPaint, true);
		}

		/// <summary>
		/// Background painting is skipped because OnPaint covers the whole client area from an
		/// off-screen bitmap.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs pevent)
		{
			// None... Helps control the flicker.
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			const int inset = 2; // A single inset value to control teh sizing of the inner rect.

			//to support themes under Vista
			using (Image offscreenImage = new Bitmap(this.Width, this.Height))
			{
				using (Graphics offscreen = Graphics.FromImage(offscreenImage))
				{
					Rectangle rect = new Rectangle(0, 0, this.Width, this.Height);
					if (ProgressBarRenderer.IsSupported)
						ProgressBarRenderer.DrawHorizontalBar(offscreen, rect);

					rect.Inflate(new Size(-inset, -inset)); // Deflate inner rect.
					// The fill width follows Value/Maximum. For example, a width of 100, an inset
					// of 2 and a value of 30 out of 100 give 96 × 0.3 = 28 pixels.
					rect.Width = (int)(rect.Width * ((double)this.Value / this.Maximum));
					if (rect.Width == 0)
						rect.Width = 1; // Can't draw rec with width of 0.

					// The brush is never disposed.
					LinearGradientBrush brush = new LinearGradientBrush(rect, this.BackColor, this.ForeColor, LinearGradientMode.Vertical);
					offscreen.FillRectangle(brush, inset, inset, rect.Width, rect.Height);
					e.Graphics.DrawImage(offscreenImage, 0, 0);
					offscreenImage.Dispose();
				}
			}
		}
	}
}
