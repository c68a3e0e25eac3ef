using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
#if WINDOWS_PHONE
using Microsoft.Phone.Controls;
#endif

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Retrieves information such as row, column and <see cref="CellType"/> about a point 
    /// in a <see cref="C1FlexGrid"/> object.
    /// </summary>
    public class HitTestInfo
    {
        C1FlexGrid _grid;
        C1GestureEventArgs _me;
        GridPanel _panel;
        Point _pt;
        int _row, _col;

        //--------------------------------------------------------------------------
        #region ** ctors
        internal HitTestInfo(C1FlexGrid grid, GridPanel panel, C1GestureEventArgs e, Point point)
        {
            _grid = grid;
            _panel = panel;
            _me = e;
            _row = _col = -1;

            // get panel under the point    
            if (_panel == null)
            {
                var pt = this.EnsurePointForLandscape(e.GetPosition(null)) ;
                var ee = VisualTreeHelper.FindElementsInHostCoordinates(pt, _grid);
                foreach (var element in ee)
                {
                    _panel = element as GridPanel;
                    if (_panel != null)
                    {
                        break;
                    }
                }
            }

            // get grid coordinates
            if (_panel != null)
            {
                // ** support custom positions
                _pt = point;             
                _pt = e != null ? C1.Util.Util.GetPosition(e, _panel) : point;

                // get cell under point
                double left = _panel.Columns.GetFrozenSize();
                double top = _panel.Rows.GetFrozenSize();
                Point pos = _pt;
                Point scroll = _panel.ScrollPosition;
                if (pos.X < 0 || pos.X > left) pos.X -= scroll.X;
                if (pos.Y < 0 || pos.Y > top) pos.Y -= scroll.Y;
                _row = _panel.Rows.GetItemAt(pos.Y);
                _col = _panel.Columns.GetItemAt(pos.X);
            }
        }

        private Point EnsurePointForLandscape(Point pt)
        {
            var app = System.Windows.Application.Current;
            var pf = app.RootVisual as PhoneApplicationFrame;
            
            if (pf != null && pf.Orientation == PageOrientation.LandscapeLeft)
            {
                var transform = new RotateTransform { Angle = 90.0, CenterX = 0, CenterY = 0 };
                var transformedPoint = transform.Transform(pt);
                transformedPoint.X = transformedPoint.X + 480.0;

                return transformedPoint;
            }
            else if (pf != null && pf.Orientation == PageOrientation.LandscapeRight)
            {
                var transform = new RotateTransform { Angle = -90.0, CenterX = 480.0, CenterY = 0 };
                var transformedPoint = transform.Transform(pt);
                transformedPoint.X = transformedPoint.X - 480.0;

                return transformedPoint;
            }
            else
            {
                return pt;
            }
        }
        #endregion

        //--------------------------------------------------------------------------
        #region ** public members

        /// <summary>
        /// Gets the <see cref="CellType"/> that corresponds to the point.
        /// </summary>
        public CellType CellType
        {
            get { return _panel == null ? CellType.None : _panel.CellType; }
        }
        /// <summary>
        /// Gets the <see cref="GridPanel"/> that corresponds to the point.
        /// </summary>
        public GridPanel Panel
        {
            get { return _panel; }
        }
        /// <summary>
        /// Gets the coordinates of the point within the grid.
        /// </summary>
        public Point Point
        {
            get { return _pt; }
        }
        /// <summary>
        /// Gets the row index of the cell that corresponds to the point.
        /// </summary>
        public int Row
        {
            get { return _row; }
        }
        /// <summary>
        /// Gets the column index of the cell that corresponds to the point.
        /// </summary>
        public int Column
        {
            get { return _col; }
        }
        /// <summary>
        /// Gets the <see cref="CellRange"/> that corresponds to the point.
        /// </summary>
        public CellRange CellRange
        {
            get { return new CellRange(_row, _col); }
        }
        /// <summary>
        /// Gets the coordinates of the cell that corresponds to the point.
        /// </summary>
        public Rect Rect
        {
            get
            {
                return _panel == null || _row < 0 || _col < 0
                    ? Rect.Empty
                    : _panel.GetCellRect(_row, _col);
            }
        }

        /// <summary>
        /// Gets the <see cref="C1GestureEventArgs"/> object that created the <see cref="HitTestInfo"/>.
        /// </summary>
        public C1GestureEventArgs GestureEventArgs
        {
            get { return _me; }
        }
        #endregion
    }
}
