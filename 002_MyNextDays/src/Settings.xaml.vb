' Holds the state of a settings page, which is a PhoneApplicationPage. It declares private readout
' fields, a shared change flag, and WithEvents references to the page's grids, pivot items, text
' boxes, radio buttons and toggle switches. Because the class is Partial, these members join any
' other Partial Settings declaration into one class.
Imports Microsoft.Phone.Scheduler
Imports Microsoft.Phone.Tasks
Imports System
Imports System.IO.IsolatedStorage
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell

Partial Public Class Settings
    Inherits PhoneApplicationPage
#Region "Readout Properties"

    ''' <summary>
    ''' An Integer field starts at 0, so code that reads it before a value is stored sees 0.
    ''' </summary>
    Private _calendarIndex As Integer
    Private _wordText As String

    ''' <summary>
    ''' This is a Public field, not a property, so any code holding a Settings instance can read or
    ''' overwrite it directly, and no change notification is raised.
    ''' </summary>
    Public CurrentWord As String

    ' Font size
    Private _fontSize As Integer

    ''' <summary>
    ''' Reference fields such as this ColorItem start as Nothing, so code that reads it must handle
    ''' Nothing until a color is assigned.
    ''' </summary>
    Private _selectedColor As ColorItem

    ''' <summary>
    ''' These String fields start as Nothing, not as empty strings.
    ''' </summary>
    Private _rowsNormText As String
    Private _rowsZoomedText As String

#End Region

    ' Indicates whether changes were made
    Public Shared DataChanged As Boolean

#Region "XAML Properties"

    ' Resource converter for color change converts for rectangle colors
    Friend WithEvents ColorToBrushConverter As ColorToBrushConverter

    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses.
    ''' Assigning a new object to a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents LayoutRoot As Grid
    Friend WithEvents TitlePanel As StackPanel
    Friend WithEvents ApplicationTitle As TextBlock
    Friend WithEvents PivotMain As Pivot
    Friend WithEvents pivSource As PivotItem
    Friend WithEvents StackData As StackPanel
    Friend WithEvents MainGrid1 As Grid
    Friend WithEvents Col1 As ColumnDefinition
    Friend WithEvents Col2 As ColumnDefinition
    Friend WithEvents TextBlock1 As TextBlock
    ''' <summary>
    ''' TextBox values arrive through the String Text property, so the day counts entered here must
    ''' be converted to numbers before they can be used as numbers.
    ''' </summary>
    Friend WithEvents TextBoxDays As TextBox
    Friend WithEvents TextBlock1a As TextBlock
    Friend WithEvents TextBoxDaysBack As TextBox
    Friend WithEvents TextBlock2 As TextBlock
    Friend WithEvents ButtonPanel As StackPanel
    Friend WithEvents pivColors As PivotItem
    Friend WithEvents MainGrid2 As Grid
    Friend WithEvents Col21 As ColumnDefinition
    Friend WithEvents txtexHeader As TextBlock
    Friend WithEvents ContentPanel1 As StackPanel
    Friend WithEvents PanelStandard As StackPanel
    Friend WithEvents rctStandard As Rectangle
    Friend WithEvents txtStandard As TextBlock
    Friend WithEvents PanelAllday As StackPanel
    Friend WithEvents rctAllday As Rectangle
    Friend WithEvents txtAllday As TextBlock
    Friend WithEvents PanelMultipleDays As StackPanel
    Friend WithEvents rctContday As Rectangle
    Friend WithEvents txtCont As TextBlock
    Friend WithEvents PanelTileColor As StackPanel
    Friend WithEvents rctTileColor As Rectangle
    Friend WithEvents txtTileColor As TextBlock
    ''' <summary>
    ''' The ToggleSwitch exposes its state through IsChecked, a Nullable(Of Boolean), so a read has
    ''' to allow for a value that is not set.
    ''' </summary>
    Friend WithEvents chkColAccount As ToggleSwitch
    Friend WithEvents AccColorPanel As StackPanel
    Friend WithEvents pivStringColors As PivotItem
    Friend WithEvents MainGrid3 As Grid
    Friend WithEvents txtFormat As TextBlock
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents SubjectListBox As ListBox
    Friend WithEvents pivDimensions As PivotItem
    Friend WithEvents MainGrid4 As Grid
    Friend WithEvents TextBlockPort As TextBlock
    Friend WithEvents TextBlockPortNorm As TextBlock
    Friend WithEvents TextBlockPortZoomed As TextBlock
    Friend WithEvents TextBlockPortRows As TextBlock
    Friend WithEvents TextBlockPortCols As TextBlock
    ''' <summary>
    ''' Portrait and landscape each get four boxes, one for rows and one for columns in both the
    ''' Norm and the Zoomed variants. Each value is text until it is parsed.
    ''' </summary>
    Friend WithEvents txtPortRowsNorm As TextBox
    Friend WithEvents txtPortRowsZoomed As TextBox
    Friend WithEvents txtPortColsNorm As TextBox
    Friend WithEvents txtPortColsZoomed As TextBox
    Friend WithEvents TextBlockLand As TextBlock
    Friend WithEvents TextBlockLandNorm As TextBlock
    Friend WithEvents TextBlockLandZoomed As TextBlock
    Friend WithEvents TextBlockLandRows As TextBlock
    Friend WithEvents TextBlockLandCols As TextBlock
    Friend WithEvents txtLandRowsNorm As TextBox
    Friend WithEvents txtLandRowsZoomed As TextBox
    Friend WithEvents txtLandColsNorm As TextBox
    Friend WithEvents txtLandColsZoomed As TextBox
    Friend WithEvents pivStartOptions As PivotItem
    Friend WithEvents MainGrid5 As Grid
    ''' <summary>
    ''' The state of these RadioButton fields is read through IsChecked, which is also a Nullable(Of
    ''' Boolean).
    ''' </summary>
    Friend WithEvents radStartAgenda As RadioButton
    Friend WithEvents radStartNormal As RadioButton
    Friend WithEvents radStartThisWeek As RadioButton
    Friend WithEvents radStartWeek As RadioButton
    Friend WithEvents radStartMonth As RadioButton
    Friend WithEvents radStartWeekGraphisch As RadioButton
    Friend WithEvents radStartDayGraphisch As RadioButton
    Friend WithEvents pivFontOptions As PivotItem
    Friend WithEvents MainGrid6 As Grid
    Friend WithEvents startDisplay As TextBlock
    Friend WithEvents endDisplay As TextBlock
    Friend WithEvents txtStartDisplay As TextBox
    Friend WithEvents txtEndDisplay As TextBox
    Friend WithEvents lblDisplayDaysPerWeek As TextBlock
    Friend WithEvents txtDisplayDaysPerWeek As TextBox
    Friend WithEvents lblMonthFontsize As TextBlock
    Friend WithEvents txtMonthFontSize As TextBox
    Friend WithEvents lblDayFontsize As TextBlock
    Friend WithEvents txtDayFontSize As TextBox
    ''' <summary>
    ''' These five ToggleSwitch fields are kept as they are named, and each one's state comes from
    ''' its own IsChecked value.
    ''' </summary>
    Friend WithEvents radAppRahmenFill As ToggleSwitch
    Friend WithEvents radNormalKachel As ToggleSwitch
    Friend WithEvents radAlldayKachel As ToggleSwitch
    Friend WithEvents radMonatsKachel As ToggleSwitch
    Friend WithEvents radWochenKachel As ToggleSwitch

    ''' <summary>
    ''' The field starts as False. Because it is Private, only code in this class can set it.
    ''' </summary>
    Private _isInitialized As Boolean

#End Region

End Class
