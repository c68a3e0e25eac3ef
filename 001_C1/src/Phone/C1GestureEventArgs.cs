using System;
using System.Windows;
using System.Windows.Controls;

namespace C1.Phone
{
    /// <summary>
    /// Provides data for the events of a <see cref="C1GestureListener"/>.
    /// </summary>
    public class C1GestureEventArgs : EventArgs
    {
        Func<UIElement, Point> _getPosition;

        internal C1GestureEventArgs()
        {
        }
        internal C1GestureEventArgs(Func<UIElement, Point> getPosition)
        {
            _getPosition = getPosition;
        }
        // the position is a point of the container's coordinates
        internal void SetPosition(UIElement container, Point origin)
        {
            _getPosition = relativeTo => container == null ? origin : container.TransformToVisual(relativeTo).Transform(origin);
        }

        /// <summary>
        /// Gets the position of the touch relative to an element (to the screen when null).
        /// </summary>
        public Point GetPosition(UIElement relativeTo)
        {
            return _getPosition != null ? _getPosition(relativeTo) : new Point();
        }
        /// <summary>
        /// Gets or sets whether the gesture was handled; a handled gesture goes no further up
        /// the element tree.
        /// </summary>
        public bool Handled { get; set; }
    }

    /// <summary>
    /// Provides data for <see cref="C1GestureListener.DragStarted"/>.
    /// </summary>
    public class C1DragStartedGestureEventArgs : C1GestureEventArgs
    {
        internal C1DragStartedGestureEventArgs()
        {
        }
    }

    /// <summary>
    /// Provides data for <see cref="C1GestureListener.DragDelta"/>.
    /// </summary>
    public class C1DragDeltaGestureEventArgs : C1GestureEventArgs
    {
        internal C1DragDeltaGestureEventArgs(double horizontalChange, double verticalChange)
        {
            HorizontalChange = horizontalChange;
            VerticalChange = verticalChange;
        }
        /// <summary>
        /// Gets the horizontal move since the previous drag event.
        /// </summary>
        public double HorizontalChange { get; private set; }
        /// <summary>
        /// Gets the vertical move since the previous drag event.
        /// </summary>
        public double VerticalChange { get; private set; }
    }

    /// <summary>
    /// Provides data for <see cref="C1GestureListener.DragCompleted"/>.
    /// </summary>
    public class C1DragCompletedGestureEventArgs : C1GestureEventArgs
    {
        internal C1DragCompletedGestureEventArgs()
        {
        }
    }

    /// <summary>
    /// Provides data for <see cref="C1GestureListener.Flick"/>.
    /// </summary>
    public class C1FlickGestureEventArgs : C1GestureEventArgs
    {
        internal C1FlickGestureEventArgs(double horizontalVelocity, double verticalVelocity)
        {
            HorizontalVelocity = horizontalVelocity;
            VerticalVelocity = verticalVelocity;
        }
        /// <summary>
        /// Gets the main direction of the flick.
        /// </summary>
        public Orientation Direction
        {
            get { return Math.Abs(HorizontalVelocity) > Math.Abs(VerticalVelocity) ? Orientation.Horizontal : Orientation.Vertical; }
        }
        /// <summary>
        /// Gets the horizontal speed of the flick, in pixels per second.
        /// </summary>
        public double HorizontalVelocity { get; private set; }
        /// <summary>
        /// Gets the vertical speed of the flick, in pixels per second.
        /// </summary>
        public double VerticalVelocity { get; private set; }
    }
}
