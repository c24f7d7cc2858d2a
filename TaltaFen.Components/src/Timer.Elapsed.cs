using System;
using System.ComponentModel;
using System.Timers;

namespace TaltaFen.Components
{
	public sealed partial class Timer
	{
		/// <summary>
		/// Gibt die vergangene und die verbleibende Zeit des aktuellen Intervalls an; während einer Pause zum Zeitpunkt der Unterbrechung.
		/// </summary>
		[Browsable(false)]
		public RunningTime RunningTime
		{
			get
			{
				long now = b_Paused ? l_PauseTimeTicks : DateTime.Now.Ticks;
				rn_Time.ElapsedTime = new TimeSpan(now - l_StartTimeTicks);
				rn_Time.RemainedTime = new TimeSpan(l_EndTimeTicks - now);
				return rn_Time;
			}
		}

		/// <summary>
		/// Marks the start and end of a new interval and gives the inner timer the full Interval again,
		/// after a shortened one that Resume set.
		/// </summary>
		private void InitializeNewTimeInterval()
		{
			l_StartTimeTicks = DateTime.Now.Ticks;
			l_EndTimeTicks = l_StartTimeTicks + i_Interval * TimeSpan.TicksPerMillisecond;
			if (tm_Timer.Interval != i_Interval)
			{
				tm_Timer.Interval = i_Interval;
			}
		}

		private void tm_Timer_Elapsed(object sender, ElapsedEventArgs e)
		{
			// An Elapsed already queued when the timer was stopped or paused is dropped.
			if (!b_Enabled || b_Paused)
			{
				return;
			}
			i_TicksCount++;
			if (Tick != null)
			{
				Tick(this, EventArgs.Empty);
			}
			if (i_MaxTicks > 0 && i_TicksCount >= i_MaxTicks)
			{
				Stop();
				return;
			}
			InitializeNewTimeInterval();
		}
	}
}
