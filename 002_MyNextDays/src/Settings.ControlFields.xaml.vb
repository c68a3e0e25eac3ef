' Adds three Friend WithEvents control fields to the partial Settings page class, so its methods
' can handle their events through Handles clauses.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls

Partial Public Class Settings
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage
    Friend WithEvents NoteBox As System.Windows.Controls.TextBox
    Friend WithEvents LocationBox As System.Windows.Controls.TextBox
    Friend WithEvents WeeklyRadio As System.Windows.Controls.RadioButton

End Class
