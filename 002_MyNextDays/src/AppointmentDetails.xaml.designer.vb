Partial Public Class AppointmentDetails
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock

    Friend WithEvents borderUhr As Global.System.Windows.Controls.Border

    Friend WithEvents txtUhr As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Appointment As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Rectangle1 As Global.System.Windows.Shapes.Rectangle

    Friend WithEvents Starttime As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Endtime As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtRemtime As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Rectangle2 As Global.System.Windows.Shapes.Rectangle

    Friend WithEvents ContentPanel As Global.System.Windows.Controls.ScrollViewer

    Friend WithEvents lblDetails As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Details As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblStatus As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Status As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblLocation As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Location As Global.System.Windows.Controls.TextBlock

    Friend WithEvents btnBingMaps As Global.System.Windows.Controls.Button

    Friend WithEvents lblAcc As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Account As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblAtt As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lstAttendees As Global.System.Windows.Controls.ListBox

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/AppointmentDetails.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName("TitlePanel"), Global.System.Windows.Controls.StackPanel)
        Me.ApplicationTitle = CType(Me.FindName("ApplicationTitle"), Global.System.Windows.Controls.TextBlock)
        Me.borderUhr = CType(Me.FindName("borderUhr"), Global.System.Windows.Controls.Border)
        Me.txtUhr = CType(Me.FindName("txtUhr"), Global.System.Windows.Controls.TextBlock)
        Me.Appointment = CType(Me.FindName("Appointment"), Global.System.Windows.Controls.TextBlock)
        Me.Rectangle1 = CType(Me.FindName("Rectangle1"), Global.System.Windows.Shapes.Rectangle)
        Me.Starttime = CType(Me.FindName("Starttime"), Global.System.Windows.Controls.TextBlock)
        Me.Endtime = CType(Me.FindName("Endtime"), Global.System.Windows.Controls.TextBlock)
        Me.txtRemtime = CType(Me.FindName("txtRemtime"), Global.System.Windows.Controls.TextBlock)
        Me.Rectangle2 = CType(Me.FindName("Rectangle2"), Global.System.Windows.Shapes.Rectangle)
        Me.ContentPanel = CType(Me.FindName("ContentPanel"), Global.System.Windows.Controls.ScrollViewer)
        Me.lblDetails = CType(Me.FindName("lblDetails"), Global.System.Windows.Controls.TextBlock)
        Me.Details = CType(Me.FindName("Details"), Global.System.Windows.Controls.TextBlock)
        Me.lblStatus = CType(Me.FindName("lblStatus"), Global.System.Windows.Controls.TextBlock)
        Me.Status = CType(Me.FindName("Status"), Global.System.Windows.Controls.TextBlock)
        Me.lblLocation = CType(Me.FindName("lblLocation"), Global.System.Windows.Controls.TextBlock)
        Me.Location = CType(Me.FindName("Location"), Global.System.Windows.Controls.TextBlock)
        Me.btnBingMaps = CType(Me.FindName("btnBingMaps"), Global.System.Windows.Controls.Button)
        Me.lblAcc = CType(Me.FindName("lblAcc"), Global.System.Windows.Controls.TextBlock)
        Me.Account = CType(Me.FindName("Account"), Global.System.Windows.Controls.TextBlock)
        Me.lblAtt = CType(Me.FindName("lblAtt"), Global.System.Windows.Controls.TextBlock)
        Me.lstAttendees = CType(Me.FindName("lstAttendees"), Global.System.Windows.Controls.ListBox)
    End Sub
End Class
