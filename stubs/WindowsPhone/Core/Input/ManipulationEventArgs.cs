// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: manipulation event arguments.
namespace System.Windows.Input
{
    public sealed partial class ManipulationDelta
    {
        public Point Translation { get; internal set; }
        public Point Scale { get; internal set; }
    }

    public sealed partial class ManipulationVelocities
    {
        public Point LinearVelocity { get; internal set; }
        public Point ExpansionVelocity { get; internal set; }
    }

    public sealed partial class ManipulationStartedEventArgs : RoutedEventArgs
    {
        public UIElement ManipulationContainer { get; internal set; }
        public Point ManipulationOrigin { get; internal set; }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }
        /// <summary>
        /// Does nothing in this stub, while in Silverlight it ends the manipulation at once.
        /// HostInput still raises the remaining delta and completed events.
        /// </summary>
        public void Complete() { }
    }

    public sealed partial class ManipulationDeltaEventArgs : RoutedEventArgs
    {
        public UIElement ManipulationContainer { get; internal set; }
        public Point ManipulationOrigin { get; internal set; }
        public ManipulationDelta DeltaManipulation { get; internal set; }
        public ManipulationDelta CumulativeManipulation { get; internal set; }
        public ManipulationVelocities Velocities { get; internal set; }
        public bool IsInertial { get; internal set; }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }
        /// <summary>
        /// Empty here as well, so calling it does not stop the deltas that follow.
        /// </summary>
        public void Complete() { }
    }

    public sealed partial class ManipulationCompletedEventArgs : RoutedEventArgs
    {
        public UIElement ManipulationContainer { get; internal set; }
        public Point ManipulationOrigin { get; internal set; }
        public ManipulationDelta TotalManipulation { get; internal set; }
        public ManipulationVelocities FinalVelocities { get; internal set; }
        public bool IsInertial { get; internal set; }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }
    }
}
