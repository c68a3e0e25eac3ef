Option Strict On
Option Explicit On


Partial Public Class Colors
    
    '''<summary>
    '''LayoutRoot Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''TitlePanel Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''ApplicationTitle Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''PageTitle Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents PageTitle As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''ContentPanel Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''radThemecolor Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents radThemecolor As Global.System.Windows.Controls.RadioButton
    
    '''<summary>
    '''ContentPanel1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents ContentPanel1 As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''rctCurColor Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents rctCurColor As Global.System.Windows.Shapes.Rectangle
    
    '''<summary>
    '''txtLabel Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents txtLabel As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''CF4Panel Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents CF4Panel As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''picker Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents picker As Global.Coding4Fun.Phone.Controls.ColorPicker

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/Colors.xaml", Global.System.UriKind.Relative))
        Me.txtLabel = CType(Me.FindName("txtLabel"), Global.System.Windows.Controls.TextBlock)
        Me.rctCurColor = CType(Me.FindName("rctCurColor"), Global.System.Windows.Shapes.Rectangle)
        Me.radThemecolor = CType(Me.FindName("radThemecolor"), Global.System.Windows.Controls.RadioButton)
        Me.picker = CType(Me.FindName("picker"), Global.Coding4Fun.Phone.Controls.ColorPicker)
    End Sub
End Class
