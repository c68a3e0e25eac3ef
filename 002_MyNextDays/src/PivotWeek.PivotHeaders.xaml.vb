' Fills the headers of the four pivot items on the week page whenever the pivot selection changes,
' using the shared MainPage.curWeek and MainPage.StartDatum. Each header comes from a day offset
' added to FirstDayOfWeek(StartDatum), passed to GetIsoWeek, reduced by one, and split into week
' and year digits. The name of the selected item decides which item gets which offset. curWeek is
' only read here, so the headers show curWeek as it stands when the event fires.
Imports System.Windows.Navigation
Imports Microsoft.Phone.Shell
Imports System.Windows.Threading
Imports System.IO.IsolatedStorage
Imports System.Windows

Partial Public Class PivotWeek
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    ''' <summary>
    ''' The four items form a ring in the order myPivotItem1, _weekTwoItem, _weekThreeItem,
    ''' _weekFourItem. The selected item shows curWeek, the next two show curWeek + 1 and + 2, and the one
    ''' before shows curWeek - 1, so a swipe either way reaches an item that already has its header.
    ''' Items with other names change nothing.
    ''' </summary>
    Private Sub OnPivotSelectionChanged(ByVal sender As Object, ByVal e As Microsoft.Phone.Controls.PivotItemEventArgs)
        ' The XAML name of the newly selected item picks the rotation; every case uses the same
        ' four offsets and only changes which item receives each one.
        Select Case DirectCast(e.Item, FrameworkElement).Name
            Case "P1Woche"
                ' This only requests navigation to the pro page; the method does not return, so
                ' the headers below are still rewritten in trial mode.
                If App.IsTrial = True Then NavigationService.Navigate(New Uri("/Mwp;component/ProPage.xaml", UriKind.Relative))
                ' The offset is curWeek * 7 - 1 days past FirstDayOfWeek(StartDatum): for curWeek
                ' 2 that is 13 days, and for curWeek 0 it is -1, one day before that first day.
                Dim DateAdSt As Integer = MainPage.curWeek * 7 - 1
                Dim NeueWoNu As Integer = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                ' Substring(4, 2) and Substring(0, 4) need at least six digits with the year
                ' first: a value of 202512 becomes 202511 after the minus one and is shown as "11,
                ' 2025".
                myPivotItem1.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                ' (curWeek + 1) * 7 - 1 lands exactly seven days after the previous date, so each
                ' following header is one week on.
                DateAdSt = (MainPage.curWeek + 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekTwoItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 2) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekThreeItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                ' For the item before, curWeek 0 gives -8 days, which reaches back before the
                ' first day of the start week.
                DateAdSt = (MainPage.curWeek - 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekFourItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
            ' Same ring as P1Woche, turned by one so _weekTwoItem shows curWeek.
            Case "Ppluss1"
                Dim DateAdSt As Integer = MainPage.curWeek * 7 - 1
                Dim NeueWoNu As Integer = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekTwoItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekThreeItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 2) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekFourItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                ' Going backwards round the ring, myPivotItem1 is the item before _weekTwoItem, so
                ' it gets curWeek - 1.
                DateAdSt = (MainPage.curWeek - 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                myPivotItem1.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
            ' Ring turned by two: _weekThreeItem shows curWeek, _weekFourItem and myPivotItem1 get
            ' +1 and +2, and _weekTwoItem gets curWeek - 1.
            Case "Ppluss2"
                Dim DateAdSt As Integer = MainPage.curWeek * 7 - 1
                Dim NeueWoNu As Integer = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekThreeItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekFourItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 2) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                myPivotItem1.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek - 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekTwoItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
            ' Ring turned by three: _weekFourItem shows curWeek, the ring wraps so myPivotItem1
            ' and _weekTwoItem take +1 and +2, and _weekThreeItem takes -1.
            Case "PMinus1"
                Dim DateAdSt As Integer = MainPage.curWeek * 7 - 1
                Dim NeueWoNu As Integer = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekFourItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                myPivotItem1.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek + 2) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekTwoItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
                DateAdSt = (MainPage.curWeek - 1) * 7 - 1
                NeueWoNu = GetIsoWeek(FirstDayOfWeek(MainPage.StartDatum).AddDays(DateAdSt)) - 1
                _weekThreeItem.Header = NeueWoNu.ToString.Substring(4, 2) & ", " & NeueWoNu.ToString.Substring(0, 4)
        End Select
    End Sub
End Class
