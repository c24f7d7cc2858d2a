/*
 * Defines the argument classes and delegates used to pass caption-bar (non-client area) events
 * between internal components. Most arguments are fixed at construction and exposed read-only. The
 * hit-test, mouse and get-region arguments also have settable members, so a handler can write a
 * result into the same object that the raiser still holds. CaptionButtonClickHandler is public,
 * while every other type here is internal.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TaltaFen.Components
{
	#region events and delegates for internal use

	#region Non-Client (CaptionBar)
	
	internal class CaptionMouseMoveEventArgs : EventArgs
	{
		/// <summary>
		/// The position is set once in the constructor and has no setter, so handlers cannot change
		/// it.
		/// </summary>
		private Point mousePos;

		public Point MousePos
		{
			get { return mousePos; }
		}

		public CaptionMouseMoveEventArgs(Point mousePos)
		{
			this.mousePos = mousePos;
		}
	}

	internal class CaptionHitTestEventArgs : EventArgs
	{
		private Point mousePos;

		public Point MousePos
		{
			get { return mousePos; }
		}

		public int HitTestResult
		{	
			get { return hitTestResult; }
			set { hitTestResult = value; }
		}

		public bool Handled
		{
			get { return handled; }
			set { handled = value; }
		}

		/// <summary>
		/// Both settable values start at 0 and false, so if no handler changes them, a later reader
		/// sees 0 and false.
		/// </summary>
		private int hitTestResult		= 0;
		private bool handled			= false;
		
		public CaptionHitTestEventArgs(Point mousePos)
		{
			this.mousePos = mousePos;
		}
	}

	internal class CaptionMouseEventArgs : EventArgs
	{
		private Point mousePos;
		private System.Windows.Forms.MouseButtons button;

		public Point MousePos
		{
			get { return mousePos; }
		}

		public System.Windows.Forms.MouseButtons Button
		{
			get { return button; }
		}

		public bool Handled
		{
			get { return handled; }
			set { handled = value; }
		}

		/// <summary>
		/// Starts false and stays false unless a handler sets it.
		/// </summary>
		private bool handled = false;
		
		public CaptionMouseEventArgs(Point mousePos, System.Windows.Forms.MouseButtons button)
		{
			this.mousePos = mousePos;
			this.button = button;
		}

		/// <summary>
		/// Builds a one-line description. For example, position (10, 20) with the left button gives
		/// "MousePos: {X=10,Y=20}, Button: Left".
		/// </summary>
		public override string ToString()
		{
			var stringBuilder = new System.Text.StringBuilder();

			stringBuilder.Append("MousePos: ");
			stringBuilder.Append(mousePos);
			stringBuilder.Append(", Button: ");
			stringBuilder.Append(button);

			return stringBuilder.ToString();
		}
	}

	internal class CaptionPaintEventArgs : EventArgs
	{
		/// <summary>
		/// The device-context handle is only stored and returned; this class neither creates nor
		/// releases it.
		/// </summary>
		private IntPtr hdc;
		private bool all;

		public IntPtr Hdc
		{
			get { return hdc; }
		}

		public bool All
		{
			get { return all; }
		}

		public CaptionPaintEventArgs(IntPtr hdc, bool all)
		{
			this.hdc  = hdc;
			this.all = all;
		}
	}

	internal class CaptionActivateEventArgs : EventArgs
	{	
		private bool active;

		public bool Active
		{
			get { return active; }			
		}

		public CaptionActivateEventArgs(bool active)
		{
			this.active = active;
		}
	}

	internal class CaptionGetRegionEventArgs : EventArgs
	{
		private IntPtr hdc;
		private IntPtr hrgn;

		public IntPtr Hdc
		{
			get { return hdc; }
		}

		public IntPtr Hrgn
		{
			get { return hrgn; }
			// The setter lets a handler replace the region handle that was given to the
			// constructor.
			set { hrgn = value; }
		}

		public CaptionGetRegionEventArgs(IntPtr hdc, IntPtr hrgn)
		{
			this.hdc = hdc;
			this.hrgn = hrgn;
		}
	}

	#endregion Non-Client(CaptionBar)

	#region complete event-system setup

	
	//delegates for Non-Client Area
	//----------**->CaptionBar<-**----------

	internal delegate void CaptionMouseMoveEventHandler(object sender, CaptionMouseMoveEventArgs e);	
	/// <summary>
	/// Each of these delegates pairs one argument class above with the usual (sender, e) event
	/// signature.
	/// </summary>
	internal delegate void CaptionHitTestEventHandler(object sender, CaptionHitTestEventArgs e);
	internal delegate void CaptionMouseEventHandler(object sender, CaptionMouseEventArgs e);
	internal delegate void CaptionPaintEventHandler(object sender, CaptionPaintEventArgs e);
	internal delegate void CaptionActivateEventHandler(object sender, CaptionActivateEventArgs e);
	internal delegate void CaptionGetRegionEventHandler(object sender, CaptionGetRegionEventArgs e);
	
	
	/// <summary>
	/// Repräsentiert die Methode, die behandelt werden soll, wenn ein Ereignis vom Typ <see cref="CaptionButton" /> ausgelöst wird.
	/// </summary>
	public delegate void CaptionButtonClickHandler(object sender, CaptionButtonEventArgs e);

	
	#endregion complete event-system setup
	#endregion events and delegates for internal use
}
