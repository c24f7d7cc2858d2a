using System;
using System.ComponentModel;
using System.Drawing;
using System.Timers;

namespace TaltaFen.Components
{
	/// <summary>
	/// Dieser Zeitgeber löst in regelmäßigen Intervallen ein Ereignis aus.
	/// </summary>
	[ToolboxBitmap(typeof(Timer))]
	[DefaultProperty("Interval")]
	public sealed partial class Timer : Component
	{
		/// <summary>
		/// System.Timers.Timer raises Elapsed on a thread-pool thread, not on the UI thread.
		/// </summary>
		private System.Timers.Timer tm_Timer				= null;

		private long l_StartTimeTicks						= 0;
		private long l_EndTimeTicks							= 0;
		private long l_PauseTimeTicks						= 0;
		private int i_TicksCount							= 0;
		private int i_MaxTicks								= 0;
		private int i_Interval								= 1000;

		private bool b_Paused								= false;
		private bool b_Enabled								= false;

		private RunningTime rn_Time						= new RunningTime();

		/// <summary>
		/// Dieses Ereignis tritt in dem durch die <see cref="Interval">Interval-Eigenschaft</see> angegebenen Intervall auf.
		/// </summary>
		[Description("Tritt nach einem festgelegten Zeitintervall auf.")]
		public event EventHandler Tick = null;


		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="Timer">Timer-Klasse</see>
		/// </summary>
		public Timer()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="Timer">Timer-Klasse</see> mit einem <see cref="IContainer">Container</see>.
		/// </summary>
		/// <param name="container">Ein <see cref="IContainer">Container</see>, der den Zeitgeber enthält.</param>
		public Timer(IContainer container)
		{
			// The container disposes this component when it is disposed itself. Passing null
			// throws before the inner timer is created.
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Entsorgt alle von einer <see cref="Component">Component-Ressource</see> belegten Ressourcen.
		/// </summary>
		/// <param name="disposing">True, um verwaltete und nicht verwaltete Ressourcen zu entsorgen, false, um nur nicht verwaltete Ressourcen zu entsorgen.</param>
		protected override void Dispose(bool disposing)
		{
			// The inner timer is nulled after disposal, so the tm_Timer != null guards turn Start,
			// Stop, Pause and Resume into no-ops afterwards.
			if (disposing && tm_Timer != null)
			{
				tm_Timer.Dispose();
				tm_Timer = null;
			}
			base.Dispose(disposing);			
		}

		private void InitializeComponent()
		{
			tm_Timer = new System.Timers.Timer(i_Interval);
			tm_Timer.Enabled = false;
			tm_Timer.Elapsed += new ElapsedEventHandler(tm_Timer_Elapsed);			
		}

		/// <summary>
		/// Ruft den Wert der Eigenschaft "Intervall" ab oder legt diesen fest.
		/// </summary>
		[Description("Die Anzahl der Millisekunden zwischen Zeitgeberereignissen.")]
		public int Interval
		{
			get {	return i_Interval;		}
			set
			{
				if (i_Interval != value)
				{
					// Enabled is read before Stop because Stop clears it. Restarting through Start
					// also resets TicksCount to 0.
					bool enabled = Enabled;

					Stop();
					i_Interval = value;
					if (enabled)
					{
						Start();
					}
				}
			}
		}

		/// <summary>
		/// Ruft den Wert der Eigenschaft "MaxTicks" ab oder legt diesen fest.
		/// </summary>
		[Description("Die Anzahl der Ticks-Ereignissen, die Zeitgeber auslösen darf.")]
		public int MaxTicks
		{
			get { return i_MaxTicks;	}
			set
			{
				if (i_MaxTicks != value)
				{
					// Only negative values are rejected; zero is accepted.
					if (value < 0)
					{
						throw new ArgumentException();
					}
					i_MaxTicks = value;					
				}
			}
		}
		
		/// <summary>
		/// Ruft einen Wert ab, der angibt, ob der Zeitgeber unterbrochen ist.
		/// </summary>
		[Browsable(false)]
		public bool Paused
		{
			get {	return b_Paused;		}
		}

		/// <summary>
		/// Ruft den Wert der Eigenschaft "Enabled" ab oder legt diesen fest.
		/// </summary>
		[Description("Gibt an, ob der Zeitgeber für das Auslösen von Ereignissen zu einem bestimmten Intervall aktiviert ist.")]
		public bool Enabled
		{
			get
			{
				return b_Enabled;
			}
			set
			{
				if (value)
				{
					Start();
				}
				else
				{
					Stop();
				}
			}
		}

		/// <summary>
		/// Gibt die Anzahl der, von dem Zeitgeber ausgelösten, Ereignissen.
		/// </summary>
		[Browsable(false)]
		[Description("Gibt die Anzahl der, von dem Zeitgeber ausgelösten, Ereignissen.")]
		public int TicksCount
		{
			get
			{
				return i_TicksCount;
			}
		}

		/// <summary>
		/// Startet den Zeitgeber
		/// </summary>		
		public void Start()
		{
			// Does nothing while already enabled, and that includes a paused timer, because Pause
			// keeps b_Enabled true. Resume must be used to continue after a pause.
			if (!Enabled && tm_Timer != null)
			{
				i_TicksCount            = 0;

				InitializeNewTimeInterval();				

				tm_Timer.Start();				
				b_Enabled = true;
			}
		}

		/// <summary>
		/// Stoppt den Zeitgeber.
		/// </summary>		
		public void Stop()
		{
			if (Enabled && tm_Timer != null)
			{				
				tm_Timer.Stop();
				// Clearing the paused flag here means a later Resume does nothing.
				b_Paused = false;
				b_Enabled = false;
			}
		}

		/// <summary>
		/// Unterbricht den Zeitgeber. Kann Zeitinterval nach dem Aufruf von <see cref="Resume">Resume</see>-Methode fortsetzen.
		/// </summary>
		public void Pause()
		{
			// A second Pause before Resume does nothing, so the first pause's start is kept.
			if (Enabled && !Paused && tm_Timer != null)
			{				
				b_Paused = true;
				tm_Timer.Stop();
				l_PauseTimeTicks = System.DateTime.Now.Ticks;
			}
		}

		/// <summary>
		/// Setzt den unterbrochenen Zeitgeber fort.
		/// </summary>		
		public void Resume()
		{
			if (Paused && tm_Timer != null)
			{
				// The interval is corrected before the timer restarts, so the first Elapsed after
				// resuming uses the remaining time.
				CorrectTimeInterval();
				b_Paused = false;
				tm_Timer.Start();
			}
		}

		private void CorrectTimeInterval()
		{
			// The pause length is in 100 ns ticks. A 2.5 s pause gives 25,000,000, and the start
			// and end marks are shifted by that amount.
			long ticksDiff = System.DateTime.Now.Ticks - l_PauseTimeTicks;
			// Converts ticks to milliseconds with truncation. For example, 15,000,000 ticks
			// becomes 1500 ms.
			int newInterval = (int)(RunningTime.RemainedTime.Ticks / TimeSpan.TicksPerMillisecond);

			// System.Timers.Timer throws on an interval of zero or less, so in that case the
			// previous interval is kept.
			if (newInterval > 0)
			{
				tm_Timer.Interval = newInterval;
			}
			l_StartTimeTicks += ticksDiff;
			l_EndTimeTicks += ticksDiff;
		}

	}
}
