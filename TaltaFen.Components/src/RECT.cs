using System.Runtime.InteropServices;

namespace TaltaFen.Components
{
	/// <summary>
	/// Das Rechteck der Win32-API in Bildschirmkoordinaten, wie es GetWindowRect liefert.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct RECT
	{
		public int Left;
		public int Top;
		public int Right;
		public int Bottom;
	}
}
