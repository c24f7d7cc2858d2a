using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TaltaFen.Components
{
	/// <summary>
	/// Fügt der Titelleiste eines Formulars zusätzliche Schaltflächen neben den Standard-Schaltflächen hinzu.
	/// </summary>
	[DefaultEvent("CaptionButtonClick")]
	public class CaptionButtonPlus : Component
	{
		/// <summary>
		/// Hit-test code claimed for a point over one of the buttons. Only presses on it are offered.
		/// </summary>
		private const int HTBORDER = 18;

		private Form frm_Form = null;
		private ImageList il_ImageList = null;
		private List<CaptionButton> lst_Buttons = new List<CaptionButton>();
		private Win32Wrapper w32_Wrapper = null;

		private int i_Pressed = -1;
		private bool b_Hot = false;
		private bool b_Active = true;

		/// <summary>
		/// Tritt ein, wenn eine Schaltfläche der Titelleiste angeklickt wurde.
		/// </summary>
		[Description("Tritt ein, wenn eine Schaltfläche der Titelleiste angeklickt wurde.")]
		public event CaptionButtonClickHandler CaptionButtonClick = null;

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="CaptionButtonPlus">CaptionButtonPlus-Klasse</see>.
		/// </summary>
		public CaptionButtonPlus()
		{
		}

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="CaptionButtonPlus">CaptionButtonPlus-Klasse</see> mit einem <see cref="IContainer">Container</see>.
		/// </summary>
		/// <param name="container">Ein <see cref="IContainer">Container</see>, der die Komponente enthält.</param>
		public CaptionButtonPlus(IContainer container)
		{
			container.Add(this);
		}

		/// <summary>
		/// Ruft das Formular ab, in dessen Titelleiste die Schaltflächen stehen, oder legt dieses fest.
		/// </summary>
		public Form Form
		{
			get { return frm_Form; }
			set
			{
				if (frm_Form != null)
				{
					frm_Form.HandleCreated -= new EventHandler(Form_HandleCreated);
					frm_Form.HandleDestroyed -= new EventHandler(Form_HandleDestroyed);
					Unhook();
				}
				frm_Form = value;
				if (frm_Form != null)
				{
					frm_Form.HandleCreated += new EventHandler(Form_HandleCreated);
					frm_Form.HandleDestroyed += new EventHandler(Form_HandleDestroyed);
					if (frm_Form.IsHandleCreated)
					{
						Hook();
					}
				}
			}
		}

		/// <summary>
		/// Ruft die ImageList mit den Bildern der Schaltflächen ab oder legt diese fest.
		/// </summary>
		public ImageList ImageList
		{
			get { return il_ImageList; }
			set { il_ImageList = value; Repaint(); }
		}

		/// <summary>
		/// Die Schaltflächen; Index 0 steht ganz rechts.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public List<CaptionButton> Buttons
		{
			get { return lst_Buttons; }
		}

		/// <summary>
		/// Entsorgt alle von einer <see cref="Component">Component-Ressource</see> belegten Ressourcen.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				Form = null;
			}
			base.Dispose(disposing);
		}

		private void Form_HandleCreated(object sender, EventArgs e)
		{
			Hook();
		}

		private void Form_HandleDestroyed(object sender, EventArgs e)
		{
			Unhook();
		}

		private void Hook()
		{
			Unhook();
			w32_Wrapper = new Win32Wrapper(frm_Form.Handle);
			w32_Wrapper.CaptionHitTest += new CaptionHitTestEventHandler(Wrapper_CaptionHitTest);
			w32_Wrapper.CaptionMouseButtonDown += new CaptionMouseEventHandler(Wrapper_CaptionMouseButtonDown);
			w32_Wrapper.CaptionMouseMove += new CaptionMouseMoveEventHandler(Wrapper_CaptionMouseMove);
			w32_Wrapper.CaptionMouseButtonUp += new CaptionMouseEventHandler(Wrapper_CaptionMouseButtonUp);
			w32_Wrapper.CaptionPaint += new CaptionPaintEventHandler(Wrapper_CaptionPaint);
			w32_Wrapper.CaptionActivate += new CaptionActivateEventHandler(Wrapper_CaptionActivate);
			w32_Wrapper.SetHitTestResult(HTBORDER);
			foreach (CaptionButton button in lst_Buttons)
			{
				button.cbp_Owner = this;
			}
		}

		private void Unhook()
		{
			if (w32_Wrapper != null)
			{
				w32_Wrapper.Dispose();
				w32_Wrapper = null;
			}
			i_Pressed = -1;
		}

		/// <summary>
		/// Redraws the buttons; does nothing while the form's window is not hooked.
		/// </summary>
		internal void Repaint()
		{
			if (w32_Wrapper != null)
			{
				w32_Wrapper.InvokePaint(true);
			}
		}

		/// <summary>
		/// The button's rectangle in screen coordinates: right-aligned in the caption, left of the standard buttons.
		/// </summary>
		private Rectangle GetButtonRect(int index, RECT window)
		{
			Size size = SystemInformation.CaptionButtonSize;
			Size frame = SystemInformation.FrameBorderSize;
			int standard = 0;
			if (frm_Form.ControlBox)
			{
				standard = (frm_Form.MinimizeBox || frm_Form.MaximizeBox) ? 3 : 1;
			}
			int right = window.Right - frame.Width - (standard + index) * size.Width;
			return new Rectangle(right - size.Width + 2, window.Top + frame.Height + 2, size.Width - 2, size.Height - 4);
		}

		/// <summary>
		/// The index of the button under a screen point, or -1.
		/// </summary>
		private int ButtonAt(Point point)
		{
			RECT window = new RECT();
			Win32Wrapper.GetWindowRect(frm_Form.Handle, ref window);
			for (int index = 0; index < lst_Buttons.Count; index++)
			{
				if (GetButtonRect(index, window).Contains(point))
				{
					return index;
				}
			}
			return -1;
		}

		private void Wrapper_CaptionHitTest(object sender, CaptionHitTestEventArgs e)
		{
			if (ButtonAt(e.MousePos) >= 0)
			{
				e.HitTestResult = HTBORDER;
				e.Handled = true;
			}
		}

		private void Wrapper_CaptionMouseButtonDown(object sender, CaptionMouseEventArgs e)
		{
			i_Pressed = ButtonAt(e.MousePos);
			b_Hot = i_Pressed >= 0;
			e.Handled = b_Hot;
		}

		private void Wrapper_CaptionMouseMove(object sender, CaptionMouseMoveEventArgs e)
		{
			bool hot = i_Pressed >= 0 && ButtonAt(e.MousePos) == i_Pressed;
			if (hot != b_Hot)
			{
				b_Hot = hot;
				Repaint();
			}
		}

		private void Wrapper_CaptionMouseButtonUp(object sender, CaptionMouseEventArgs e)
		{
			int pressed = i_Pressed;
			i_Pressed = -1;
			b_Hot = false;
			if (pressed >= 0 && ButtonAt(e.MousePos) == pressed && CaptionButtonClick != null)
			{
				CaptionButtonClick(this, new CaptionButtonEventArgs(pressed));
			}
		}

		private void Wrapper_CaptionActivate(object sender, CaptionActivateEventArgs e)
		{
			// The wrapper repaints the frame right after this, so only the state is kept.
			b_Active = e.Active;
		}

		private void Wrapper_CaptionPaint(object sender, CaptionPaintEventArgs e)
		{
			if (e.Hdc == IntPtr.Zero || il_ImageList == null || frm_Form == null)
			{
				return;
			}
			RECT window = new RECT();
			Win32Wrapper.GetWindowRect(frm_Form.Handle, ref window);
			using (Graphics g = Graphics.FromHdc(e.Hdc))
			{
				for (int index = 0; index < lst_Buttons.Count; index++)
				{
					int image = lst_Buttons[index].ImageIndex;
					if (image < 0 || image >= il_ImageList.Images.Count)
					{
						continue;
					}
					Rectangle rect = GetButtonRect(index, window);
					rect.Offset(-window.Left, -window.Top);
					if (b_Active)
					{
						g.DrawImage(il_ImageList.Images[image], rect);
					}
					else
					{
						ControlPaint.DrawImageDisabled(g, il_ImageList.Images[image], rect.X, rect.Y, SystemColors.ActiveCaption);
					}
					ControlPaint.DrawBorder3D(g, rect, index == i_Pressed && b_Hot ? Border3DStyle.SunkenOuter : Border3DStyle.RaisedInner);
				}
			}
		}
	}
}
