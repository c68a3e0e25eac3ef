Partial Public Class DatePickerPage
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock

    Friend WithEvents PageTitle As Global.System.Windows.Controls.TextBlock

    Friend WithEvents mydatePicker As Global.Microsoft.Phone.Controls.DatePicker

    Friend WithEvents ContentPanel As Global.System.Windows.Controls.StackPanel

    Friend WithEvents btnThisMonth As Global.System.Windows.Controls.Button

    Friend WithEvents btnNextMonth As Global.System.Windows.Controls.Button

    Friend WithEvents btnThisWeek As Global.System.Windows.Controls.Button

    Friend WithEvents btnNextWeek As Global.System.Windows.Controls.Button

    Friend WithEvents btnToday As Global.System.Windows.Controls.Button

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/DatePickerPage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName("TitlePanel"), Global.System.Windows.Controls.StackPanel)
        Me.ApplicationTitle = CType(Me.FindName("ApplicationTitle"), Global.System.Windows.Controls.TextBlock)
        Me.PageTitle = CType(Me.FindName("PageTitle"), Global.System.Windows.Controls.TextBlock)
        Me.mydatePicker = CType(Me.FindName("mydatePicker"), Global.Microsoft.Phone.Controls.DatePicker)
        Me.ContentPanel = CType(Me.FindName("ContentPanel"), Global.System.Windows.Controls.StackPanel)
        Me.btnThisMonth = CType(Me.FindName("btnThisMonth"), Global.System.Windows.Controls.Button)
        Me.btnNextMonth = CType(Me.FindName("btnNextMonth"), Global.System.Windows.Controls.Button)
        Me.btnThisWeek = CType(Me.FindName("btnThisWeek"), Global.System.Windows.Controls.Button)
        Me.btnNextWeek = CType(Me.FindName("btnNextWeek"), Global.System.Windows.Controls.Button)
        Me.btnToday = CType(Me.FindName("btnToday"), Global.System.Windows.Controls.Button)
    End Sub
End Class
