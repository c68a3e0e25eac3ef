// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: the virtual clock the host (or a test) advances.
using System.Collections.Generic;

namespace System.Windows.Threading
{
    /// <summary>Stand-in only: time for timers and storyboards. Nothing uses wall-clock time.</summary>
    public static class HostClock
    {
        static readonly List<KeyValuePair<DateTime, object>> _due = new List<KeyValuePair<DateTime, object>>();
        static DateTime _now = new DateTime(2012, 1, 2, 9, 0, 0);

        public static DateTime Now { get { return _now; } }

        internal static void Schedule(object item, DateTime at)
        {
            Unschedule(item);
            _due.Add(new KeyValuePair<DateTime, object>(at, item));
        }

        internal static void Unschedule(object item) { _due.RemoveAll(p => ReferenceEquals(p.Value, item)); }

        /// <summary>Moves the clock forward, running due timer ticks and storyboard completions in time order (draining the dispatcher queue around each).</summary>
        public static void Advance(TimeSpan span)
        {
            var end = _now + span;
            RunPending();
            while (true)
            {
                int best = -1;
                for (int i = 0; i < _due.Count; i++)
                    if (_due[i].Key <= end && (best < 0 || _due[i].Key < _due[best].Key)) best = i;
                if (best < 0) break;
                var p = _due[best];
                _due.RemoveAt(best);
                if (p.Key > _now) _now = p.Key;
                var t = p.Value as DispatcherTimer;
                if (t != null) t.Fire();
                else ((Action)p.Value)();
                RunPending();
            }
            _now = end;
            RunPending();
        }

        /// <summary>Runs an action when the clock reaches at (storyboards).</summary>
        internal static void At(DateTime at, Action action) { _due.Add(new KeyValuePair<DateTime, object>(at, action)); }

        internal static void Cancel(Action action) { _due.RemoveAll(p => ReferenceEquals(p.Value, action)); }

        /// <summary>Drains Dispatcher.BeginInvoke work, then lays out the root visual.</summary>
        public static void RunPending()
        {
            Dispatcher.Current.Drain();
            var app = Application.Current;
            if (app != null && app.RootVisual != null)
            {
                app.RootVisual.UpdateLayout();
                Dispatcher.Current.Drain();
            }
        }
    }
}
