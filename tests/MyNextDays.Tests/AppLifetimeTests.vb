Imports Microsoft.Phone.Marketplace
Imports Microsoft.Phone.Shell
Imports MyNextDays
Imports Xunit

''' <summary>
''' The phone starts the app: it creates App (which loads App.xaml and its lifetime service), then
''' raises Launching or Activated.
''' </summary>
Public Class AppLifetimeTests

    <Fact>
    Public Sub LaunchMakesATrialCopyWhileTheMarketplaceHasNoPurchase()
        LicenseInformation.SetIsTrialForTest(True)
        Dim started As New App()

        HostPhone.Launch()

        Assert.True(App.IsTrial)
    End Sub

    <Fact>
    Public Sub ActivationLoadsTheViewModelItemsOnlyOnce()
        Dim started As New App()

        HostPhone.Activate()
        Dim loaded As Integer = App.ViewModel.Items.Count
        HostPhone.Activate()

        Assert.True(App.ViewModel.IsDataLoaded)
        Assert.True(loaded > 0)
        Assert.Equal(loaded, App.ViewModel.Items.Count)
    End Sub
End Class
