/*
 * Tests the timer against real time: stopping at MaxTicks, holding its state during a pause,
 * resuming with the rest of the interval, restarting on an interval change and rejecting a
 * negative MaxTicks. WaitFor polls a condition every 5 ms until it holds or the limit passes.
 */
using System;
using System.Diagnostics;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TaltaFen.Components.Tests
{
	public class TimerTests
	{
		private static bool WaitFor(Func<bool> condition, int milliseconds)
		{
			Stopwatch watch = Stopwatch.StartNew();
			while (!condition() && watch.ElapsedMilliseconds < milliseconds)
			{
				Thread.Sleep(5);
			}
			// The last check still counts a condition that became true just as the limit ran out.
			return condition();
		}

		[Fact]
		public void TicksAndStopsAtMaxTicks()
		{
			using (Timer timer = new Timer())
			{
				int ticks = 0;
				timer.Interval = 50;
				timer.MaxTicks = 3;
				timer.Tick += delegate { Interlocked.Increment(ref ticks); };
				timer.Start();
				Assert.True(WaitFor(() => !timer.Enabled, 3000));
				// The extra wait shows that no Elapsed queued before Stop adds a fourth tick.
				Thread.Sleep(200);
				Assert.Equal(3, timer.TicksCount);
				Assert.Equal(3, ticks);
			}
		}

		[Fact]
		public void PauseHoldsTicksAndTimeAndResumeGoesOnWithTheRest()
		{
			using (Timer timer = new Timer())
			{
				Stopwatch sinceResume = new Stopwatch();
				long firstTick = -1;
				timer.Interval = 1500;
				timer.Tick += delegate { if (firstTick < 0) firstTick = sinceResume.ElapsedMilliseconds; };
				timer.Start();
				Thread.Sleep(1000);
				timer.Pause();
				RunningTime paused = timer.RunningTime;
				Thread.Sleep(1000);
				Assert.Equal(0, timer.TicksCount);
				// While paused, RunningTime is measured from the pause moment, so both values stay
				// equal as time passes.
				Assert.Equal(paused.RemainedTime, timer.RunningTime.RemainedTime);
				Assert.Equal(paused.ElapsedTime, timer.RunningTime.ElapsedTime);

				sinceResume.Start();
				timer.Resume();
				// TicksCount goes up before Tick is raised, so the wait is for the handler itself.
				Assert.True(WaitFor(() => Interlocked.Read(ref firstTick) >= 0, 3000));
				// The rest of the interval is about 500 ms, far less than the full 1500.
				Assert.InRange(firstTick, 250, 1200);
			}
		}

		[Fact]
		public void ChangingIntervalRestartsARunningTimer()
		{
			using (Timer timer = new Timer())
			{
				timer.Interval = 100;
				timer.Start();
				Assert.True(WaitFor(() => timer.TicksCount >= 1, 3000));
				timer.Interval = 2000;
				Assert.True(timer.Enabled);
				Assert.Equal(0, timer.TicksCount);
				// Start marked a new 2000 ms interval, and the range allows for the delay since
				// then.
				Assert.InRange(timer.RunningTime.RemainedTime.TotalMilliseconds, 1700, 2000);
				Thread.Sleep(500);
				// With the old 100 ms interval, the timer would have ticked several times by now.
				Assert.Equal(0, timer.TicksCount);
			}
		}

		[Fact]
		public void MaxTicksRejectsANegativeValue()
		{
			using (Timer timer = new Timer())
			{
				Assert.Throws<ArgumentException>(() => timer.MaxTicks = -1);
				Assert.Equal(0, timer.MaxTicks);
			}
		}
	}
}
