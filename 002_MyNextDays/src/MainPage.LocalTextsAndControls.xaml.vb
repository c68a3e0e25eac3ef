' Fills the page's title, label and unit-text fields from ResourceVault according to the current
' value of Kultur, and redirects away from one pivot item in trial mode. LokaleStringsSetzen reads
' Kultur twice: once to build a CultureInfo and once to pick the texts. OnPivotItemLoading runs on
' each LoadingPivotItem event. In trial mode it navigates to another page when one specific item
' is about to load.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Localization

Partial Public Class MainPage
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Kultur must already hold the language key before this is called, since it is only read here
    ''' and never changed. Each text comes from ResourceVault by a fixed numeric key.
    ''' </summary>
    Public Sub LokaleStringsSetzen()
        Dim culture As CultureInfo

        ' Select Case tests each Case in order and takes the first equal one, so the
        ' ReadEmbeddedString calls run only until a match is found. The CultureInfo constructor
        ' throws if the resulting name is not a culture the platform knows.
        Select Case Kultur
            Case ResourceVault.ReadEmbeddedString(18624)
                culture = New CultureInfo(ResourceVault.ReadEmbeddedString(18632))
            Case ResourceVault.ReadEmbeddedString(18646)
                culture = New CultureInfo(ResourceVault.ReadEmbeddedString(18654))
            Case ResourceVault.ReadEmbeddedString(18668)
                culture = New CultureInfo(ResourceVault.ReadEmbeddedString(18676))
            Case ResourceVault.ReadEmbeddedString(18690)
                culture = New CultureInfo(ResourceVault.ReadEmbeddedString(18698))
            Case Else
                ' Any Kultur value matching none of the four keys above falls back to this
                ' culture, so culture is always assigned before the Select ends.
                culture = New CultureInfo(ResourceVault.ReadEmbeddedString(18712))
        End Select

        ' The texts are chosen by a second, separate comparison whose keys are read independently
        ' of those in the culture switch above. The code does not tie the two switches together,
        ' so a Kultur value could get a specific culture but the fallback texts, or the reverse.
        Select Case Kultur
            Case ResourceVault.ReadEmbeddedString(18726)
                _agendaTitle = ResourceVault.ReadEmbeddedString(18734)
                _todayTitle = ResourceVault.ReadEmbeddedString(18776)
                _tomorrowTitle = ResourceVault.ReadEmbeddedString(18824)
                DaySingular = ResourceVault.ReadEmbeddedString(18866)
                DayPlural = ResourceVault.ReadEmbeddedString(18878)
                HoursPlural = ResourceVault.ReadEmbeddedString(18892)
                HourSingular = ResourceVault.ReadEmbeddedString(18912)
                _startDateText = ResourceVault.ReadEmbeddedString(18930)
                ' Only this branch assigns _endDateText and _monthTitle. Every other branch,
                ' including Case Else, leaves both fields holding whatever they held before the
                ' call.
                _endDateText = ResourceVault.ReadEmbeddedString(18966)
                _monthTitle = ResourceVault.ReadEmbeddedString(19010)
                MinutesSuffix = ResourceVault.ReadEmbeddedString(19052)
                TimeSuffix = ResourceVault.ReadEmbeddedString(19064)
                MidnightText = ResourceVault.ReadEmbeddedString(19092)
                RelativeSuffix = ResourceVault.ReadEmbeddedString(19114)
            Case ResourceVault.ReadEmbeddedString(19136)
                _agendaTitle = ResourceVault.ReadEmbeddedString(19144)
                _todayTitle = ResourceVault.ReadEmbeddedString(19194)
                _tomorrowTitle = ResourceVault.ReadEmbeddedString(19238)
                DaySingular = ResourceVault.ReadEmbeddedString(19288)
                DayPlural = ResourceVault.ReadEmbeddedString(19306)
                HoursPlural = ResourceVault.ReadEmbeddedString(19324)
                HourSingular = ResourceVault.ReadEmbeddedString(19336)
                MinutesSuffix = ResourceVault.ReadEmbeddedString(19348)
                _startDateText = ResourceVault.ReadEmbeddedString(19360)
                TimeSuffix = ResourceVault.ReadEmbeddedString(19396)
                MidnightText = ResourceVault.ReadEmbeddedString(19418)
                RelativeSuffix = ResourceVault.ReadEmbeddedString(19452)
            Case ResourceVault.ReadEmbeddedString(19468)
                _agendaTitle = ResourceVault.ReadEmbeddedString(19476)
                _todayTitle = ResourceVault.ReadEmbeddedString(19522)
                _tomorrowTitle = ResourceVault.ReadEmbeddedString(19568)
                DaySingular = ResourceVault.ReadEmbeddedString(19618)
                DayPlural = ResourceVault.ReadEmbeddedString(19632)
                HoursPlural = ResourceVault.ReadEmbeddedString(19648)
                HourSingular = ResourceVault.ReadEmbeddedString(19664)
                MinutesSuffix = ResourceVault.ReadEmbeddedString(19678)
                _startDateText = ResourceVault.ReadEmbeddedString(19690)
                TimeSuffix = ResourceVault.ReadEmbeddedString(19720)
                MidnightText = ResourceVault.ReadEmbeddedString(19742)
                RelativeSuffix = ResourceVault.ReadEmbeddedString(19774)
            Case ResourceVault.ReadEmbeddedString(19788)
                _agendaTitle = ResourceVault.ReadEmbeddedString(19796)
                _todayTitle = ResourceVault.ReadEmbeddedString(19818)
                _tomorrowTitle = ResourceVault.ReadEmbeddedString(19842)
                DaySingular = ResourceVault.ReadEmbeddedString(19866)
                DayPlural = ResourceVault.ReadEmbeddedString(19874)
                HoursPlural = ResourceVault.ReadEmbeddedString(19882)
                HourSingular = ResourceVault.ReadEmbeddedString(19892)
                MinutesSuffix = ResourceVault.ReadEmbeddedString(19902)
                _startDateText = ResourceVault.ReadEmbeddedString(19912)
                TimeSuffix = ResourceVault.ReadEmbeddedString(19924)
                MidnightText = ResourceVault.ReadEmbeddedString(19934)
                RelativeSuffix = ResourceVault.ReadEmbeddedString(19942)
            Case Else
                ' Fallback texts for any Kultur value that matches none of the four keys above.
                ' This branch sets the same twelve fields as the three named branches before it.
                _agendaTitle = ResourceVault.ReadEmbeddedString(19952)
                _todayTitle = ResourceVault.ReadEmbeddedString(19988)
                _tomorrowTitle = ResourceVault.ReadEmbeddedString(20026)
                DaySingular = ResourceVault.ReadEmbeddedString(20068)
                DayPlural = ResourceVault.ReadEmbeddedString(20080)
                HoursPlural = ResourceVault.ReadEmbeddedString(20094)
                HourSingular = ResourceVault.ReadEmbeddedString(20110)
                MinutesSuffix = ResourceVault.ReadEmbeddedString(20124)
                _startDateText = ResourceVault.ReadEmbeddedString(20136)
                TimeSuffix = ResourceVault.ReadEmbeddedString(20158)
                MidnightText = ResourceVault.ReadEmbeddedString(20172)
                RelativeSuffix = ResourceVault.ReadEmbeddedString(20190)
        End Select
    End Sub

    Private Sub OnPivotItemLoading(sender As Object, e As PivotItemEventArgs) Handles PivotMain.LoadingPivotItem

        ' Outside trial mode the handler does nothing, so every item loads normally.
        If App.IsTrial = True Then

            ' Items are told apart by their Name, compared against a key from ResourceVault. If
            ' the item's name no longer equals that key, the redirect never fires.
            Select Case CType(e.Item, PivotItem).Name

                Case ResourceVault.ReadEmbeddedString(20208)
                    ' The target is a relative page URI, so NavigationService resolves it inside
                    ' the app. Nothing here cancels the pivot item's own loading.
                    NavigationService.Navigate(New Uri(ResourceVault.ReadEmbeddedString(20228), UriKind.Relative))
            End Select

        End If

    End Sub

End Class
