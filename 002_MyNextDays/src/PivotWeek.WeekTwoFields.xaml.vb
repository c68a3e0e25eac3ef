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
    Friend WithEvents _weekTwoItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents _weekTwoContent As System.Windows.Controls.Grid
    Friend WithEvents _weekTwoDay1Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay1List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoDay2Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay2List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoDay3Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay3List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoDay4Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay4List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoDay5Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay5List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoDay6Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay6List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoDay7Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoDay7List As System.Windows.Controls.ListBox
    Friend WithEvents _weekTwoHeader As System.Windows.Controls.TextBlock
    Friend WithEvents _weekTwoBarVertPrimary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekTwoBarHor1Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekTwoBarHor2Primary As System.Windows.Shapes.Rectangle
End Class
