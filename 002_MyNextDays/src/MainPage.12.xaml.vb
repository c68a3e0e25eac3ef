Imports Microsoft.Phone.Controls

Partial Public Class PivotWeek
    Inherits PhoneApplicationPage
    ''' <summary>
    ''' Declared WithEvents so any method in this class can attach to these controls through a
    ''' Handles clause. Assigning a new control to one of these fields moves those handlers onto it,
    ''' and a field that is still Nothing raises no events.
    ''' The colour bars are also WithEvents, so taps and holds on a bar can be handled the same way
    ''' as on the lists and labels.
    ''' </summary>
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
