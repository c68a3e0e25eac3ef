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
End Class
