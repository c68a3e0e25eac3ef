// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Storyboard (completion on the virtual clock).
using System.Windows.Threading;

namespace System.Windows.Media.Animation
{
    public abstract partial class Timeline : DependencyObject
    {
        public Duration Duration { get; set; }
        public event EventHandler Completed;

        internal void RaiseCompleted() { var h = Completed; if (h != null) h(this, EventArgs.Empty); }
    }

    public sealed partial class Storyboard : Timeline
    {
        Action _pending;

        /// <summary>Completes on the virtual clock after its Duration.</summary>
        public void Begin()
        {
            Stop();
            _pending = () =>
            {
                _pending = null;
                RaiseCompleted();
            };
            HostClock.At(HostClock.Now + (Duration.HasTimeSpan ? Duration.TimeSpan : TimeSpan.Zero), _pending);
        }

        public void Stop()
        {
            if (_pending != null) HostClock.Cancel(_pending);
            _pending = null;
        }
    }
}
