/*
 * Tests cell editing on a C1FlexGrid shown on the shared phone screen, bound to two fresh products
 * or filled with unbound rows. Each test drives the grid with HostInput taps, keys and typing, or
 * with StartEditing and FinishEditing. It then checks the active editor, the bound item, the
 * grid's cells and the order of the edit events. HostClock.RunPending runs deferred work so an
 * editor opened by input exists before the asserts. Tap turns a row and column into screen points
 * from the cell sizes in the class comment.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using C1.Phone.FlexGrid;
using Microsoft.Phone.Shell;
using Xunit;

namespace C1.Tests
{
    // Editing: the editor opens on a double tap, F2 or typing, commits on Enter, cancels on Back.
    // Cells are 100x40 below a 40 high header row and right of a 24 wide header column.
    [Collection("phone")]
    public class EditingTests
    {
        /// <summary>
        /// Only Name raises PropertyChanged. The tests read the columns as Name 0, Quantity 1,
        /// InStock 2 and Code 3.
        /// </summary>
        public class Product : INotifyPropertyChanged
        {
            string _name;
            public string Name { get { return _name; } set { _name = value; Changed("Name"); } }
            public int Quantity { get; set; }
            public bool InStock { get; set; }
            public string Code { get { return "P-" + _name; } }
            public event PropertyChangedEventHandler PropertyChanged;
            void Changed(string name) { if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs(name)); }
        }

        public EditingTests()
        {
            // Set per test so typed numbers and aggregate values convert the same way on any
            // machine.
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
        }

        static ObservableCollection<Product> Products()
        {
            // Apples is row 0; Bread is row 1 with Quantity 3 and InStock true, the values the
            // cancel tests expect to survive.
            return new ObservableCollection<Product>
            {
                new Product { Name = "Apples", Quantity = 12 },
                new Product { Name = "Bread", Quantity = 3, InStock = true },
            };
        }

        static C1FlexGrid Grid(object items)
        {
            // Show places the grid on the phone page at 480x800 and returns the same grid, so
            // tests can keep handlers on it.
            return PhoneCollection.Show(new C1FlexGrid { ItemsSource = (System.Collections.IEnumerable)items }, 480, 800);
        }

        static void Tap(int row, int col, int dy = 0)
        {
            // Hits the cell's centre: Tap(1, 0) gives x = 24 + 0 + 50 = 74 and y = 40 + 40 + 20 =
            // 100. With dy 18, row 0 is hit at y 78, inside its 40..80 band but off centre.
            HostInput.Tap(PhoneCollection.Screen, 24 + 100 * col + 50, 40 + 40 * row + 20 + dy);
            HostClock.RunPending();
        }

        static TextBox EditorTextBox()
        {
            // The editor is found through focus, so this gives null once focus has gone back to
            // the grid.
            return FocusManager.GetFocusedElement() as TextBox;
        }

        [Fact]
        public void DoubleTapTypeAndEnterCommitTheValueToTheItem()
        {
            var items = Products();
            var grid = Grid(items);
            var events = new List<string>();
            grid.BeginningEdit += (s, e) => events.Add("BeginningEdit");
            grid.PrepareCellForEdit += (s, e) => events.Add("PrepareCellForEdit");
            grid.CellEditEnding += (s, e) => events.Add("CellEditEnding");
            grid.CellEditEnded += (s, e) => events.Add("CellEditEnded");
            grid.RowEditEnding += (s, e) => events.Add("RowEditEnding");
            grid.RowEditEnded += (s, e) => events.Add("RowEditEnded");
            string changed = null;
            items[0].PropertyChanged += (s, e) => changed = e.PropertyName;

            // (74, 60) is the centre of row 0, column 0, the Name of Apples.
            HostInput.DoubleTap(PhoneCollection.Screen, 24 + 50, 40 + 20);
            HostClock.RunPending();
            Assert.NotNull(grid.ActiveEditor);
            Assert.Equal("Apples", EditorTextBox().Text);
            HostInput.Type("Pears");
            HostInput.Key(Key.Enter);
            HostClock.RunPending();

            Assert.Null(grid.ActiveEditor);
            Assert.Equal("Pears", items[0].Name);
            Assert.Equal("Name", changed);
            // The shown cell text must change too, not just the item.
            Assert.Equal("Pears", C1.Util.Util.GetFirstChildOfType<TextBlock>(grid.Cells.GetCellElement(new CellRange(0, 0))).Text);
            // the item stays in edit until the selection leaves its row
            var view = (IEditableCollectionView)grid.CollectionView;
            // Enter ends the cell edit and returns focus to the grid while the row edit stays
            // open.
            Assert.True(view.IsEditingItem);
            Assert.Same(grid, FocusManager.GetFocusedElement());
            HostInput.Key(Key.Down);
            Assert.Equal(new CellRange(1, 0), grid.Selection);
            Assert.False(view.IsEditingItem);
            // Both cell events come before both row events, and the row events wait for the Down
            // key.
            Assert.Equal(new[] { "BeginningEdit", "PrepareCellForEdit", "CellEditEnding", "CellEditEnded", "RowEditEnding", "RowEditEnded" }, events);
        }

        [Fact]
        public void TypingOnAnUnboundCellEditsItAndTheFooterFollows()
        {
            var grid = new C1FlexGrid();
            grid.Columns.Add(new Column { DataType = typeof(int), GroupAggregate = Aggregate.Sum });
            grid.Rows.Add(new Row());
            grid.Rows.Add(new Row());
            grid.ColumnFooters.Rows.Add(new Row());
            // Unbound cells are set directly. The footer row with a Sum aggregate then reads 6
            // before the edit.
            grid[0, 0] = 5;
            grid[1, 0] = 1;
            PhoneCollection.Show(grid, 480, 800);

            // A tap only selects; the typing that follows opens the editor, as the next assert
            // checks.
            Tap(1, 0);
            HostInput.Type("42");
            Assert.NotNull(grid.ActiveEditor);
            HostInput.Key(Key.Enter);

            Assert.Null(grid.ActiveEditor);
            Assert.Equal(42, grid[1, 0]);
            // 5 + 42 = 47. The footer is recomputed on commit; its value is converted because the
            // test does not fix its type.
            Assert.Equal(47.0, Convert.ToDouble(grid.ColumnFooters[0, 0]));
        }

        [Fact]
        public void CancellingRestoresTheValue()
        {
            var items = Products();
            var grid = Grid(items);
            // Row 1, column 1 is Bread's Quantity; true means the editor opened.
            Assert.True(grid.StartEditing(true, 1, 1));
            HostClock.RunPending();
            HostInput.Type("99");
            HostPhone.Back();                       // Back closes the editor and cancels
            Assert.Null(grid.ActiveEditor);
            // Still 3: the typed 99 never reached the item.
            Assert.Equal(3, items[1].Quantity);

            grid.Focus();
            // F2 opens the editor on the current cell from the grid's focus.
            HostInput.Key(Key.F2);
            HostInput.Type("Rye");
            // Passing true cancels, as Bread's unchanged Name shows.
            grid.FinishEditing(true);
            Assert.Equal("Bread", items[1].Name);
            Assert.Null(grid.ActiveEditor);
            Assert.True(grid.IsHitTestVisible);     // the editor's popup went with the edit
        }

        [Fact]
        public void ReadOnlyCellsRefuseEditing()
        {
            var items = Products();
            var grid = Grid(items);
            Assert.False(grid.StartEditing(true, 0, 3));         // Code has no setter: a one-way binding
            // A read-only column, a read-only row and a read-only grid each block editing on their
            // own.
            grid.Columns[1].IsReadOnly = true;
            Assert.False(grid.StartEditing(true, 0, 1));
            grid.Rows[1].IsReadOnly = true;
            Assert.False(grid.StartEditing(true, 1, 0));
            grid.IsReadOnly = true;
            // On a read-only grid even the double tap that opened the editor in the first test
            // opens none.
            HostInput.DoubleTap(PhoneCollection.Screen, 24 + 50, 40 + 20);
            Assert.Null(grid.ActiveEditor);
            Assert.Equal("Apples", items[0].Name);
        }

        [Fact]
        public void ATapOnABoolCellTogglesIt()
        {
            var items = Products();
            var grid = Grid(items);
            // One tap on Apples' InStock cell sets it from false to true without an editor staying
            // open.
            Tap(0, 2);
            Assert.True(items[0].InStock);
            grid.Select(1, 0);
            Assert.Null(grid.ActiveEditor);
            Tap(0, 2, 18);                          // the cell but not its check box
            Assert.True(items[0].InStock);
        }

        [Fact]
        public void ACancelledBeginningEditOpensNoEditor()
        {
            var grid = Grid(Products());
            // Only column 0 is refused, so Name stays closed while Quantity in the same row opens.
            grid.BeginningEdit += (s, e) => e.Cancel = e.Column == 0;
            Assert.False(grid.StartEditing(true, 0, 0));
            Assert.Null(grid.ActiveEditor);
            Assert.True(grid.StartEditing(true, 0, 1));
            // Closes the open Quantity editor, committing it.
            grid.FinishEditing(false);
        }

        [Fact]
        public void AnEditWhoseColumnWentAwayEndsCancelled()
        {
            var grid = new C1FlexGrid();
            grid.Columns.Add(new Column());
            grid.Columns.Add(new Column());
            grid.Rows.Add(new Row());
            PhoneCollection.Show(grid, 480, 800);
            bool? cancelled = null;
            grid.CellEditEnded += (s, e) => cancelled = e.CancelEdits;
            grid.StartEditing(true, 0, 1);
            // Removes the column whose editor is open.
            grid.Columns.RemoveAt(1);
            // A commit is asked for, yet with the column gone the edit ends as cancelled and the
            // call still returns true.
            Assert.True(grid.FinishEditing(false));
            Assert.True(cancelled);
            Assert.Null(grid.ActiveEditor);
        }

        [Fact]
        public void AValueThatDoesNotConvertToTheColumnTypeIsRefused()
        {
            var items = Products();
            var grid = Grid(items);
            grid.StartEditing(true, 0, 1);
            // "ten" does not convert to Quantity's int, so Enter closes the editor and the item
            // keeps 12.
            HostInput.Type("ten");
            HostInput.Key(Key.Enter);
            Assert.Null(grid.ActiveEditor);
            Assert.Equal(12, items[0].Quantity);
        }
    }
}
