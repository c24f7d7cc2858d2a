using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Xunit;

namespace TaltaFen.Components.Tests
{
	public class CaptionButtonPlusTests
	{
		private const int WM_NCHITTEST = 0x0084;
		private const int WM_NCLBUTTONDOWN = 0x00A1;
		private const int WM_LBUTTONUP = 0x0202;

		private static int LParam(int x, int y)
		{
			return (y << 16) | (x & 0xffff);
		}

		/// <summary>
		/// Sends a press at a screen point and a release at another, as the window would receive them.
		/// </summary>
		private static void Click(Form form, RECT window, Point press, Point release)
		{
			int hit = Win32Wrapper.SendMessage(form.Handle, WM_NCHITTEST, 0, LParam(press.X, press.Y));
			Win32Wrapper.SendMessage(form.Handle, WM_NCLBUTTONDOWN, hit, LParam(press.X, press.Y));
			Win32Wrapper.SendMessage(form.Handle, WM_LBUTTONUP, 0, LParam(release.X - window.Left, release.Y - window.Top));
		}

		/// <summary>
		/// Scans the caption from the right; the runs of claimed points are the buttons 0, 1, ...
		/// Returns the x where each run starts.
		/// </summary>
		private static List<int> ButtonStarts(Form form, RECT window, int y)
		{
			List<int> starts = new List<int>();
			bool inside = false;
			for (int x = window.Right - 1; x > window.Left; x--)
			{
				bool claimed = Win32Wrapper.SendMessage(form.Handle, WM_NCHITTEST, 0, LParam(x, y)) != 2;
				if (claimed && !inside)
				{
					starts.Add(x);
				}
				inside = claimed;
			}
			return starts;
		}

		[Fact]
		public void ReleaseOverThePressedButtonRaisesItsIndexAndElsewhereNothing()
		{
			using (Form form = new Form())
			using (ImageList images = new ImageList())
			using (CaptionButtonPlus plus = new CaptionButtonPlus())
			{
				images.Images.Add(new Bitmap(16, 16));
				plus.ImageList = images;
				plus.Buttons.Add(new CaptionButton { ImageIndex = 0 });
				plus.Buttons.Add(new CaptionButton { ImageIndex = 0 });
				List<int> clicked = new List<int>();
				plus.CaptionButtonClick += (sender, e) => clicked.Add(e.Index);
				form.ControlBox = false;
				form.Show();
				Application.DoEvents();
				plus.Form = form;

				RECT window = new RECT();
				Assert.True(Win32Wrapper.GetWindowRect(form.Handle, ref window));
				int y = window.Top + 10;
				List<int> starts = ButtonStarts(form, window, y);
				Assert.Equal(2, starts.Count);
				Point second = new Point(starts[1] - 3, y);

				Click(form, window, second, second);
				Assert.Equal(new[] { 1 }, clicked.ToArray());

				Click(form, window, second, new Point(window.Left + 5, window.Top + 100));
				Assert.Equal(new[] { 1 }, clicked.ToArray());

				// Left of the screen's origin, as on a monitor left of the primary, x is negative.
				form.Location = new Point(-form.Width - 50, 40);
				Application.DoEvents();
				Assert.True(Win32Wrapper.GetWindowRect(form.Handle, ref window));
				Assert.True(window.Right < 0);
				y = window.Top + 10;
				starts = ButtonStarts(form, window, y);
				Assert.Equal(2, starts.Count);
				second = new Point(starts[1] - 3, y);
				Click(form, window, second, second);
				Assert.Equal(new[] { 1, 1 }, clicked.ToArray());
			}
		}
	}
}
