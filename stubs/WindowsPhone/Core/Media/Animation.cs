// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Storyboard and animations (completion on the virtual clock, final values only).
using System.Windows.Threading;

namespace System.Windows.Media.Animation
{
    public enum FillBehavior { HoldEnd, Stop }
    public enum ClockState { Active, Filling, Stopped }
    public enum EasingMode { EaseOut, EaseIn, EaseInOut }

    public partial struct RepeatBehavior
    {
        public RepeatBehavior(double count) { Count = count; HasCount = true; }
        public double Count { get; private set; }
        public bool HasCount { get; private set; }
        public static RepeatBehavior Forever { get { return new RepeatBehavior(); } }
    }

    public abstract partial class Timeline : DependencyObject
    {
        public Duration Duration { get; set; }
        public TimeSpan? BeginTime { get; set; }
        public bool AutoReverse { get; set; }
        public RepeatBehavior RepeatBehavior { get; set; }
        public FillBehavior FillBehavior { get; set; }
        public double SpeedRatio { get; set; }
        public event EventHandler Completed;

        internal void RaiseCompleted() { var h = Completed; if (h != null) h(this, EventArgs.Empty); }

        /// <summary>Time from Begin to the end of this timeline.</summary>
        internal virtual TimeSpan Length
        {
            get { return (BeginTime ?? TimeSpan.Zero) + (Duration.HasTimeSpan ? Duration.TimeSpan : TimeSpan.FromSeconds(1)); }
        }

        /// <summary>Sets the animated property to its final value.</summary>
        internal virtual void ApplyFinal(DependencyObject fallbackTarget) { }
    }

    public sealed partial class TimelineCollection : PresentationFrameworkCollection<Timeline> { }

    public sealed partial class Storyboard : Timeline
    {
        public static readonly DependencyProperty TargetNameProperty = DependencyProperty.RegisterAttached("TargetName", typeof(string), typeof(Storyboard), null);
        public static readonly DependencyProperty TargetPropertyProperty = DependencyProperty.RegisterAttached("TargetProperty", typeof(PropertyPath), typeof(Storyboard), null);
        static readonly DependencyProperty TargetProperty = DependencyProperty.RegisterAttached("Target", typeof(DependencyObject), typeof(Storyboard), null);

        public Storyboard() { Children = new TimelineCollection(); }
        public TimelineCollection Children { get; private set; }

        public static void SetTarget(Timeline timeline, DependencyObject target) { timeline.SetValue(TargetProperty, target); }
        internal static DependencyObject GetTarget(Timeline timeline) { return (DependencyObject)timeline.GetValue(TargetProperty); }
        public static void SetTargetName(Timeline element, string name) { element.SetValue(TargetNameProperty, name); }
        public static string GetTargetName(Timeline element) { return (string)element.GetValue(TargetNameProperty); }
        public static void SetTargetProperty(Timeline element, PropertyPath path) { element.SetValue(TargetPropertyProperty, path); }
        public static PropertyPath GetTargetProperty(Timeline element) { return (PropertyPath)element.GetValue(TargetPropertyProperty); }

        Action _pending;
        ClockState _state = ClockState.Stopped;

        internal override TimeSpan Length
        {
            get
            {
                if (Duration.HasTimeSpan) return (BeginTime ?? TimeSpan.Zero) + Duration.TimeSpan;
                var max = TimeSpan.Zero;
                foreach (var c in Children) if (c.Length > max) max = c.Length;
                return (BeginTime ?? TimeSpan.Zero) + max;
            }
        }

        internal override void ApplyFinal(DependencyObject fallbackTarget)
        {
            var t = GetTarget(this) ?? fallbackTarget;
            foreach (var c in Children) c.ApplyFinal(t);
        }

        /// <summary>Completes on the virtual clock after the longest child; the animated values jump to their final values then.</summary>
        public void Begin()
        {
            Stop();
            _state = ClockState.Active;
            _pending = () =>
            {
                _pending = null;
                _state = ClockState.Filling;
                ApplyFinal(null);
                RaiseCompleted();
            };
            HostClock.At(HostClock.Now + Length, _pending);
        }

        public void Stop()
        {
            if (_pending != null) HostClock.Cancel(_pending);
            _pending = null;
            _state = ClockState.Stopped;
        }

        public void Pause() { }
        public void Resume() { }
        public void SkipToFill() { if (_pending != null) { HostClock.Cancel(_pending); _pending(); } }
        public ClockState GetCurrentState() { return _state; }
    }

    public partial class DoubleAnimation : Timeline
    {
        public double? From { get; set; }
        public double? To { get; set; }
        public double? By { get; set; }
        public IEasingFunction EasingFunction { get; set; }

        internal override void ApplyFinal(DependencyObject fallbackTarget)
        {
            if (To == null) return;
            var target = Storyboard.GetTarget(this) ?? fallbackTarget;
            var path = Storyboard.GetTargetProperty(this);
            if (target == null || path == null || string.IsNullOrEmpty(path.Path)) return;
            // "(UIElement.RenderTransform).(TranslateTransform.X)" or "Opacity": walk all but the last step by CLR property
            var steps = path.Path.Split(new[] { ")." }, StringSplitOptions.None);
            object o = target;
            for (int i = 0; i < steps.Length && o != null; i++)
            {
                string s = steps[i].Trim('(', ')');
                string name = s.Substring(s.LastIndexOf('.') + 1);
                var pi = o.GetType().GetProperty(name);
                if (pi == null) return;
                if (i == steps.Length - 1) pi.SetValue(o, To.Value, null);
                else o = pi.GetValue(o, null);
            }
        }
    }

    public partial class ColorAnimation : Timeline
    {
        public Color? From { get; set; }
        public Color? To { get; set; }
        public Color? By { get; set; }
    }

    public partial interface IEasingFunction
    {
        double Ease(double normalizedTime);
    }

    public abstract partial class EasingFunctionBase : DependencyObject, IEasingFunction
    {
        public EasingMode EasingMode { get; set; }
        public double Ease(double normalizedTime) { return normalizedTime; }
    }

    public partial class ExponentialEase : EasingFunctionBase
    {
        public double Exponent { get; set; }
    }

    public partial class QuadraticEase : EasingFunctionBase { }
    public partial class CubicEase : EasingFunctionBase { }
}
