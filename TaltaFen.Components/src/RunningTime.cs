using System;

namespace TaltaFen.Components
{
	///<summary>
	///Stellt die Laufzeit-Informationen bereit.
	///</summary>
	public struct RunningTime
	{
		///<summary>
		///Die schon vergangene Zeit.
		///</summary>
		public TimeSpan ElapsedTime;

		///<summary>
		///Die verbleibende Zeit.
		///</summary>
		public TimeSpan RemainedTime;
	}
}
