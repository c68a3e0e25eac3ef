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
End Class
