Option Strict On
Option Explicit On


Partial Public Class ContactDetails
    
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
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''Picture Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in eine Code-Behind-Datei.
    '''</remarks>
    Friend WithEvents Picture As Global.System.Windows.Controls.Image

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/MyNextDays;component/ContactDetails.xaml", Global.System.UriKind.Relative))
        Me.PageTitle = CType(Me.FindName("PageTitle"), Global.System.Windows.Controls.TextBlock)
        Me.Picture = CType(Me.FindName("Picture"), Global.System.Windows.Controls.Image)
    End Sub
End Class
