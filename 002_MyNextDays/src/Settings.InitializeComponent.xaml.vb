Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.Controls
Imports Coding4Fun.Phone.Controls
Imports System.Text
Imports System.Globalization
Imports System.Security
Imports System.Security.Cryptography
Imports System.Windows.Data
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports Localization

Partial Public Class Settings
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Each field is filled in InitializeComponent by a FindName lookup. It stays Nothing when no
    ''' element carries the looked-up name, and the CType throws when the named element is of
    ''' another type.
    ''' </summary>
    Friend WithEvents SetColorConverter As ColorToBrushConverter
    ''' <summary>
    ''' These fields are assigned only once per page instance, because InitializeComponent returns
    ''' at once when _isInitialized is already set.
    ''' </summary>
    Friend WithEvents SetLayoutGrid As System.Windows.Controls.Grid
    Friend WithEvents SetColumnsPanel As System.Windows.Controls.StackPanel
    Friend WithEvents SetHeaderText As System.Windows.Controls.TextBlock
    Friend WithEvents SetSettingsPivot As Microsoft.Phone.Controls.Pivot
    ''' <summary>
    ''' SetGeneralPivotItem, SetColorsPivotItem and SetFontOptionsPivotItem all get their headers in
    ''' the constructor, the last one from _helpHeader.
    ''' </summary>
    Friend WithEvents SetGeneralPivotItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents SetGeneralPanel As System.Windows.Controls.StackPanel
    Friend WithEvents SetColumnsGrid As System.Windows.Controls.Grid
    Friend WithEvents SetFirstColumn As System.Windows.Controls.ColumnDefinition
    Friend WithEvents SetSecondColumn As System.Windows.Controls.ColumnDefinition
    Friend WithEvents SetColumnsLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SetColumnsInfoText As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' SetHorizonBackBox shows MainPage.HorizonBack as text. It is a TextBox, so the user can type
    ''' into it freely.
    ''' </summary>
    Friend WithEvents SetHorizonBackBox As System.Windows.Controls.TextBox
    Friend WithEvents SetHorizonInfoText As System.Windows.Controls.TextBlock
    Friend WithEvents SetDisplayPanel As System.Windows.Controls.StackPanel
    Friend WithEvents SetColorsPivotItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents SetColorsGrid As System.Windows.Controls.Grid
    Friend WithEvents SetColorsColumn As System.Windows.Controls.ColumnDefinition
    Friend WithEvents SetColorsLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SetBackPanel As System.Windows.Controls.StackPanel
    Friend WithEvents SetWeekStandardColorPanel As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' Of these six radio buttons, the constructor gives content only to SetStartNormalRadio,
    ''' SetStartWeekRadio and SetStartMonthRadio. The other three show their markup content.
    ''' </summary>
    Friend WithEvents SetStartNormalRadio As System.Windows.Controls.RadioButton
    Friend WithEvents SetStartThisWeekRadio As System.Windows.Controls.RadioButton
    Friend WithEvents SetStartWeekRadio As System.Windows.Controls.RadioButton
    Friend WithEvents SetStartMonthRadio As System.Windows.Controls.RadioButton
    Friend WithEvents SetStartWeekGraphRadio As System.Windows.Controls.RadioButton
    Friend WithEvents SetStartDayGraphRadio As System.Windows.Controls.RadioButton
    Friend WithEvents SetFontOptionsPivotItem As Microsoft.Phone.Controls.PivotItem
    Friend WithEvents SetMainGrid As System.Windows.Controls.Grid
    Friend WithEvents SetStartDisplayText As System.Windows.Controls.TextBlock
    Friend WithEvents SetEndDisplayText As System.Windows.Controls.TextBlock
    Friend WithEvents SetStartDisplayTextBox As System.Windows.Controls.TextBox
    Friend WithEvents SetEndDisplayTextBox As System.Windows.Controls.TextBox
    Friend WithEvents SetDisplayDaysPerWeekLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SetDisplayDaysPerWeekBox As System.Windows.Controls.TextBox
    Friend WithEvents SetMonthFontSizeLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SetMonthFontSizeBox As System.Windows.Controls.TextBox
    Friend WithEvents SetDayFontSizeLabel As System.Windows.Controls.TextBlock
    Friend WithEvents SetDayFontSizeBox As System.Windows.Controls.TextBox
    ''' <summary>
    ''' The constructor touches none of these five toggles, so their captions and initial states
    ''' come from the markup.
    ''' </summary>
    Friend WithEvents SetAppFrameFillToggle As Microsoft.Phone.Controls.ToggleSwitch
    Friend WithEvents SetNormalTileToggle As Microsoft.Phone.Controls.ToggleSwitch
    Friend WithEvents SetAllDayTileToggle As Microsoft.Phone.Controls.ToggleSwitch
    Friend WithEvents SetMonthTileToggle As Microsoft.Phone.Controls.ToggleSwitch
    Friend WithEvents SetWeekTileToggle As Microsoft.Phone.Controls.ToggleSwitch

    <DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _isInitialized Then
            Return
        End If
        _isInitialized = true
        Call System.Windows.Application.LoadComponent(Me, New System.Uri(ResourceVault.ReadEmbeddedString(47050), System.UriKind.Relative))
        Me.SetColorConverter = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47124)),ColorToBrushConverter)
        Me.SetLayoutGrid = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47170)),System.Windows.Controls.Grid)
        Me.SetColumnsPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47194)),System.Windows.Controls.StackPanel)
        Me.SetHeaderText = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47218)),System.Windows.Controls.TextBlock)
        Me.SetSettingsPivot = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47254)),Microsoft.Phone.Controls.Pivot)
        Me.SetGeneralPivotItem = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47276)),Microsoft.Phone.Controls.PivotItem)
        Me.SetGeneralPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47298)),System.Windows.Controls.StackPanel)
        Me.SetColumnsGrid = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47320)),System.Windows.Controls.Grid)
        Me.SetFirstColumn = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47342)),System.Windows.Controls.ColumnDefinition)
        Me.SetSecondColumn = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47354)),System.Windows.Controls.ColumnDefinition)
        Me.SetColumnsLabel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47366)),System.Windows.Controls.TextBlock)
        Me.TextBoxDays = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47390)),System.Windows.Controls.TextBox)
        Me.SetColumnsInfoText = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47416)),System.Windows.Controls.TextBlock)
        Me.SetHorizonBackBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47442)),System.Windows.Controls.TextBox)
        Me.SetHorizonInfoText = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47476)),System.Windows.Controls.TextBlock)
        Me.SetDisplayPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47500)),System.Windows.Controls.StackPanel)
        Me.SetColorsPivotItem = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47526)),Microsoft.Phone.Controls.PivotItem)
        Me.SetColorsGrid = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47548)),System.Windows.Controls.Grid)
        Me.SetColorsColumn = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47570)),System.Windows.Controls.ColumnDefinition)
        Me.SetColorsLabel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47584)),System.Windows.Controls.TextBlock)
        Me.SetBackPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47610)),System.Windows.Controls.StackPanel)
        Me.SetWeekStandardColorPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47640)),System.Windows.Controls.StackPanel)
        Me.rctStandard = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47670)),System.Windows.Shapes.Rectangle)
        Me.txtStandard = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47696)),System.Windows.Controls.TextBlock)
        Me.PanelAllday = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47722)),System.Windows.Controls.StackPanel)
        Me.rctAllday = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47748)),System.Windows.Shapes.Rectangle)
        Me.txtAllday = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47770)),System.Windows.Controls.TextBlock)
        Me.PanelMultipleDays = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47792)),System.Windows.Controls.StackPanel)
        Me.rctContday = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47830)),System.Windows.Shapes.Rectangle)
        Me.txtCont = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47854)),System.Windows.Controls.TextBlock)
        Me.PanelTileColor = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47872)),System.Windows.Controls.StackPanel)
        Me.rctTileColor = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47904)),System.Windows.Shapes.Rectangle)
        Me.txtTileColor = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47932)),System.Windows.Controls.TextBlock)
        Me.chkColAccount = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47960)),Microsoft.Phone.Controls.ToggleSwitch)
        Me.AccColorPanel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(47990)),System.Windows.Controls.StackPanel)
        Me.pivStringColors = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48020)),Microsoft.Phone.Controls.PivotItem)
        Me.MainGrid3 = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48054)),System.Windows.Controls.Grid)
        Me.txtFormat = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48076)),System.Windows.Controls.TextBlock)
        Me.txtTitle = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48098)),System.Windows.Controls.TextBox)
        Me.SubjectListBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48118)),System.Windows.Controls.ListBox)
        Me.pivDimensions = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48150)),Microsoft.Phone.Controls.PivotItem)
        Me.MainGrid4 = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48180)),System.Windows.Controls.Grid)
        Me.TextBlockPort = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48202)),System.Windows.Controls.TextBlock)
        Me.TextBlockPortNorm = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48232)),System.Windows.Controls.TextBlock)
        Me.TextBlockPortZoomed = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48270)),System.Windows.Controls.TextBlock)
        Me.TextBlockPortRows = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48312)),System.Windows.Controls.TextBlock)
        Me.TextBlockPortCols = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48350)),System.Windows.Controls.TextBlock)
        Me.txtPortRowsNorm = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48388)),System.Windows.Controls.TextBox)
        Me.txtPortRowsZoomed = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48422)),System.Windows.Controls.TextBox)
        Me.txtPortColsNorm = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48460)),System.Windows.Controls.TextBox)
        Me.LocationBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48494)),System.Windows.Controls.TextBox)
        Me.TextBlockLand = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48532)),System.Windows.Controls.TextBlock)
        Me.TextBlockLandNorm = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48562)),System.Windows.Controls.TextBlock)
        Me.TextBlockLandZoomed = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48600)),System.Windows.Controls.TextBlock)
        Me.TextBlockLandRows = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48642)),System.Windows.Controls.TextBlock)
        Me.TextBlockLandCols = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48680)),System.Windows.Controls.TextBlock)
        Me.txtLandRowsNorm = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48718)),System.Windows.Controls.TextBox)
        Me.NoteBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48752)),System.Windows.Controls.TextBox)
        Me.txtLandColsNorm = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48790)),System.Windows.Controls.TextBox)
        Me.txtLandColsZoomed = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48824)),System.Windows.Controls.TextBox)
        Me.pivStartOptions = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48862)),Microsoft.Phone.Controls.PivotItem)
        Me.MainGrid5 = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48896)),System.Windows.Controls.Grid)
        Me.radStartAgenda = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48918)),System.Windows.Controls.RadioButton)
        Me.SetStartNormalRadio = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48950)),System.Windows.Controls.RadioButton)
        Me.SetStartThisWeekRadio = CType(Me.FindName(ResourceVault.ReadEmbeddedString(48982)),System.Windows.Controls.RadioButton)
        Me.SetStartWeekRadio = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49018)),System.Windows.Controls.RadioButton)
        Me.SetStartMonthRadio = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49046)),System.Windows.Controls.RadioButton)
        Me.SetStartWeekGraphRadio = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49076)),System.Windows.Controls.RadioButton)
        Me.SetStartDayGraphRadio = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49122)),System.Windows.Controls.RadioButton)
        Me.SetFontOptionsPivotItem = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49166)),Microsoft.Phone.Controls.PivotItem)
        Me.SetMainGrid = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49198)),System.Windows.Controls.Grid)
        Me.SetStartDisplayText = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49220)),System.Windows.Controls.TextBlock)
        Me.SetEndDisplayText = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49248)),System.Windows.Controls.TextBlock)
        Me.SetStartDisplayTextBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49272)),System.Windows.Controls.TextBox)
        Me.SetEndDisplayTextBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49306)),System.Windows.Controls.TextBox)
        Me.SetDisplayDaysPerWeekLabel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49336)),System.Windows.Controls.TextBlock)
        Me.SetDisplayDaysPerWeekBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49382)),System.Windows.Controls.TextBox)
        Me.SetMonthFontSizeLabel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49428)),System.Windows.Controls.TextBlock)
        Me.SetMonthFontSizeBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49464)),System.Windows.Controls.TextBox)
        Me.SetDayFontSizeLabel = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49500)),System.Windows.Controls.TextBlock)
        Me.SetDayFontSizeBox = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49532)),System.Windows.Controls.TextBox)
        Me.SetAppFrameFillToggle = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49564)),Microsoft.Phone.Controls.ToggleSwitch)
        Me.SetNormalTileToggle = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49600)),Microsoft.Phone.Controls.ToggleSwitch)
        Me.SetAllDayTileToggle = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49634)),Microsoft.Phone.Controls.ToggleSwitch)
        Me.SetMonthTileToggle = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49668)),Microsoft.Phone.Controls.ToggleSwitch)
        Me.SetWeekTileToggle = CType(Me.FindName(ResourceVault.ReadEmbeddedString(49702)),Microsoft.Phone.Controls.ToggleSwitch)
    End Sub
End Class

''' <summary>
''' Binding converter that runs the ConverterParameter as a format string over the bound value. For
''' example, a parameter of "{0} days" with a value of 5 gives "5 days".
''' </summary>
Public Class StringFormatConverter
    Implements IValueConverter

    ''' <summary>
    ''' With the invariant culture, a value of 2.5 and a parameter of "{0:F1} h" give "2.5 h". With
    ''' a culture that uses a comma as decimal separator, the same call gives "2,5 h".
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Formatting applies only when the target expects a String and the parameter is a String.
        ' Any other case, including a Nothing parameter, returns the value unchanged.
        If (targetType Is GetType(String) AndAlso TypeOf parameter Is String) Then
            ' Only the single bound value is passed as an argument, so a format string that uses
            ' an index above {0} throws a FormatException. The binding culture decides how numbers
            ' and dates are written.
            Return String.Format(culture, TryCast(parameter, String), value)
        End If
        Return value
    End Function

    ''' <summary>
    ''' targetType, parameter and culture are ignored here. In the "{0} days" example, "5 days"
    ''' comes back as the String "5 days" and not as the number 5.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' The value is passed back as it stands, so a two-way binding writes the displayed text
        ' into the source without undoing the format.
        Return value
    End Function
End Class

''' <summary>
''' Holds a subject and its colour as two strings, both set through the constructor. The properties
''' stay writable afterwards.
''' </summary>
Public Class SubjectString
    ''' <summary>
    ''' The second parameter has no ByVal keyword but is still passed by value, since ByVal is the
    ''' default.
    ''' </summary>
    Public Sub New(ByVal wort As String, color As String)
        Subject = wort
        ' Me is needed because VB names are case-insensitive. Here color and Color are the same
        ' name, so without Me the parameter would be assigned to itself.
        Me.Color = color
    End Sub
    ''' <summary>
    ''' Both properties are auto-implemented and Public, since a Property with no access modifier is
    ''' Public.
    ''' </summary>
    Property Subject As String
    Property Color As String
End Class

''' <summary>
''' Pairs a caption with a brush. It raises no change notification, so a bound view does not see
''' later changes to Text or Color.
''' </summary>
Public Class ColorItem
    ''' <summary>
    ''' privateText and privateColor are plain backing fields. The properties add no checks, so
    ''' Nothing is stored and returned just as given.
    ''' </summary>
    Private privateText As String
    Public Property Text As String
        Get
            Return privateText
        End Get
        Set(value As String)
            privateText = value
        End Set
    End Property
    ''' <summary>
    ''' The brush is held directly, so a view that binds a Fill or Background to Color needs no
    ''' converter.
    ''' </summary>
    Private privateColor As System.Windows.Media.SolidColorBrush
    Public Property Color As System.Windows.Media.SolidColorBrush
        Get
            Return privateColor
        End Get
        Set(value As System.Windows.Media.SolidColorBrush)
            privateColor = value
        End Set
    End Property
End Class

''' <summary>
''' Turns a Color into a SolidColorBrush, building a new brush on every call.
''' </summary>
Public Class ColorToBrushConverter
    ''' <summary>
    ''' targetType, parameter and culture are ignored. For example, a Color with A=255, R=255, G=0
    ''' and B=0 gives a brush that paints opaque red.
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object
        ' Nothing in gives Nothing out, so the target property gets no brush rather than an
        ' exception.
        If value Is Nothing Then
            Return Nothing
        End If

        ' Unboxes the value, so any non-Nothing value that is not a Color throws an
        ' InvalidCastException.
        Dim color As System.Windows.Media.Color = CType(value, System.Windows.Media.Color)
        ' Each call returns a separate brush, so changing the Color of one brush leaves the others
        ' as they are.
        Return New System.Windows.Media.SolidColorBrush(color)
    End Function

    ''' <summary>
    ''' Every call throws, so a binding that writes back through this converter fails. It can serve
    ''' only one-way bindings.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object
        Throw New System.NotImplementedException()
    End Function
End Class
