Partial Public Class Page5

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    Friend WithEvents Page5Titel As Global.System.Windows.Controls.TextBlock

    Friend WithEvents myBorder As Global.System.Windows.Controls.Border

    Friend WithEvents ListAllday As Global.System.Windows.Controls.ListBox

    Friend WithEvents TitelCanvas As Global.System.Windows.Controls.Canvas

    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid

    Friend WithEvents myScrollViewer As Global.System.Windows.Controls.ScrollViewer

    Friend WithEvents myCanvas As Global.System.Windows.Controls.Canvas

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/Page5.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName("TitlePanel"), Global.System.Windows.Controls.StackPanel)
        Me.Page5Titel = CType(Me.FindName("Page5Titel"), Global.System.Windows.Controls.TextBlock)
        Me.myBorder = CType(Me.FindName("myBorder"), Global.System.Windows.Controls.Border)
        Me.ListAllday = CType(Me.FindName("ListAllday"), Global.System.Windows.Controls.ListBox)
        Me.ContentPanel = CType(Me.FindName("ContentPanel"), Global.System.Windows.Controls.Grid)
        Me.TitelCanvas = CType(Me.FindName("TitelCanvas"), Global.System.Windows.Controls.Canvas)
        Me.myScrollViewer = CType(Me.FindName("myScrollViewer"), Global.System.Windows.Controls.ScrollViewer)
        Me.myCanvas = CType(Me.FindName("myCanvas"), Global.System.Windows.Controls.Canvas)
    End Sub
End Class
