Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.UserData
Imports MyNextDays
Imports Xunit

' The pages share the phone's one frame, clock and report, so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Pages opened the way the phone opens them: the app's frame navigates to the page's URI.
''' </summary>
Public Class PagesTests

    <Fact>
    Public Sub TheBuyButtonShowsTheAppsPageInTheMarketplace()
        Dim started As New App()
        Dim page = Open("/BuyPage.xaml")
        ' The first Take empties the report of anything from opening the page, so the later Take
        ' holds only what the tap reported.
        HostReport.Take()

        Dim button = CType(page.FindName("btnBuy"), Button)
        ' The tap point is the button's centre in root-visual coordinates, because HostInput.Tap
        ' is given the root visual rather than the button.
        Dim middle = button.TransformToVisual(Application.Current.RootVisual).Transform(New Point(button.ActualWidth / 2, button.ActualHeight / 2))
        HostInput.Tap(Application.Current.RootVisual, middle.X, middle.Y)

        Assert.Equal({"MarketplaceDetailTask.Show ContentType=Applications ContentIdentifier=00000000-0000-0000-0000-000000000000"}, HostReport.Take())
    End Sub

    <Fact>
    Public Sub TheContactPageShowsTheContactsName()
        Dim started As New App()
        ' The contact is set on App.CurrentContact before the page opens, so the page can show its
        ' name.
        App.CurrentContact = New Contact With {.DisplayName = "Ann Lee"}

        Dim shown As New List(Of String)
        CollectTexts(Open("/ContactDetails.xaml"), shown)

        Assert.Equal({"Ann Lee"}, shown)
    End Sub

    Private Shared Function Open(uri As String) As FrameworkElement
        HostPhone.Frame.Navigate(New Uri(uri, UriKind.Relative))
        ' RunPending lets queued work finish before HostPhone.Page is read.
        HostClock.RunPending()
        Return HostPhone.Page
    End Function

    ''' <summary>
    ''' Walks the visual tree depth-first and collects each non-empty TextBlock text in tree order.
    ''' The contact test expects exactly one such text.
    ''' </summary>
    Private Shared Sub CollectTexts(element As DependencyObject, shown As List(Of String))
        Dim block = TryCast(element, TextBlock)
        If block IsNot Nothing AndAlso Not String.IsNullOrEmpty(block.Text) Then shown.Add(block.Text)
        For i = 0 To VisualTreeHelper.GetChildrenCount(element) - 1
            CollectTexts(VisualTreeHelper.GetChild(element, i), shown)
        Next
    End Sub
End Class
