using System;

namespace TaltaFen.Components
{
	/// <summary>
	/// Stellt Daten für das <see cref="CaptionButtonPlus.CaptionButtonClick">CaptionButtonClick</see>-Ereignis bereit.
	/// </summary>
	public class CaptionButtonEventArgs : EventArgs
	{
		private int i_Index;

		/// <summary>
		/// Initialisiert eine neue Instanz für die Schaltfläche an der Position <paramref name="index" />.
		/// </summary>
		public CaptionButtonEventArgs(int index)
		{
			i_Index = index;
		}

		/// <summary>
		/// Gibt die Position der angeklickten Schaltfläche in ihrer <see cref="CaptionButtonPlus" /> an.
		/// </summary>
		public int Index
		{
			get { return i_Index; }
		}
	}
}
