/*
 * Subclasses a native window by swapping its window procedure for a managed one, so that caption
 * and frame painting, hit testing, activation and caption mouse input can be handled through
 * public delegate fields. Every message goes through _NewWndProc first. Unhandled messages, and
 * most handled ones at some point, are passed on to the procedure that was in place before. A
 * caption button-down that a handler marks as handled sets the captured flag and captures the
 * mouse, and the following move and button-up messages are reported until the button is released.
 * Dispose puts the previous procedure back unless the window has already sent WM_NCDESTROY.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Windows.Forms;

namespace TaltaFen.Components
{

	class Win32Wrapper : IDisposable
	{
		/// <summary>
		/// Sequential layout so the struct can be passed by reference to ClientToScreen and
		/// ScreenToClient as a Win32 point.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct POINT
		{
			public int X;
			public int Y;

			public POINT(int x, int y)
			{
				X = x;
				Y = y;
			}
		}

		/// <summary>
		/// Hit-test code that caption button-down messages must carry to be reported; 0, the
		/// default, accepts any code.
		/// </summary>
		private int hitTestResult=0;
		private bool disposed=false;
		/// <summary>
		/// Set in _NCLButtonDown and cleared in _LButtonUp; while true, client mouse moves and
		/// button-ups are reported as caption dragging.
		/// </summary>
		private bool captured=false;

		private const int HTCAPTION=2;
		private const int HTBORDER=18;

		private const int GWL_WNDPROC=-4;
		private const int GWL_STYLE=-16;

		private const int WM_NCHITTEST=0x0084;
		private const int WM_LBUTTONUP=0x0202;
		private const int WM_NCLBUTTONDBLCLK=0x00A3;
		private const int WM_NCLBUTTONDOWN=0x00A1; 
		private const int WM_NCPAINT=0x0085;
		private const int WM_MOUSEMOVE=0x0200;
		private const int WM_SETTEXT=0xC;
		private const int WM_NCACTIVATE=0x86;
		private const int WM_NCDESTROY=0x82;

		private const int WS_VISIBLE=0x10000000;

		private IntPtr hostWindow=IntPtr.Zero;
		private WNDPROC OldWndProc=null;
		/// <summary>
		/// Held in a field so the delegate stays reachable for as long as the window can call it
		/// through the pointer handed to SetWindowLong.
		/// </summary>
		private WNDPROC NewWndProc=null;

		delegate int WNDPROC(IntPtr hwnd, uint msg, uint wparam, uint lparam);

		/// <summary>
		/// This overload installs a procedure and returns the one it replaced; the int overload
		/// below changes style bits.
		/// </summary>
		[DllImport("user32.dll", CharSet=CharSet.Unicode,SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern WNDPROC SetWindowLong(IntPtr hwnd,int index,WNDPROC newwndproc);
		[DllImport("user32.dll", CharSet=CharSet.Unicode,SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern int SetWindowLong(IntPtr hwnd,int index,int newlong);
		[DllImport("user32.dll",  CharSet=CharSet.Unicode,SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern int GetWindowLong(IntPtr hwnd,int index);
		[DllImport("user32.dll", CharSet=CharSet.Unicode,SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern IntPtr GetActiveWindow();
		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern bool ClientToScreen(IntPtr hWnd, ref POINT lpPoint);
		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern bool ScreenToClient(IntPtr hWnd, ref POINT lpPoint);
		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern IntPtr SetCapture(IntPtr hWnd);
		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern bool ReleaseCapture();
		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern IntPtr GetWindowDC(IntPtr hWnd);
		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern int  ReleaseDC(IntPtr hWnd,IntPtr hDc);
		[DllImport("gdi32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		private static extern bool DeleteObject(IntPtr hObject);

		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		internal static extern bool GetWindowRect(IntPtr hWnd, ref RECT lpRect); 


		[DllImport("user32.dll", CharSet=CharSet.Unicode, SetLastError=true,CallingConvention=CallingConvention.StdCall)]
		internal static extern int SendMessage(IntPtr hWnd, int Msg, int wParam, int lParam); 



		/// <summary>
		/// Plain public delegate fields, null until assigned; each On method below calls its field
		/// only when it is set.
		/// </summary>
		public CaptionMouseMoveEventHandler CaptionMouseMove=null;

		protected virtual void OnCaptionMouseMove(CaptionMouseMoveEventArgs e)
		{
			if (CaptionMouseMove!=null) CaptionMouseMove(this,e);
		}
		

		public CaptionHitTestEventHandler CaptionHitTest=null;

		protected virtual void OnCaptionHitTest(CaptionHitTestEventArgs e)
		{
			if (CaptionHitTest!=null) CaptionHitTest(this,e);
		}

		public CaptionMouseEventHandler CaptionMouseButtonUp=null;

		protected virtual void OnCaptionMouseButtonUp(CaptionMouseEventArgs e)
		{
			if (CaptionMouseButtonUp!=null) CaptionMouseButtonUp(this,e);
		}
		   

		public CaptionMouseEventHandler CaptionMouseButtonDown=null;

		protected virtual void OnCaptionMouseButtonDown(CaptionMouseEventArgs e)
		{
			if (CaptionMouseButtonDown!=null) CaptionMouseButtonDown(this,e);
		}

		public CaptionPaintEventHandler CaptionPaint=null;

		protected virtual void OnCaptionPaint(CaptionPaintEventArgs e)
		{
			if (CaptionPaint!=null) CaptionPaint(this,e);
		}

		public CaptionActivateEventHandler CaptionActivate=null;

		protected virtual void OnCaptionActivate(CaptionActivateEventArgs e)
		{
			if (CaptionActivate!=null) CaptionActivate(this,e);
		}
	    

		public CaptionGetRegionEventHandler CaptionGetRegion=null;

		protected virtual void OnCaptionGetRegion(CaptionGetRegionEventArgs e)
		{
			if (CaptionGetRegion!=null) CaptionGetRegion(this,e);
		}






		/// <summary>
		/// A zero handle installs nothing and leaves OldWndProc null.
		/// </summary>
		public Win32Wrapper(IntPtr window)
		{
			hostWindow=window;
			NewWndProc=new WNDPROC(_NewWndProc);
			if (hostWindow!=IntPtr.Zero)
			{
				OldWndProc=SetWindowLong(hostWindow,GWL_WNDPROC,NewWndProc);
			}
		}

		~Win32Wrapper()
		{
			Dispose(false);
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Restores the previous procedure only while hostWindow is still set, and swallows any
		/// exception from doing so; later calls do nothing once disposed is true.
		/// </summary>
		private void Dispose(bool disposing)
		{
			if (!this.disposed)
			{
				try
				{
					if (hostWindow!=IntPtr.Zero)
					{
						OldWndProc=SetWindowLong(hostWindow,GWL_WNDPROC,OldWndProc);
						hostWindow=IntPtr.Zero;
					}

				}
				catch {}
			}
			disposed=true;
		}

		private uint LOWORD(uint l)
		{
			// Sign-extended like the high word, so a point left of the screen's origin stays
			// negative as int.
			return ((uint)(short)(l&0xffff));
		}

		/// <summary>
		/// The cast to int makes the shift arithmetic, so the sign is kept: for lparam 0xFFF60014
		/// this gives -10 as int, and LOWORD gives 20.
		/// </summary>
		private uint HIWORD(uint l)
		{
			return ((uint)((int)l>>16));
		}

		/// <summary>
		/// Used by _NCLButtonDown to choose which non-client button presses become
		/// CaptionMouseButtonDown events.
		/// </summary>
		public void SetHitTestResult(int result)
		{
			hitTestResult=result;
		}

		/// <summary>
		/// Lets callers repaint the caption outside WM_NCPAINT, using a device context for the
		/// whole window that is released straight after the handlers run.
		/// </summary>
		public void InvokePaint(bool all)
		{
			IntPtr dc=GetWindowDC(hostWindow);
			OnCaptionPaint(new CaptionPaintEventArgs(dc,all));
			ReleaseDC(hostWindow,dc);
		}

		private int _NewWndProc(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			switch(msg)
			{
				// Clearing the handle here stops Dispose from touching a window that is being
				// destroyed; the message still reaches the previous procedure below.
				case(WM_NCDESTROY):
				  hostWindow=IntPtr.Zero;
				  break;
				case(WM_NCHITTEST):
				  return _NCHitTest(hwnd,msg,wparam,lparam);
				case(WM_NCPAINT):
				  return _NCPaint(hwnd,msg,wparam,lparam);
				case(WM_NCACTIVATE):
				  return _NCActivate(hwnd,msg,wparam,lparam);
				case(WM_SETTEXT):
				  return _SetText(hwnd,msg,wparam,lparam);
				case(WM_NCLBUTTONDOWN):
				case(WM_NCLBUTTONDBLCLK):
				  return _NCLButtonDown(hwnd,msg,wparam,lparam);
				case(WM_LBUTTONUP):
				  return _LButtonUp(hwnd,msg,wparam,lparam);
				case(WM_MOUSEMOVE):
				  return _MouseMove(hwnd,msg,wparam,lparam);
			}
			// Messages not listed above, and WM_NCDESTROY, go straight to the previous procedure.
			return OldWndProc(hwnd,msg,wparam,lparam);
		}

		/// <summary>
		/// Under capture the coordinates are client-relative, so they are converted to screen
		/// coordinates to match the points reported for button-down.
		/// </summary>
		private int _MouseMove(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			if (captured)
			{
				POINT p=new POINT((int)LOWORD(lparam),(int)HIWORD(lparam));
				ClientToScreen(hwnd,ref p);
				CaptionMouseMoveEventArgs e=new CaptionMouseMoveEventArgs(
					new Point(p.X,p.Y));
				OnCaptionMouseMove(e);
				return 0;
				
			}
			return OldWndProc(hwnd,msg,wparam,lparam);
		}
	
		/// <summary>
		/// The previous procedure runs with WS_VISIBLE cleared so that it does not draw the frame
		/// itself; the style is then restored and the whole frame repainted through _NCPaint, with
		/// wparam 1.
		/// </summary>
		private int Caption_Wrapper(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			int ret;
			int old_style=GetWindowLong(hwnd,GWL_STYLE);
			SetWindowLong(hwnd,GWL_STYLE,old_style&~WS_VISIBLE);
			ret=OldWndProc(hwnd,msg,wparam,lparam);
			SetWindowLong(hwnd,GWL_STYLE,old_style);
			_NCPaint(hwnd,WM_NCPAINT,1,0);
			return ret;
		}
	  
		/// <summary>
		/// A non-zero wparam means the window is becoming active.
		/// </summary>
		private int _NCActivate(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			OnCaptionActivate(new CaptionActivateEventArgs(wparam!=0));
			return Caption_Wrapper(hwnd,msg,wparam,lparam);
		}
	  
		private int _SetText(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			return Caption_Wrapper(hwnd,msg,wparam,lparam);
		}
	  
		private int _NCPaint(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			bool freeRegion=false;
			IntPtr hrgn;
			// 1 means the whole frame. Both 0 and 1 give the handler no region, and whatever
			// region it returns is deleted here. A region passed in by the system is never
			// deleted, but one the handler made in its place is.
			if ((wparam==1)||(wparam==0))
			{
				hrgn=IntPtr.Zero;
				freeRegion=true;
			}
			else
			{
				// Any other wparam is a region handle from the system, passed to the handler as it
				// is.
				hrgn=new IntPtr((int)wparam);
			}
			IntPtr dc=GetWindowDC(hwnd);
			CaptionGetRegionEventArgs ce=new CaptionGetRegionEventArgs(dc,hrgn);
			OnCaptionGetRegion(ce);
			// A handler that swaps in its own region makes that region deletable, even when the
			// system supplied the first one.
			freeRegion=freeRegion||(ce.Hrgn!=hrgn);
			hrgn=ce.Hrgn;
			// The previous procedure paints the standard frame inside the chosen region first,
			// then CaptionPaint draws over it with the same device context.
			OldWndProc(hwnd,msg,(uint)(hrgn.ToInt32()),0);
			OnCaptionPaint(new CaptionPaintEventArgs(dc,true));
			ReleaseDC(hwnd,dc);
			if (freeRegion)
			{
				DeleteObject(hrgn);
			}
			return 0;
		}
	  
		/// <summary>
		/// Handles double clicks the same way as single presses; the point is passed on
		/// unconverted, as non-client messages already carry screen coordinates.
		/// </summary>
		private int _NCLButtonDown(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			if (wparam==(uint)hitTestResult||hitTestResult==0)
			{
				CaptionMouseEventArgs e=new CaptionMouseEventArgs(new Point((int)LOWORD(lparam),(int)HIWORD(lparam)),
					System.Windows.Forms.MouseButtons.Left);
				OnCaptionMouseButtonDown(e);
				// Only a handled press starts capture, so later moves and the button-up arrive
				// here as client messages even when the pointer leaves the caption.
				if (e.Handled)
				{
					captured=true;
					SetCapture(hwnd);
					IntPtr dc=GetWindowDC(hwnd);
					OnCaptionPaint(new CaptionPaintEventArgs(dc,false));
					ReleaseDC(hwnd,dc);
					return 0;
				}
			}
			return OldWndProc(hwnd,msg,wparam,lparam);
		}
	 
		/// <summary>
		/// Capture is released and the flag cleared before the handler runs, so a handler that
		/// pumps messages sees no further drag moves.
		/// </summary>
		private int _LButtonUp(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			if (captured)
			{
				ReleaseCapture();
				captured=false;
				POINT p=new POINT((int)LOWORD(lparam),(int)HIWORD(lparam));
				ClientToScreen(hwnd,ref p);
				CaptionMouseEventArgs e=new CaptionMouseEventArgs(new Point(p.X,p.Y),
					System.Windows.Forms.MouseButtons.Left);
				OnCaptionMouseButtonUp(e);
				IntPtr dc=GetWindowDC(hwnd);
				OnCaptionPaint(new CaptionPaintEventArgs(dc,false));
				ReleaseDC(hwnd,dc);
				return 0;
			}
			return OldWndProc(hwnd,msg,wparam,lparam);
		}
	   
		/// <summary>
		/// The previous procedure decides first; only a caption result (HTCAPTION, 2) is offered to
		/// CaptionHitTest, which may return another code such as HTBORDER when it sets Handled.
		/// </summary>
		private int _NCHitTest(IntPtr hwnd, uint msg, uint wparam, uint lparam)
		{
			int res=OldWndProc(hwnd,msg,wparam,lparam);
			if (res==HTCAPTION)
			{
				CaptionHitTestEventArgs e=new CaptionHitTestEventArgs(new Point((int)LOWORD(lparam),(int)HIWORD(lparam)));
				OnCaptionHitTest(e);
				if (e.Handled) 
				{
					return e.HitTestResult;
				}
						 
			}
			return res;
		}
	   
	}
}
