Imports Localization

Partial Public Class Page1

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    Friend WithEvents Page1Titel As Global.System.Windows.Controls.TextBlock

    Friend WithEvents myBorder As Global.System.Windows.Controls.Border

    Friend WithEvents ListAllday As Global.System.Windows.Controls.ListBox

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
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri(ResourceVault.ReadEmbeddedString(26516), Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26584)), Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26608)), Global.System.Windows.Controls.StackPanel)
        Me.Page1Titel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26632)), Global.System.Windows.Controls.TextBlock)
        Me.myBorder = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26656)), Global.System.Windows.Controls.Border)
        Me.ListAllday = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26676)), Global.System.Windows.Controls.ListBox)
        Me.ContentPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26700)), Global.System.Windows.Controls.Grid)
        Me.myScrollViewer = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26728)), Global.System.Windows.Controls.ScrollViewer)
        Me.myCanvas = CType(Me.FindName(ResourceVault.ReadEmbeddedString(26760)), Global.System.Windows.Controls.Canvas)
    End Sub
End Class
