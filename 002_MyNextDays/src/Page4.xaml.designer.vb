Partial Public Class Page4
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    '''<summary>
    '''LayoutRoot-Steuerelement.
    '''</summary>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    '''<summary>
    '''TitlePanel-Steuerelement.
    '''</summary>
    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    '''<summary>
    '''txtMonat0-Steuerelement.
    '''</summary>
    Friend WithEvents txtMonat0 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''ApplicationTitle-Steuerelement.
    '''</summary>
    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''txtMonat2-Steuerelement.
    '''</summary>
    Friend WithEvents txtMonat2 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''ContentPanel-Steuerelement.
    '''</summary>
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid

    '''<summary>
    '''TextBlock1-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock2-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock2 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock3-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock3 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock4-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock4 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock5-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock5 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock6-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock6 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock7-Steuerelement.
    '''</summary>
    Friend WithEvents TextBlock7 As Global.System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent-Routine.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/Page4.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName("TitlePanel"),Global.System.Windows.Controls.StackPanel)
        Me.txtMonat0 = CType(Me.FindName("txtMonat0"),Global.System.Windows.Controls.TextBlock)
        Me.ApplicationTitle = CType(Me.FindName("ApplicationTitle"),Global.System.Windows.Controls.TextBlock)
        Me.txtMonat2 = CType(Me.FindName("txtMonat2"),Global.System.Windows.Controls.TextBlock)
        Me.ContentPanel = CType(Me.FindName("ContentPanel"),Global.System.Windows.Controls.Grid)
        Me.TextBlock1 = CType(Me.FindName("TextBlock1"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock2 = CType(Me.FindName("TextBlock2"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock3 = CType(Me.FindName("TextBlock3"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock4 = CType(Me.FindName("TextBlock4"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock5 = CType(Me.FindName("TextBlock5"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock6 = CType(Me.FindName("TextBlock6"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock7 = CType(Me.FindName("TextBlock7"),Global.System.Windows.Controls.TextBlock)
    End Sub
End Class
