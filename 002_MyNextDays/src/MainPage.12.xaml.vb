Imports Microsoft.Phone.Controls

Partial Public Class PivotWeek
    Inherits PhoneApplicationPage
    ''' <summary>
    ''' Declared WithEvents so any method in this class can attach to these controls through a
    ''' Handles clause. Assigning a new control to one of these fields moves those handlers onto it,
    ''' and a field that is still Nothing raises no events.
    ''' </summary>
    Friend WithEvents PrimaryList As System.Windows.Controls.ListBox
    Friend WithEvents HeaderLabel As System.Windows.Controls.TextBlock
    Friend WithEvents ContentList As System.Windows.Controls.ListBox
    Friend WithEvents TitleLabel As System.Windows.Controls.TextBlock
    Friend WithEvents DayList As System.Windows.Controls.ListBox
    Friend WithEvents DateLabel As System.Windows.Controls.TextBlock
    Friend WithEvents WeekList As System.Windows.Controls.ListBox
    Friend WithEvents SummaryLabel As System.Windows.Controls.TextBlock
    Friend WithEvents MonthList As System.Windows.Controls.ListBox
    Friend WithEvents CountLabel As System.Windows.Controls.TextBlock
    Friend WithEvents YearList As System.Windows.Controls.ListBox
    Friend WithEvents TodayLabel As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' The colour bars are also WithEvents, so taps and holds on a bar can be handled the same way
    ''' as on the lists and labels.
    ''' </summary>
    Friend WithEvents HighlightBar As System.Windows.Shapes.Rectangle
    Friend WithEvents AccentBar As System.Windows.Shapes.Rectangle
    Friend WithEvents DividerBar As System.Windows.Shapes.Rectangle
    Friend WithEvents MarkerBar As System.Windows.Shapes.Rectangle
    Friend WithEvents SeparatorBar As System.Windows.Shapes.Rectangle
    Friend WithEvents ShadeBar As System.Windows.Shapes.Rectangle
    Friend WithEvents BorderBar As System.Windows.Shapes.Rectangle
    Friend WithEvents TrackBar As System.Windows.Shapes.Rectangle
    Friend WithEvents DayPivot As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents ContentGrid As System.Windows.Controls.Grid
    Friend WithEvents HintLabel As System.Windows.Controls.TextBlock
    Friend WithEvents ScrollList As System.Windows.Controls.ListBox
    Friend WithEvents NoteLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SwipeList As System.Windows.Controls.ListBox
    Friend WithEvents RangeLabel As System.Windows.Controls.TextBlock
    Friend WithEvents FilterList As System.Windows.Controls.ListBox
    Friend WithEvents StatusLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SortList As System.Windows.Controls.ListBox
    Friend WithEvents FooterLabel As System.Windows.Controls.TextBlock
    Friend WithEvents GroupList As System.Windows.Controls.ListBox
    Friend WithEvents ErrorLabel As System.Windows.Controls.TextBlock
    Friend WithEvents ViewList As System.Windows.Controls.ListBox
    Friend WithEvents ReminderLabel As System.Windows.Controls.TextBlock
    Friend WithEvents ChoiceList As System.Windows.Controls.ListBox
    Friend WithEvents ActionLabel As System.Windows.Controls.TextBlock
    Friend WithEvents BackdropBar As System.Windows.Shapes.Rectangle
    Friend WithEvents ProgressBar As System.Windows.Shapes.Rectangle
    Friend WithEvents LegendBar As System.Windows.Shapes.Rectangle
End Class
