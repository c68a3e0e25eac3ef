using System;
using System.Windows;
using System.Windows.Input;

namespace C1.Phone
{
    /// <summary>
    /// Gives any element a <see cref="C1GestureListener"/> that reports its gestures.
    /// </summary>
    public static class C1GestureService
    {
        /// <summary>
        /// Identifies the attached property that holds an element's <see cref="C1GestureListener"/>
        /// (null until <see cref="GetGestureListener"/> creates one).
        /// </summary>
        public static readonly DependencyProperty GestureListenerProperty =
            DependencyProperty.RegisterAttached("GestureListener", typeof(C1GestureListener), typeof(C1GestureService), null);

        /// <summary>
        /// Gets the gesture listener of an element, creating it on first use.
        /// </summary>
        /// <param name="obj">Element whose gestures are wanted.</param>
        /// <returns>The element's <see cref="C1GestureListener"/>.</returns>
        public static C1GestureListener GetGestureListener(DependencyObject obj)
        {
            var listener = (C1GestureListener)obj.GetValue(GestureListenerProperty);
            if (listener == null)
            {
                listener = new C1GestureListener((UIElement)obj);
                obj.SetValue(GestureListenerProperty, listener);
            }
            return listener;
        }
    }

    /// <summary>
    /// Turns the touch events of one element (tap, double tap and manipulations, including those
    /// that bubble up from its children) into gesture events. The sender of every event is the element.
    /// </summary>
    public class C1GestureListener
    {
        UIElement _element;

        internal C1GestureListener(UIElement element)
        {
            _element = element;
            element.Tap += element_Tap;
            element.DoubleTap += element_DoubleTap;
            element.ManipulationStarted += element_ManipulationStarted;
            element.ManipulationDelta += element_ManipulationDelta;
            element.ManipulationCompleted += element_ManipulationCompleted;
        }

        #region ** events
        /// <summary>
        /// Occurs when the element is tapped.
        /// </summary>
        public event EventHandler<C1GestureEventArgs> Tap;
        /// <summary>
        /// Occurs when the element is tapped twice.
        /// </summary>
        public event EventHandler<C1GestureEventArgs> DoubleTap;
        /// <summary>
        /// Occurs when a finger starts moving on the element.
        /// </summary>
        public event EventHandler<C1DragStartedGestureEventArgs> DragStarted;
        /// <summary>
        /// Occurs each time the finger moves; the change is the move since the previous event.
        /// </summary>
        public event EventHandler<C1DragDeltaGestureEventArgs> DragDelta;
        /// <summary>
        /// Occurs when the finger leaves the element after a drag.
        /// </summary>
        public event EventHandler<C1DragCompletedGestureEventArgs> DragCompleted;
        /// <summary>
        /// Occurs when a drag ends with the finger still moving (before <see cref="DragCompleted"/>).
        /// </summary>
        public event EventHandler<C1FlickGestureEventArgs> Flick;
        #endregion

        #region ** element events
        void element_Tap(object sender, GestureEventArgs e)
        {
            e.Handled |= Raise(Tap, new C1GestureEventArgs(e.GetPosition));
        }
        void element_DoubleTap(object sender, GestureEventArgs e)
        {
            e.Handled |= Raise(DoubleTap, new C1GestureEventArgs(e.GetPosition));
        }
        void element_ManipulationStarted(object sender, ManipulationStartedEventArgs e)
        {
            var args = new C1DragStartedGestureEventArgs();
            args.SetPosition(e.ManipulationContainer, e.ManipulationOrigin);
            e.Handled |= Raise(DragStarted, args);
        }
        void element_ManipulationDelta(object sender, ManipulationDeltaEventArgs e)
        {
            var move = e.DeltaManipulation.Translation;
            var args = new C1DragDeltaGestureEventArgs(move.X, move.Y);
            args.SetPosition(e.ManipulationContainer, e.ManipulationOrigin);
            e.Handled |= Raise(DragDelta, args);
        }
        void element_ManipulationCompleted(object sender, ManipulationCompletedEventArgs e)
        {
            bool handled = false;
            if (e.IsInertial && e.FinalVelocities != null)
            {
                var v = e.FinalVelocities.LinearVelocity;
                var flick = new C1FlickGestureEventArgs(v.X, v.Y);
                flick.SetPosition(e.ManipulationContainer, e.ManipulationOrigin);
                handled = Raise(Flick, flick);
            }
            var args = new C1DragCompletedGestureEventArgs();
            args.SetPosition(e.ManipulationContainer, e.ManipulationOrigin);
            e.Handled |= Raise(DragCompleted, args) | handled;
        }

        // raise a gesture event with the element as sender; returns whether a handler handled it
        bool Raise<T>(EventHandler<T> handler, T args)
            where T : C1GestureEventArgs
        {
            if (handler != null)
            {
                handler(_element, args);
            }
            return args.Handled;
        }
        #endregion
    }
}
