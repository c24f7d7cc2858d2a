/*
 * Runs the timer for five 300 ms ticks, prints the elapsed and remaining time on each tick, and
 * pauses it for one second shortly after the second tick. The Tick handler runs on a thread-pool
 * thread and signals the main thread through the event at the fifth tick.
 */
using System;
using System.Threading;
using TaltaFen.Components;

namespace TaltaFen.Components.Beispiel
{
	/// <summary>
	/// Zeigt den Zeitgeber: fünf Ticks im Abstand von 300 ms, nach dem zweiten Tick eine Pause von einer Sekunde.
	/// </summary>
	internal static class Program
	{
		private static void Main()
		{
			ManualResetEvent ende = new ManualResetEvent(false);
			Timer timer = new Timer();
			timer.Interval = 300;
			timer.MaxTicks = 5;
			timer.Tick += delegate
			{
				RunningTime zeit = timer.RunningTime;
				Console.WriteLine("Tick {0}: vergangen {1} ms, verbleibend {2} ms",
					timer.TicksCount, (int)zeit.ElapsedTime.TotalMilliseconds, (int)zeit.RemainedTime.TotalMilliseconds);
				if (timer.TicksCount == timer.MaxTicks)
				{
					ende.Set();
				}
			};
			timer.Start();
			while (timer.TicksCount < 2)
			{
				Thread.Sleep(10);
			}
			Thread.Sleep(100);
			timer.Pause();
			Console.WriteLine("Pause nach {0} Ticks, verbleibend {1} ms", timer.TicksCount, (int)timer.RunningTime.RemainedTime.TotalMilliseconds);
			Thread.Sleep(1000);
			timer.Resume();
			Console.WriteLine("Fortgesetzt");
			ende.WaitOne();
			// Tick is raised before Stop runs for the last tick, so this wait lets Enabled become
			// false before it is printed.
			Thread.Sleep(500);
			Console.WriteLine("Ende: {0} Ticks, Enabled = {1}", timer.TicksCount, timer.Enabled);
		}
	}
}
