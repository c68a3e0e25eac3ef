using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Collections;
using System.Windows.Controls.Primitives;
using System.Windows.Data;

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Represents a factory of FrameworkElement.
    /// </summary>
    public interface ICellFactory
    {
        /// <summary>
        /// Creates cell with the specified C1FlexGrid, CellType and CellRange.
        /// </summary>
        /// <param name="grid">A C1FlexGrid.</param>
        /// <param name="cellType">A CellType.</param>
        /// <param name="range">A CellRange</param>
        /// <returns>A FrameworkElement.</returns>
        FrameworkElement CreateCell(C1FlexGrid grid, CellType cellType, CellRange range);
        /// <summary>
        /// Creates a cell editor with the specified C1FlexGrid, CellType and CellRange.
        /// </summary>
        /// <param name="grid">A C1FlexGrid.</param>
        /// <param name="cellType">A CellType.</param>
        /// <param name="range">A CellRange.</param>
        /// <returns>A FrameworkElement</returns>
        FrameworkElement CreateCellEditor(C1FlexGrid grid, CellType cellType, CellRange range);
        /// <summary>
        /// Dispose the cell the with the specified C1FlexGrid, CellType and Framework.
        /// </summary>
        /// <param name="grid">a C1FlexGrid.</param>
        /// <param name="cellType">A CellType.</param>
        /// <param name="cell">A Framework.</param>
        void DisposeCell(C1FlexGrid grid, CellType cellType, FrameworkElement cell);
    }
    /// <summary>
    /// Defines an interface with mergeing methods.
    /// </summary>
    public interface IMergeManager
    {
        /// <summary>
        /// Gets a CellRange of merged cell with the C1FlexGrid, CellType and CellRange.
        /// </summary>
        /// <param name="grid">A C1FlexGrid.</param>
        /// <param name="cellType">A CellType.</param>
        /// <param name="range">A CellRange.</param>
        /// <returns>A CellRange.</returns>
        CellRange GetMergedRange(C1FlexGrid grid, CellType cellType, CellRange range);
    }
    /// <summary>
    /// Defines an interface to conversion of edit value.
    /// </summary>
    public interface IEditValueConverter : IValueConverter
    {
        /// <summary>
        /// Gets the ICollection.
        /// </summary>
        ICollection Values { get; }
        /// <summary>
        /// Gets a value whether is eclusive.
        /// </summary>
        bool Exclusive { get; }   
    }
}
