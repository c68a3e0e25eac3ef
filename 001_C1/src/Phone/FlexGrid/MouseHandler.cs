using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Linq;


#if WINDOWS_PHONE
using Microsoft.Phone.Controls;
#endif

using System.Windows.Threading;
using C1.Util;

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Handles mouse events on behalf of the <see cref="C1FlexGrid"/> control.
    /// </summary>
    internal class MouseHandler
    {
        const int DBLCLICK_TIME = 500;      // double click time
        const int WHEEL_SCROLLLINES = 3;    // scroll wheel constants
        const int WHEEL_DELTA = 120;        // one mouse click
        const int SCROLL_DELAY = 100;       // timeout from auto-scroll
        const int THRESHOLD = 3;            // pixels mouse must move before drag starts
        const int AUTOSIZE_EXTRA = 6;       // extra space for column sizing

        C1FlexGrid _grid;                   // the grid that owns the handler
        HitTestInfo _htDown;                // mouse information when button goes down
        HitTestInfo _htMove;                // mouse information as it moves
        HitTestInfo _htLast;                // last position when drag stopped

        private DispatcherTimer _moveTimer = new DispatcherTimer();
        Timer _tmScroll;                    // timer used to autoscroll 
        Rectangle _rcHighlight;             // rectangle that indicates where row/col will drop if dragged
        Rectangle _rcInsert;                // rectangle that shows where row/col will be inserted after drag
        CellRange _cellResize;              // cell being resized
        CellRange _dragTarget;              // target of drag operation
        Size _szCell;                       // size of cell being resized
        DateTime _dtDown;                   // to distinguish tap from dblClick
        bool _dblClick;                     // true if the pointer was clicked twice
        bool _rowSelState;                  // row selection when drag begins
        bool _hasCursor;                    // whether we have a new cursor or not
        Cursor _cursor;                     // store our cursor
        Point _targetPoint;                 // the destination point for the current fling
        Point _velocity;                    // the last cuptured velocity

        static SolidColorBrush _brHighlight = new SolidColorBrush(Color.FromArgb(0x80, 0xFF, 0xD7, 0x8C));
        static SolidColorBrush _brInsert = new SolidColorBrush(Color.FromArgb(0x80, 0x00, 0x00, 0x00));

        #region Consts
        private const int _INCREMENTS = 20;
        private const double _DECELERATION = 0.8;
        private const int _MOVEINTERVAL = 80;
        #endregion

        int _counter = 0;   // the count-down number of the current fling
        bool _isFlicking = false;   // A flag to indicated whether we are flicking
        bool _canMove = false;  // A flag to indicate whether the grid can move now.
        
        //--------------------------------------------------------------------------
        #region ** ctor and stuff

        // ** ctor
        internal MouseHandler(C1FlexGrid grid)
        {
            _grid = grid;

            // add gesture handlers
            var listener = C1GestureService.GetGestureListener(_grid);

            listener.DragStarted += this.gestureListener_DragStarted;
            listener.DragDelta += this.gestureListener_DragDelta;
            listener.DragCompleted += this.gestureListener_DragCompleted;
            listener.Flick += this.gestureListener_Flick;
            listener.Tap += this.gestureListener_Tap;
            listener.DoubleTap += this.gestureListener_DoubleTap;
    
        }

        private void BeginMoving()
        {
            // a new drag stops a flick that is still running
            _isFlicking = false;
            this.EndMoving();

            _targetPoint = new Point(_grid.ScrollPosition.X, _grid.ScrollPosition.Y);

            // Setup the timer based on the predefined values
            _moveTimer.Interval = new TimeSpan(0, 0, 0, 0, _MOVEINTERVAL);
            _counter = _INCREMENTS;
            _moveTimer.Stop();

            _isFlicking = false;
            _canMove = true;
            _moveTimer.Tick += this._moveTimer_Tick;
            _moveTimer.Start();
        }

        private void EndMoving()
        {
            if (!this._isFlicking)
            {
                this._canMove = false;

                _moveTimer.Tick -= this._moveTimer_Tick;
                _moveTimer.Stop();
                _velocity = new Point();
            }
            
        }

        void _moveTimer_Tick(object sender, EventArgs e)
        {
            if (_canMove)
            {
                if (_velocity.X != 0.0 || _velocity.Y != 0.0)
                {
                    _counter--;
                    if (0 == _counter)
                    {
                        // The flick reach the end
                        _isFlicking = _canMove = false;
                        this.EndMoving();
                    }

                    Point point = _grid.ScrollPosition;
                    Point nextPosition = new Point(point.X + _velocity.X / 30, point.Y + _velocity.Y / 30);

                    this._grid.ScrollPosition = nextPosition;

                    _velocity = new Point(_velocity.X * _DECELERATION, _velocity.Y * _DECELERATION);
                    return;
                }

                this._grid.ScrollPosition = _targetPoint;
            }
        }

        void gestureListener_DragStarted(object sender, C1DragStartedGestureEventArgs e)
        {
            this.BeginMoving();
        }

        void gestureListener_DragDelta(object sender, C1DragDeltaGestureEventArgs e)
        {
            double x = Math.Min(_targetPoint.X + e.HorizontalChange, 0);
            double y = Math.Min(_targetPoint.Y + e.VerticalChange, 0);

            _targetPoint = new Point(x, y);
        }

        void gestureListener_DragCompleted(object sender, C1DragCompletedGestureEventArgs e)
        {
            this.EndMoving();
        }

        void gestureListener_Flick(object sender, C1FlickGestureEventArgs e)
        {
            _isFlicking = true;
            _velocity = e.Direction == Orientation.Horizontal ? new Point(e.HorizontalVelocity, 0) : new Point(0, e.VerticalVelocity);
        }

        void gestureListener_Tap(object sender, C1GestureEventArgs e)
        {
            _htDown = _grid.HitTest(e);

            switch (_htDown.CellType)
            {
                case CellType.Cell:
                case CellType.RowHeader:
                    HandleSelection();
                    break;
            }

            _grid.OnTap(e);
        }

        void gestureListener_DoubleTap(object sender, C1GestureEventArgs e)
        {
            _grid.OnDoubleTap(e);
        }
        /// <summary>
        /// Update grid selection according to the current selection model.
        /// </summary>
        private void HandleSelection()
        {
            int r = Math.Max(_htDown.Row, 0);
            int c = Math.Max(_htDown.Column, 0);

            if (_htDown.Row > -1 && _htDown.Column > -1)
            {
                _grid.Select(r, c);
            }
        }
        #endregion
    }
}
