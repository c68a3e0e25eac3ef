' Lets the user pick a date that is shared with MainPage through its curDate field. On arrival the
' picker is loaded from MainPage.curDate, and every picker change writes the chosen date back to
' it. The shortcut buttons only set the picker's Value and rely on ValueChanged to store it. The
' app bar button, built in code with a localized label, leaves the page.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell

Partial Public Class DatePickerPage
    Inherits PhoneApplicationPage

    Private curDate As New Date()
    Dim appReviewReminder As String = "Menu for save and share"

    ' Constructor
    Public Sub New()
        InitializeComponent()
        AddHandler Me.mydatePicker.ValueChanged, AddressOf Me.mydatePicker_ValueChanged

        ' The resource lookup replaces the field's default text, so the button label follows the
        ' current culture.
        Dim local_manager = New System.Resources.ResourceManager("MyNextDays.My.Resources.AppResources", Reflection.Assembly.GetExecutingAssembly())
        appReviewReminder = local_manager.GetString("appReviewReminder")

        Dim appBarSchedulesBtn As New ApplicationBarIconButton(New Uri("/Assets/AppBar/save.png", UriKind.Relative))
        appBarSchedulesBtn.Text = appReviewReminder
        Me.ApplicationBar.Buttons.Add(appBarSchedulesBtn)

        AddHandler appBarSchedulesBtn.Click, AddressOf Me.AppBarSchedulesClick_Click
    End Sub
    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)
        ' Converting through ToShortDateString and back drops the time of day, so 5 March 14:30
        ' becomes 5 March 00:00.
        curDate = CDate(MainPage.curDate.ToShortDateString)

        Me.mydatePicker.Value = curDate

    End Sub
    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
    End Sub
    Sub mydatePicker_ValueChanged(ByVal sender As Object, ByVal e As DateTimeValueChangedEventArgs)
        curDate = CDate(Me.mydatePicker.Value)
        ' Storing the date in MainPage's shared field is what lets the main page see the selection
        ' after GoBack.
        MainPage.curDate = curDate
    End Sub


    Private Sub AppBarSchedulesClick_Click(e As Object, o As EventArgs)
        If App.IsTrial Then
            NavigationService.Navigate(New Uri("/BuyPage.xaml", UriKind.Relative))
        End If
        If (Me.NavigationService.CanGoBack) Then
            Me.NavigationService.GoBack()
        End If
    End Sub
    Private Sub btnThisMonth_Click(e As Object, o As RoutedEventArgs) Handles btnThisMonth.Click
        ' Adding 1 minus the day number gives the first of the month: on the 17th it adds -16.
        Dim startDate As Date = Date.Today.AddDays(0 - Date.Today.Day + 1)
        Me.mydatePicker.Value = startDate
    End Sub
    Private Sub btnNextMonth_Click(e As Object, o As RoutedEventArgs) Handles btnNextMonth.Click
        Dim totdaysnext As Integer = DateTime.DaysInMonth(Date.Today.Year, Date.Today.Month)
        ' On 17 April, a 30-day month, this adds 30 - 17 + 1 = 14 days, giving 1 May.
        Dim startDate As Date = Date.Today.AddDays((totdaysnext) - Date.Today.Day + 1)
        Me.mydatePicker.Value = startDate
    End Sub
    Private Sub btnThisWeek_Click(e As Object, o As RoutedEventArgs) Handles btnThisWeek.Click
        Dim startDate As Date = PivotWeek.FirstDayOfWeek(Date.Today)
        Me.mydatePicker.Value = startDate
    End Sub
    Private Sub btnNextWeek_Click(e As Object, o As RoutedEventArgs) Handles btnNextWeek.Click
        Dim startDate As Date = PivotWeek.FirstDayOfWeek(Date.Today)
        ' Seven days after the week start that PivotWeek.FirstDayOfWeek returns.
        Me.mydatePicker.Value = startDate.AddDays(7)
    End Sub
    Private Sub btnToday_Click(e As Object, o As RoutedEventArgs) Handles btnToday.Click
        Dim startDate As Date = Date.Today
        Me.mydatePicker.Value = startDate
    End Sub

End Class
