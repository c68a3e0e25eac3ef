using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace C1.Util
{
    /// <summary>
    /// Represents a class which raises an event after a specified interval.
    /// </summary>
    public class Timer
    {
        private Storyboard _sb;
        private bool _enabled;
        private EventHandler _tick;
        /// <summary>
        /// Initializes a new instance of the Timer class.
        /// </summary>
        public Timer()
        {
            _sb = new Storyboard();
            // Each tick is driven by Completed; the storyboard does not repeat by itself.
            _sb.Completed += new EventHandler(_sb_Completed);
        }
        /// <summary>
        /// Gets or sets the time that specifies the time between Tick events.
        /// </summary>
        public TimeSpan Interval
        {
            get { return _sb.Duration.TimeSpan; }
            set { _sb.Duration = new Duration(value); }
        }
        /// <summary>
        /// Gets or sets a value whether the timer is enabled.
        /// </summary>
        public bool IsEnabled
        {
            get { return _enabled; }
            set
            {
                // Setting the same value again does nothing, so Start on a running timer does not
                // restart its interval.
                if (_enabled != value)
                {
                    _enabled = value;
                    if (_enabled)
                    {
                        _sb.Begin();
                    }
                    else
                    {
                        _sb.Stop();
                    }
                }
            }
        }
        /// <summary>
        /// Starts the timer.
        /// </summary>
        public void Start()
        {
            IsEnabled = true;
        }
        /// <summary>
        /// Stops the timer.
        /// </summary>
        public void Stop()
        {
            IsEnabled = false;
        }
        /// <summary>
        /// Occurs when the time interval elapses.
        /// </summary>
        public event EventHandler Tick
        {
            add
            {
                // Lock-free add: it retries until the swap happens against an unchanged delegate
                // list, so a concurrent change is not lost.
                while (true)
                {
                    var tickOld = _tick;
                    var tickNew = (EventHandler)Delegate.Combine(tickOld, value);
                    if (tickOld == System.Threading.Interlocked.CompareExchange(ref _tick, tickNew, tickOld)) break;
                }
            }
            remove
            {
                while (true)
                {
                    var tickOld = _tick;
                    var tickNew = (EventHandler)Delegate.Remove(tickOld, value);
                    if (tickOld == System.Threading.Interlocked.CompareExchange(ref _tick, tickNew, tickOld)) break;
                }
            }
        }
        void _sb_Completed(object sender, EventArgs e)
        {
            // The event is raised before the restart, so a handler that calls Stop prevents the
            // next cycle.
            if (_tick != null)
            {
                _tick(this, e);
            }
            // Restarting only while enabled makes the timer periodic; Stop also halts the
            // storyboard.
            if (_enabled)
            {
                _sb.Begin();
            }
        }
    }
}
