Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls

Partial Public Class Settings
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage
    ''' <summary>
    ''' WithEvents lets methods in this class attach to these controls with a Handles clause.
    ''' Assigning another control to one of these fields moves those handlers to the new
    ''' instance, and setting a field to Nothing detaches them. Friend makes the fields
    ''' reachable from the rest of the assembly.
    ''' </summary>
    Friend WithEvents TitleText As System.Windows.Controls.TextBlock
    Friend WithEvents ContentPanel As System.Windows.Controls.StackPanel
    Friend WithEvents SubtitleText As System.Windows.Controls.TextBlock
    Friend WithEvents ListPanel As System.Windows.Controls.StackPanel
    Friend WithEvents DateText As System.Windows.Controls.TextBlock
    Friend WithEvents ActionPanel As System.Windows.Controls.StackPanel
    Friend WithEvents StatusText As System.Windows.Controls.TextBlock
    Friend WithEvents OptionsPanel As System.Windows.Controls.StackPanel
    Friend WithEvents MainPivotItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents MainGrid As System.Windows.Controls.Grid
    Friend WithEvents CountText As System.Windows.Controls.TextBlock
    Friend WithEvents NameBox As System.Windows.Controls.TextBox
    Friend WithEvents SettingsPivotItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents FormGrid As System.Windows.Controls.Grid
    Friend WithEvents LabelText As System.Windows.Controls.TextBlock
    Friend WithEvents DetailText As System.Windows.Controls.TextBlock
    Friend WithEvents NoteText As System.Windows.Controls.TextBlock
    Friend WithEvents TimeText As System.Windows.Controls.TextBlock
    Friend WithEvents HintText As System.Windows.Controls.TextBlock
    Friend WithEvents NoteBox As System.Windows.Controls.TextBox
    Friend WithEvents ErrorText As System.Windows.Controls.TextBlock
    Friend CaptionText As System.Windows.Controls.TextBlock
    Friend WithEvents FooterText As System.Windows.Controls.TextBlock
    Friend WithEvents HeadingText As System.Windows.Controls.TextBlock
    Friend WithEvents SummaryText As System.Windows.Controls.TextBlock
    Friend WithEvents LocationBox As System.Windows.Controls.TextBox
    Friend WithEvents HistoryPivotItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents ButtonGrid As System.Windows.Controls.Grid
    ''' <summary>
    ''' Silverlight makes radio buttons with the same parent panel and no GroupName exclusive,
    ''' so checking one of these clears the other.
    ''' </summary>
    Friend WithEvents DailyRadio As System.Windows.Controls.RadioButton
    Friend WithEvents WeeklyRadio As System.Windows.Controls.RadioButton

End Class
