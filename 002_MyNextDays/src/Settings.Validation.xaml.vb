' Code-behind for a settings page that checks numeric text boxes, clamps or resets their values,
' and writes the results into shared members of MainPage. The column and row validators always
' re-enable the first application bar button. DisableSaveButton, a tap handler, turns that same
' button off. The radio handlers store a start-view code from 0 to 4 and set DataChanged. The
' color and tile handlers set _colorTarget, and the color ones also seed MainPage.SelectedColor,
' before navigating to another page, so these values must be stored before Navigate is called.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell

Partial Public Class Settings
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' These controls are declared WithEvents, so they can be named in Handles clauses.
    ''' </summary>
    Friend WithEvents ColorConverter As ColorToBrushConverter
    Friend WithEvents LayoutGrid As Grid
    Friend WithEvents ColumnsPanel As StackPanel
    Friend WithEvents HeaderText As TextBlock
    Friend WithEvents SettingsPivot As Pivot
    Friend WithEvents GeneralPivotItem As PivotItem
    Friend WithEvents RowsPanel As StackPanel
    Friend WithEvents ColumnsGrid As Grid
    Friend WithEvents FirstColumn As ColumnDefinition
    Friend WithEvents SecondColumn As ColumnDefinition
    Friend WithEvents ColumnsLabel As TextBlock
    Friend WithEvents ColumnsInput As TextBox
    Friend WithEvents ColumnsInfoText As TextBlock
    Friend WithEvents HorizonBackBox As TextBox
    Friend WithEvents HorizonInfoText As TextBlock
    Friend WithEvents DisplayPanel As StackPanel
    Friend WithEvents ColorsPivotItem As PivotItem
    Friend WithEvents ColorsGrid As Grid
    Friend WithEvents ColorsColumn As ColumnDefinition
    Friend WithEvents ColorsLabel As TextBlock
    Friend WithEvents BackPanel As StackPanel
    Friend WithEvents WeekStandardColorPanel As StackPanel
    Friend WithEvents ColorPreview As Rectangle

#Region "Kalender"
    ''' <summary>
    ''' Parses txtPortColsNorm and clamps it to 2..7, writing any corrected value back to the box.
    ''' For example, "9" stores 7 and shows 7. Text that is not an integer is replaced by the value
    ''' already stored, so the stored value stays unchanged.
    ''' </summary>
    Private Sub ValidateMonthColumnsNormal(sender As Object, e As System.Windows.RoutedEventArgs)

        If (isInteger(txtPortColsNorm.Text, NumberStyles.Integer)) Then
            MainPage.NumSpaltenPortraitMonatNormal = Integer.Parse(txtPortColsNorm.Text)
            If (MainPage.NumSpaltenPortraitMonatNormal < 2) Then
                MainPage.NumSpaltenPortraitMonatNormal = 2
                txtPortColsNorm.Text = MainPage.NumSpaltenPortraitMonatNormal.ToString
            End If
            If (MainPage.NumSpaltenPortraitMonatNormal > 7) Then
                MainPage.NumSpaltenPortraitMonatNormal = 7
                txtPortColsNorm.Text = MainPage.NumSpaltenPortraitMonatNormal.ToString
            End If
        Else
            txtPortColsNorm.Text = MainPage.NumSpaltenPortraitMonatNormal.ToString
        End If
        ' Runs on every path, valid input or not, and undoes DisableSaveButton on the same
        ' Buttons(0).
        Dim but = ApplicationBar.Buttons(0)
        Dim CurbuttonMonat As ApplicationBarIconButton = CType(but, ApplicationBarIconButton)
        CurbuttonMonat.IsEnabled = True

    End Sub
    ''' <summary>
    ''' Same pattern as the normal-column check, but the lower bound is 1, so "0" becomes 1.
    ''' </summary>
    Private Sub ValidateMonthColumnsTall(sender As Object, e As System.Windows.RoutedEventArgs)

        If (isInteger(NoteBox.Text, NumberStyles.Integer)) Then
            MainPage.NumSpaltenPortraitMonatHoch = Integer.Parse(NoteBox.Text)
            If (MainPage.NumSpaltenPortraitMonatHoch < 1) Then
                MainPage.NumSpaltenPortraitMonatHoch = 1
                NoteBox.Text = MainPage.NumSpaltenPortraitMonatHoch.ToString
            End If
            If (MainPage.NumSpaltenPortraitMonatHoch > 7) Then
                MainPage.NumSpaltenPortraitMonatHoch = 7
                NoteBox.Text = MainPage.NumSpaltenPortraitMonatHoch.ToString
            End If
        Else
            NoteBox.Text = MainPage.NumSpaltenPortraitMonatHoch.ToString
        End If
        Dim but = ApplicationBar.Buttons(0)
        Dim CurbuttonMonat As ApplicationBarIconButton = CType(but, ApplicationBarIconButton)
        CurbuttonMonat.IsEnabled = True

    End Sub
    ''' <summary>
    ''' The upper bound is MainPage.CurZeilenMonat, not a fixed number. For example, with
    ''' CurZeilenMonat = 6, "10" becomes 6. The upper check runs after the lower one, so it wins if
    ''' CurZeilenMonat is below 2.
    ''' </summary>
    Private Sub ValidateMonthRowsNormal(sender As Object, e As System.Windows.RoutedEventArgs)

        If (isInteger(txtPortRowsNorm.Text, NumberStyles.Integer)) Then
            MainPage.NumZeilenPortraitMonatNormal = Integer.Parse(txtPortRowsNorm.Text)
            If (MainPage.NumZeilenPortraitMonatNormal < 2) Then
                MainPage.NumZeilenPortraitMonatNormal = 2
                txtPortRowsNorm.Text = MainPage.NumZeilenPortraitMonatNormal.ToString
            End If
            If (MainPage.NumZeilenPortraitMonatNormal > MainPage.CurZeilenMonat) Then
                MainPage.NumZeilenPortraitMonatNormal = MainPage.CurZeilenMonat
                txtPortRowsNorm.Text = MainPage.NumZeilenPortraitMonatNormal.ToString
            End If
        Else
            txtPortRowsNorm.Text = MainPage.NumZeilenPortraitMonatNormal.ToString
        End If
        Dim but = ApplicationBar.Buttons(0)
        Dim CurbuttonMonat As ApplicationBarIconButton = CType(but, ApplicationBarIconButton)
        CurbuttonMonat.IsEnabled = True

    End Sub
    ''' <summary>
    ''' Same as ValidateMonthRowsNormal, applied to txtPortRowsZoomed and
    ''' NumZeilenPortraitMonatHoch, with the same bounds of 2..CurZeilenMonat.
    ''' </summary>
    Private Sub ValidateMonthRowsTall(sender As Object, e As System.Windows.RoutedEventArgs)

        If (isInteger(txtPortRowsZoomed.Text, NumberStyles.Integer)) Then
            MainPage.NumZeilenPortraitMonatHoch = Integer.Parse(txtPortRowsZoomed.Text)
            If (MainPage.NumZeilenPortraitMonatHoch < 2) Then
                MainPage.NumZeilenPortraitMonatHoch = 2
                txtPortRowsZoomed.Text = MainPage.NumZeilenPortraitMonatHoch.ToString
            End If
            If (MainPage.NumZeilenPortraitMonatHoch > MainPage.CurZeilenMonat) Then
                MainPage.NumZeilenPortraitMonatHoch = MainPage.CurZeilenMonat
                txtPortRowsZoomed.Text = MainPage.NumZeilenPortraitMonatHoch.ToString
            End If
        Else
            txtPortRowsZoomed.Text = MainPage.NumZeilenPortraitMonatHoch.ToString
        End If
        Dim but = ApplicationBar.Buttons(0)
        Dim CurbuttonMonat As ApplicationBarIconButton = CType(but, ApplicationBarIconButton)
        CurbuttonMonat.IsEnabled = True

    End Sub

    ''' <summary>
    ''' Counterpart to the validators above: sets IsEnabled to False on the button they re-enable.
    ''' </summary>
    Private Sub DisableSaveButton(sender As Object, e As System.Windows.Input.GestureEventArgs)
        Dim but = ApplicationBar.Buttons(0)
        Dim CurbuttonWoche As ApplicationBarIconButton = CType(but, ApplicationBarIconButton)
        CurbuttonWoche.IsEnabled = False

    End Sub


    ''' <summary>
    ''' The five SelectStartView handlers map the radio buttons to codes 0 to 4 in
    ''' MainPage.StartWithWeekView. Each handler stores its code only when its own radio is checked,
    ''' but sets DataChanged every time it runs.
    ''' </summary>
    Private Sub SelectStartView0(sender As Object, e As System.Windows.RoutedEventArgs)
        ' IsChecked is a nullable Boolean. Comparing it to True treats Nothing as not checked.
        If (SetStartNormalRadio.IsChecked = True) Then : MainPage.StartWithWeekView = 0 : End If
        DataChanged = True

    End Sub

    Private Sub SelectStartView1(sender As Object, e As System.Windows.RoutedEventArgs)
        If (SetStartWeekRadio.IsChecked = True) Then : MainPage.StartWithWeekView = 1 : End If
        DataChanged = True

    End Sub

    Private Sub SelectStartView2(sender As Object, e As System.Windows.RoutedEventArgs)
        If (SetStartMonthRadio.IsChecked = True) Then : MainPage.StartWithWeekView = 2 : End If
        DataChanged = True

    End Sub

    Private Sub SelectStartView3(sender As Object, e As System.Windows.RoutedEventArgs)
        If (SetStartWeekGraphRadio.IsChecked = True) Then : MainPage.StartWithWeekView = 3 : End If
        DataChanged = True

    End Sub

    Private Sub SelectStartView4(sender As Object, e As System.Windows.RoutedEventArgs)
        If (SetStartDayGraphRadio.IsChecked = True) Then : MainPage.StartWithWeekView = 4 : End If
        DataChanged = True

    End Sub

    ''' <summary>
    ''' CInt converts the text and rounds halves to even, so "2.5" gives 2 and "3.5" gives 4. The
    ''' rounded number is written back to the box. There is no range clamp, so a negative integer is
    ''' stored as typed.
    ''' </summary>
    Private Sub ValidateHorizonBack(sender As Object, e As System.Windows.RoutedEventArgs) Handles SetHorizonBackBox.LostFocus
        Try
            Dim dummy As Integer
            dummy = CInt(SetHorizonBackBox.Text)
            SetHorizonBackBox.Text = dummy.ToString
            MainPage.HorizonBack = dummy
        Catch
            ' Text that cannot be converted, or that overflows, resets the box and
            ' MainPage.HorizonBack to 1.
            SetHorizonBackBox.Text = "1"
            MainPage.HorizonBack = 1
        End Try
    End Sub

#End Region

#Region "Timeslot"

    ''' <summary>
    ''' Marks the settings page as the color target and seeds MainPage.SelectedColor with the
    ''' current standard week color before navigating to /Colors.xaml.
    ''' </summary>
    Private Sub OpenWeekStandardColor(sender As Object, e As System.Windows.Input.GestureEventArgs) Handles SetWeekStandardColorPanel.Tap
        _colorTarget = "settings"
        MainPage.SelectedColor = MainPage.colorWeekStandard
        Me.NavigationService.Navigate(New Uri("/Colors.xaml", UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Same as OpenWeekStandardColor, but seeds SelectedColor with colorWeekFullday.
    ''' </summary>
    Private Sub OpenWeekFullDayColor(sender As Object, e As System.Windows.Input.GestureEventArgs)
        _colorTarget = "settings"
        MainPage.SelectedColor = MainPage.colorWeekFullday
        Me.NavigationService.Navigate(New Uri("/Colors.xaml", UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Same pattern, seeded with colorWeekFortsetzung.
    ''' </summary>
    Private Sub OpenWeekContinuationColor(sender As Object, e As System.Windows.Input.GestureEventArgs)
        _colorTarget = "settings"
        MainPage.SelectedColor = MainPage.colorWeekFortsetzung
        Me.NavigationService.Navigate(New Uri("/Colors.xaml", UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Same pattern, seeded with MainPage.TileColor.
    ''' </summary>
    Private Sub OpenTileColor(sender As Object, e As System.Windows.Input.GestureEventArgs)
        _colorTarget = "settings"
        MainPage.SelectedColor = MainPage.TileColor
        Me.NavigationService.Navigate(New Uri("/Colors.xaml", UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Stores the start hour as a Double. A negative value becomes 0. A value at or past
    ''' DisplayEnde becomes DisplayEnde - 4. For example, with DisplayEnde = 18, "20" becomes 14.
    ''' Non-integer text changes nothing, and the box keeps what was typed.
    ''' </summary>
    Private Sub ValidateDisplayStart(sender As Object, e As System.Windows.RoutedEventArgs)

        Dim dummy As Double
        If (isInteger(SetStartDisplayTextBox.Text, NumberStyles.Integer)) Then
            dummy = Integer.Parse(SetStartDisplayTextBox.Text)
            If (dummy < 0) Then : dummy = 0 : SetStartDisplayTextBox.Text = "0" : End If
            If (dummy >= MainPage.DisplayEnde) Then : dummy = MainPage.DisplayEnde - 4 : SetStartDisplayTextBox.Text = dummy.ToString : End If
            MainPage.DisplayStart = dummy
        End If
    End Sub
    ''' <summary>
    ''' Caps the end at 24 first, then enforces the span from DisplayStart. Non-integer text leaves
    ''' DisplayEnde and the box untouched.
    ''' </summary>
    Private Sub ValidateDisplayEnd(sender As Object, e As System.Windows.RoutedEventArgs)

        Dim dummy As Double
        If (isInteger(SetEndDisplayTextBox.Text, NumberStyles.Integer)) Then
            dummy = Integer.Parse(SetEndDisplayTextBox.Text)
            If (dummy > 24) Then : dummy = 24 : SetEndDisplayTextBox.Text = dummy.ToString : End If
            ' The four-hour span from DisplayStart is kept as far as the cap at 24 allows. For
            ' example, with a start of 8, typing 10 gives 12; with a start of 22, any value gives 24.
            If (dummy <= MainPage.DisplayStart + 4) Then : dummy = Math.Min(MainPage.DisplayStart + 4, 24) : SetEndDisplayTextBox.Text = dummy.ToString : End If
            MainPage.DisplayEnde = dummy
        End If
    End Sub

    ''' <summary>
    ''' Clamps to 5..7, so "3" becomes 5 and "9" becomes 7. Unlike the start and end checks, invalid
    ''' text resets the value to 7 instead of keeping the old one.
    ''' </summary>
    Private Sub ValidateDaysPerWeek(sender As Object, e As System.Windows.RoutedEventArgs)

        Dim dummy As Integer
        If (isInteger(SetDisplayDaysPerWeekBox.Text, NumberStyles.Integer)) Then
            dummy = Integer.Parse(SetDisplayDaysPerWeekBox.Text)
            If (dummy > 7) Then : dummy = 7 : SetDisplayDaysPerWeekBox.Text = dummy.ToString : End If
            If (dummy < 5) Then : dummy = 5 : SetDisplayDaysPerWeekBox.Text = dummy.ToString : End If
            MainPage.DisplayDaysPerWeek = dummy
        Else
            MainPage.DisplayDaysPerWeek = 7
            SetDisplayDaysPerWeekBox.Text = MainPage.DisplayDaysPerWeek.ToString
        End If

    End Sub
#End Region

#Region "Fontsize"
    ''' <summary>
    ''' Clamps the month font size to 6..36 and then copies the final value into Weekfontsize, so
    ''' both always end up equal after a valid entry.
    ''' </summary>
    Private Sub ValidateMonthFontSize(sender As Object, e As System.Windows.RoutedEventArgs)
        If isInteger(SetMonthFontSizeBox.Text, NumberStyles.Integer) Then
            MainPage.Monthfontsize = Integer.Parse(SetMonthFontSizeBox.Text)
            ' In a single-line If, every statement after a colon belongs to the If. The box is
            ' therefore rewritten only when the value was clamped.
            If (MainPage.Monthfontsize > 36) Then MainPage.Monthfontsize = 36 : SetMonthFontSizeBox.Text = MainPage.Monthfontsize.ToString()
            If (MainPage.Monthfontsize < 6) Then MainPage.Monthfontsize = 6 : SetMonthFontSizeBox.Text = MainPage.Monthfontsize.ToString()
            'als Konsequenz ebenfalls die Größe für die Week einsetzen
            MainPage.Weekfontsize = MainPage.Monthfontsize
        End If
    End Sub
    ''' <summary>
    ''' Same 6..36 clamp for the day font size, with no effect on the other sizes.
    ''' </summary>
    Private Sub ValidateDayFontSize(sender As Object, e As System.Windows.RoutedEventArgs)
        If isInteger(SetDayFontSizeBox.Text, NumberStyles.Integer) Then
            MainPage.Dayfontsize = Integer.Parse(SetDayFontSizeBox.Text)
            If (MainPage.Dayfontsize > 36) Then MainPage.Dayfontsize = 36 : SetDayFontSizeBox.Text = MainPage.Dayfontsize.ToString()
            If (MainPage.Dayfontsize < 6) Then MainPage.Dayfontsize = 6 : SetDayFontSizeBox.Text = MainPage.Dayfontsize.ToString()
        End If
    End Sub
#End Region

#Region "Tiles"

    ''' <summary>
    ''' When the toggle is checked, sets _colorTarget and the target page from strings read through
    ''' ResourceVault.ReadEmbeddedString, then navigates. When it is unchecked, or IsChecked is
    ''' Nothing, it sets MainPage.ShowBackNormal to 0 and stays on the page.
    ''' </summary>
    Private Sub OpenNormalBackSettings(sender As Object, e As System.Windows.Input.GestureEventArgs)
        If (SetNormalTileToggle.IsChecked = True) Then
            _colorTarget = Localization.ResourceVault.ReadEmbeddedString(46706)
            Me.NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(46734), UriKind.Relative))
        Else
            MainPage.ShowBackNormal = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the all-day tile, clearing ShowBackAllday when the toggle is off.
    ''' </summary>
    Private Sub OpenAllDayBackSettings(sender As Object, e As System.Windows.Input.GestureEventArgs)
        If (SetAllDayTileToggle.IsChecked = True) Then
            _colorTarget = Localization.ResourceVault.ReadEmbeddedString(46792)
            Me.NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(46820), UriKind.Relative))
        Else
            MainPage.ShowBackAllday = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the month tile, clearing ShowBackMonat when the toggle is off.
    ''' </summary>
    Private Sub OpenMonthBackSettings(sender As Object, e As System.Windows.Input.GestureEventArgs)
        If (SetMonthTileToggle.IsChecked = True) Then
            _colorTarget = Localization.ResourceVault.ReadEmbeddedString(46878)
            Me.NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(46906), UriKind.Relative))
        Else
            MainPage.ShowBackMonat = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the week tile, clearing ShowBackWochen when the toggle is off.
    ''' </summary>
    Private Sub OpenWeekBackSettings(sender As Object, e As System.Windows.Input.GestureEventArgs)
        If (SetWeekTileToggle.IsChecked = True) Then
            _colorTarget = Localization.ResourceVault.ReadEmbeddedString(46964)
            Me.NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(46992), UriKind.Relative))
        Else
            MainPage.ShowBackWochen = 0
        End If
    End Sub
#End Region

End Class
