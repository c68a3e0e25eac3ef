' Windows Phone page whose button opens the Marketplace details view for an application listing.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Tasks

Partial Public Class BuyPage
    Inherits PhoneApplicationPage
    Public Sub New()

        InitializeComponent()

    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim mpd As New MarketplaceDetailTask
        mpd.ContentType = MarketplaceContentType.Applications
        mpd.ContentIdentifier = "00000000-0000-0000-0000-000000000000"
        ' Launches the Marketplace app and leaves this page; no result comes back to it.
        mpd.Show()
    End Sub
End Class
