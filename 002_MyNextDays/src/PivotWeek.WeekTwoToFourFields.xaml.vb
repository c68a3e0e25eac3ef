' Declares, as part of the PivotWeek page class, fields holding the named visual elements of the
' week two, three and four pivot items: day title text blocks paired with list boxes, a header per
' week, and rectangle bars in primary and light variants. Each field is Friend WithEvents, so
' other parts of the class can attach handlers with Handles clauses, and other code in the
' assembly can reach the controls directly. Nothing here assigns the fields, so each one is
' Nothing until it is set.
Imports System.IO.IsolatedStorage
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Tasks
Imports Coding4Fun.Phone.Controls

Partial Public Class PivotWeek
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Week two's bars use the same scheme as week three's below: one vertical and three horizontal
    ''' rectangles, each in a Primary and a Light variant.
    ''' </summary>
    Friend WithEvents _weekTwoBarHor3Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekTwoBarVertLight As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekTwoBarHor1Light As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekTwoBarHor2Light As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekTwoBarHor3Light As System.Windows.Shapes.Rectangle
    ''' <summary>
    ''' Week three repeats a fixed layout: a PivotItem, a Grid, seven title and list pairs numbered
    ''' 1 to 7, a header, and eight bars.
    ''' </summary>
    Friend WithEvents _weekThreeItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents _weekThreeContent As System.Windows.Controls.Grid
    Friend WithEvents _weekThreeDay1Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay1List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeDay2Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay2List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeDay3Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay3List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeDay4Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay4List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeDay5Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay5List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeDay6Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay6List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeDay7Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeDay7List As System.Windows.Controls.ListBox
    Friend WithEvents _weekThreeHeader As System.Windows.Controls.TextBlock
    Friend WithEvents _weekThreeBarVertPrimary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarHor1Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarHor2Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarHor3Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarVertLight As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarHor1Light As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarHor2Light As System.Windows.Shapes.Rectangle
    Friend WithEvents _weekThreeBarHor3Light As System.Windows.Shapes.Rectangle
    ''' <summary>
    ''' Week four uses the same names with only the week word changed. Each control is its own
    ''' field, so any handler written for week three must be repeated for these.
    ''' </summary>
    Friend WithEvents _weekFourItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents _weekFourContent As System.Windows.Controls.Grid
    Friend WithEvents _weekFourDay1Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekFourDay1List As System.Windows.Controls.ListBox
    Friend WithEvents _weekFourDay2Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekFourDay2List As System.Windows.Controls.ListBox
    Friend WithEvents _weekFourDay3Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekFourDay3List As System.Windows.Controls.ListBox
    Friend WithEvents _weekFourDay4Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekFourDay4List As System.Windows.Controls.ListBox
    Friend WithEvents _weekFourDay5Title As System.Windows.Controls.TextBlock
    Friend WithEvents _weekFourDay5List As System.Windows.Controls.ListBox
End Class
