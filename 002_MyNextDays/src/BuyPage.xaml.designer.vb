Partial Public Class BuyPage

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock

    Friend WithEvents tbTrial As Global.System.Windows.Controls.TextBlock

    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid

    Friend WithEvents TrialInformation As Global.System.Windows.Controls.TextBlock

    Friend WithEvents btnBuy As Global.System.Windows.Controls.Button

    Friend WithEvents BuyButton As Global.System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/BuyPage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName("TitlePanel"), Global.System.Windows.Controls.StackPanel)
        Me.ApplicationTitle = CType(Me.FindName("ApplicationTitle"), Global.System.Windows.Controls.TextBlock)
        Me.tbTrial = CType(Me.FindName("tbTrial"), Global.System.Windows.Controls.TextBlock)
        Me.ContentPanel = CType(Me.FindName("ContentPanel"), Global.System.Windows.Controls.Grid)
        Me.TrialInformation = CType(Me.FindName("TrialInformation"), Global.System.Windows.Controls.TextBlock)
        Me.btnBuy = CType(Me.FindName("btnBuy"), Global.System.Windows.Controls.Button)
        Me.BuyButton = CType(Me.FindName("BuyButton"), Global.System.Windows.Controls.TextBlock)
    End Sub
End Class
