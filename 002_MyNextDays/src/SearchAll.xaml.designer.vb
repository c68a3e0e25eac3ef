Partial Public Class Page3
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
    '''ApplicationTitle-Steuerelement.
    '''</summary>
    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''PageTitle-Steuerelement.
    '''</summary>
    Friend WithEvents PageTitle As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''ContentPanel-Steuerelement.
    '''</summary>
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''CPanel-Steuerelement.
    '''</summary>
    Friend WithEvents CPanel As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''lblSearchOne-Steuerelement.
    '''</summary>
    Friend WithEvents lblSearchOne As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''acBox-Steuerelement.
    '''</summary>
    Friend WithEvents acBox As Global.Microsoft.Phone.Controls.AutoCompleteBox
    
    '''<summary>
    '''lblSearchTwo-Steuerelement.
    '''</summary>
    Friend WithEvents lblSearchTwo As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''TextBoxSearch1-Steuerelement.
    '''</summary>
    Friend WithEvents TextBoxSearch1 As Global.System.Windows.Controls.TextBox
    
    '''<summary>
    '''TextBoxSearch2-Steuerelement.
    '''</summary>
    Friend WithEvents TextBoxSearch2 As Global.System.Windows.Controls.TextBox
    
    '''<summary>
    '''ListBox1-Steuerelement.
    '''</summary>
    Friend WithEvents ListBox1 As Global.System.Windows.Controls.ListBox

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/SearchAll.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.PageTitle = CType(Me.FindName("PageTitle"), Global.System.Windows.Controls.TextBlock)
        Me.lblSearchOne = CType(Me.FindName("lblSearchOne"), Global.System.Windows.Controls.TextBlock)
        Me.acBox = CType(Me.FindName("acBox"), Global.Microsoft.Phone.Controls.AutoCompleteBox)
        Me.TextBoxSearch1 = CType(Me.FindName("TextBoxSearch1"), Global.System.Windows.Controls.TextBox)
        Me.lblSearchTwo = CType(Me.FindName("lblSearchTwo"), Global.System.Windows.Controls.TextBlock)
        Me.TextBoxSearch2 = CType(Me.FindName("TextBoxSearch2"), Global.System.Windows.Controls.TextBox)
        Me.ListBox1 = CType(Me.FindName("ListBox1"), Global.System.Windows.Controls.ListBox)
    End Sub
End Class
