using System;

namespace Brivelin.PrilaZo
{
    [System.Security.SuppressUnmanagedCodeSecurity]
    public sealed class StopWatch
    {
        /// <summary>
        /// Gets the frequency of the timer as the number of ticks per second. This field is read-only.
        /// </summary>
        public static readonly long Frequency;

        public static readonly bool IsHighResolution;

        /// <summary>
        /// Factor converting raw timer ticks to <see cref="TimeSpan"/> ticks.
        /// </summary>
        private static readonly double s_tickFrequency;

        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        static extern bool QueryPerformanceFrequency(out long value);

        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        static extern bool QueryPerformanceCounter(out long value);

        // Internal variables

        /// <summary>
        /// Tracks how many ticks have passed while the stopwatch was running.
        /// </summary>
        private long ticks;

        /// <summary>
        /// Is the stopwatch logging ticks?
        /// </summary>
        private bool isRunning;

        /// <summary>
        /// Timestamp.
        /// </summary>
        private long startTicks;


        // Static ctor
        static StopWatch()
        {
            // Frequency is written directly by the out parameter when the call succeeds.
            if ( ! QueryPerformanceFrequency(out Frequency) )
            {
                // System doesn't have a high resolution hardware timer.
                IsHighResolution = false;

                // System.DateTime.UtcNow has resolution of 10000000 ticks per second
                Frequency = TimeSpan.TicksPerSecond;   // 10000000L;

                // Without a hardware counter timestamps already come from DateTime ticks, so no
                // scaling is needed.
                s_tickFrequency = 1.0;
            }
            else
            {
                IsHighResolution    = true;
                // Scale factor from counter ticks to TimeSpan ticks, e.g. a frequency of 3,579,545
                // gives 10,000,000 / 3,579,545 ≈ 2.7937.
                s_tickFrequency = (double)TimeSpan.TicksPerSecond;
                s_tickFrequency /= (double)Frequency;
            }
        }


        /// <summary>
        /// Ctor.
        /// </summary>
        public StopWatch()
        {
            Reset();
        }

        /// <summary>
        /// Converts instance ticks to timespan ticks
        /// </summary>
        /// <returns>Timespan converted ticks</returns>
        private long GetElapsedDateTimeTicks()
        {
            long rawTicks = GetRawElapsedTicks();
            if ( IsHighResolution )
            {
                // Scaling goes through double, so very long raw counts lose low-order precision.
                return ( (long)( ( (double)rawTicks ) * s_tickFrequency ) );
            }
            return rawTicks;
        }

        /// <summary>
        /// Obtains the time elapsed since this stop watch was started
        /// </summary>
        /// <returns>ticks elapsed since this instance was started</returns>
        private long GetRawElapsedTicks()
        {
            long timeElapsed = this.ticks;

            if ( this.isRunning )
            {
                // While running, the time since the last Start is added to the time already
                // accumulated.
                long currentTimestamp = GetTimestamp() - this.startTicks;
                timeElapsed += currentTimestamp;
            }
            return timeElapsed;
        }


        //+----------------------------------------------------------------------------
        //
        //  Member:     GetTimestamp, public static
        //
        //  Synopsis:   Gets the current timestamp in rather implementation-specific
        //              units.  These units are the same as used by all members of
        //              this class other than Elapsed*, though non-QPC implementations
        //              will use DateTime ticks rather than QPC ticks.
        //
        //-----------------------------------------------------------------------------
        public static long GetTimestamp()
        {
            if ( IsHighResolution )
            {
                long value = 0;

                // Sleep to force a context switch

                System.Threading.Thread.Sleep(0);
                // The counter call's return value is not checked; value stays 0 if it fails.
                QueryPerformanceCounter(out value);
                return value;
            }

            return DateTime.UtcNow.Ticks;
        }


        //+----------------------------------------------------------------------------
        //
        //  Member:     Reset, public
        //
        //  Synopsis:   Resets the stopwatch's elapsed time and state.  If the
        //              stopwatch was running it will stop.
        //
        //-----------------------------------------------------------------------------
        public void Reset()
        {
            this.ticks = 0;
            this.isRunning = false;
            this.startTicks = 0;
        }

        /// <summary>
        /// Starts timing until Stop() is called.
        /// </summary>
        public void Start()
        {
            // Starting again while running keeps the original start point.
            if ( !this.isRunning )
            {
                this.startTicks = GetTimestamp();
                this.isRunning = true;
            }
        }

        /// <summary>
        /// Creates a new StopWatch and starts it.
        /// </summary>
        public static StopWatch StartNew()
        {
            StopWatch sw = new StopWatch();
            sw.Start();
            return sw;
        }

        /// <summary>
        /// Stops timing, adds to total.
        /// </summary>
        public void Stop()
        {
            // Stopping a stopped watch leaves the total unchanged.
            if ( this.isRunning )
            {
                long currentTimestamp = GetTimestamp() - this.startTicks;
                this.ticks += currentTimestamp;
                this.isRunning = false;
            }
        }

        /// <summary>
        /// Gets the total elapsed time measured by the current instance.
        /// </summary>
        public TimeSpan Elapsed
        {
            get { return new TimeSpan( GetElapsedDateTimeTicks() ); }
        }

        /// <summary>
        /// Gets the total elapsed time measured by the current instance, in milliseconds.
        /// </summary>
        public long ElapsedMilliseconds
        {
            // Truncates, e.g. 25,000 TimeSpan ticks gives 2 ms.
            get { return GetElapsedDateTimeTicks() / TimeSpan.TicksPerMillisecond; }
        }

        /// <summary>
        /// Gets the elapsed time in raw platform specific ticks (not converted to 100s of nanoseconds)
        /// </summary>
        public long ElapsedTicks
        {
            // These are raw counter ticks; divide by Frequency for seconds.
            get { return GetRawElapsedTicks(); }
        }

        /// <summary>
        /// Gets whether the Stopwatch timer is running.
        /// </summary>
        public bool IsRunning
        {
            get { return this.isRunning; }
        }
    }
}
