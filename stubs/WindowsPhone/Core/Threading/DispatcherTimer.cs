// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: DispatcherTimer on the host's virtual clock.
namespace System.Windows.Threading
{
    public partial class DispatcherTimer
    {
        public TimeSpan Interval { get; set; }
        public bool IsEnabled { get; private set; }
        public event EventHandler Tick;

        public void Start()
        {
            IsEnabled = true;
            HostClock.Schedule(this, HostClock.Now + Period);
        }

        /// <summary>Interval, or one 16 ms frame when it is zero.</summary>
        TimeSpan Period { get { return Interval > TimeSpan.Zero ? Interval : TimeSpan.FromMilliseconds(16); } }

        public void Stop()
        {
            IsEnabled = false;
            HostClock.Unschedule(this);
        }

        internal void Fire()
        {
            HostClock.Schedule(this, HostClock.Now + Period);
            var h = Tick;
            if (h != null) h(this, EventArgs.Empty);
        }
    }
}
