Option Strict On
Option Explicit On


Partial Public Class Page6TileAuswahl
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage
    
    '''<summary>
    '''Control LayoutRoot.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''Control TitlePanel.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''Control ApplicationTitle.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''Control PageTitle.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents PageTitle As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''Control ContentPanel.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''Control radBackNormalKachel.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents radBackNormalKachel As Global.Microsoft.Phone.Controls.ToggleSwitch
    
    '''<summary>
    '''Control radBackNormal.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents radBackNormal As Global.System.Windows.Controls.RadioButton
    
    '''<summary>
    '''Control radBackAllday.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents radBackAllday As Global.System.Windows.Controls.RadioButton
    
    '''<summary>
    '''Control radBackMonat.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents radBackMonat As Global.System.Windows.Controls.RadioButton
    
    '''<summary>
    '''Control radBackWochen.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents radBackWochen As Global.System.Windows.Controls.RadioButton

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/Page6TileAuswahl.xaml", Global.System.UriKind.Relative))
        Me.radBackNormalKachel = CType(Me.FindName("radBackNormalKachel"), Global.Microsoft.Phone.Controls.ToggleSwitch)
        Me.radBackNormal = CType(Me.FindName("radBackNormal"), Global.System.Windows.Controls.RadioButton)
        Me.radBackAllday = CType(Me.FindName("radBackAllday"), Global.System.Windows.Controls.RadioButton)
        Me.radBackMonat = CType(Me.FindName("radBackMonat"), Global.System.Windows.Controls.RadioButton)
        Me.radBackWochen = CType(Me.FindName("radBackWochen"), Global.System.Windows.Controls.RadioButton)
    End Sub
End Class
