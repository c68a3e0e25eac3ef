' Lets the user pick a colour and stores it in the shared MainPage.SelectedColor, with rctCurColor
' showing it as a preview. The labels come from MainPage.Kultur. The colour is set either from the
' colour picker or from the phone's accent brush, through a menu item or the radio button.
' ColorChanged is reset on each visit so the Accept button can tell whether anything was picked.
' Leaving the page always sets Settings.DataChanged.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports Coding4Fun.Phone.Controls
Imports System.Windows.Media

Partial Public Class Colors
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Starts in English and is replaced with the localized text on each visit in OnNavigatedTo.
    ''' </summary>
    Dim SelectDefault As String = "Select your favorite theme color"
    Dim TextDone As String = "Accept"
    Dim SelectColor As String = "The current color"
    ''' <summary>
    ''' True once the user picks a colour during the current visit. OnNavigatedTo clears it.
    ''' </summary>
    Dim ColorChanged As Boolean = False

    ' Constructor
    Public Sub New()
        InitializeComponent()

        ' Cultures are matched exactly, so for example "de-AT" falls to Case Else and gets the
        ' English label.
        Select Case MainPage.Kultur
            Case "de-DE"
                TextDone = "Annehmen"
            Case "it-IT"
                TextDone = "Accogliere"
            Case "nl-NL"
                TextDone = "Accepteer"
            Case "fr-FR"
                TextDone = "Accepter"
            Case Else
                TextDone = "Accept"
        End Select

        ' The button is built in code so its label can use the localized TextDone. The constructor
        ' runs once per page instance, so only one button and handler are added.
        Dim OK_appbarButton As New ApplicationBarIconButton(New Uri("/Images/AppBar/check.png", UriKind.Relative))
        OK_appbarButton.Text = TextDone
        Me.ApplicationBar.Buttons.Add(OK_appbarButton)
        AddHandler OK_appbarButton.Click, AddressOf AppBarOK_Click

    End Sub

    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)
        ' Cleared so that a pick from an earlier visit does not count as a change in this one.
        ColorChanged = False

        ' Shows the shared colour as it was on entry. If none is set yet, the preview gets
        ' Nothing.
        rctCurColor.Fill = MainPage.SelectedColor

        Select Case MainPage.Kultur
            Case "de-DE"
                SelectDefault = "Wähle deine Favoriten Farbe für dein Theme"
            Case "it-IT"
                SelectDefault = "Seleziona il vostro colore preferito per il vostro tema"
            Case "nl-NL"
                SelectDefault = "Selecteer uw favoriete kleur voor uw thema"
            Case "fr-FR"
                SelectDefault = "Sélectionnez votre couleur préférée pour votre thème"
            Case Else
                SelectDefault = "Select your favorite theme color"
        End Select
        txtLabel.Text = SelectDefault
    End Sub

    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedFrom(e)
        ' Set on every departure, including Back and cases where no colour changed.
        Settings.DataChanged = True
    End Sub

    Private Sub AppBarOK_Click(ByVal e As Object, ByVal o As EventArgs)
        ' Accepting with no pick in this visit keeps the colour shown on entry; only when there is
        ' none does it set MainPage.White.
        If ColorChanged = False AndAlso MainPage.SelectedColor Is Nothing Then
            MainPage.SelectedColor = MainPage.White
        End If
        ' When there is no back entry the page stays open, even though the colour was already
        ' applied.
        If NavigationService.CanGoBack Then
            NavigationService.GoBack()
        End If
    End Sub

    Public Sub picker_ColorChanged(ByVal sender As Object, ByVal Color As System.Windows.Media.Color)
        ColorChanged = True
        MainPage.SelectedColor = New SolidColorBrush(Color)
        rctCurColor.Fill = MainPage.SelectedColor
        ' A custom colour replaces the accent choice, so the radio button is cleared to match.
        radThemecolor.IsChecked = False
    End Sub

    Private Sub ThemecolorMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ColorChanged = True
        ' The theme's accent brush comes from application resources. The shared colour then refers
        ' to the same brush object as the preview.
        rctCurColor.Fill = Application.Current.Resources("PhoneAccentBrush")
        MainPage.SelectedColor = rctCurColor.Fill
    End Sub


    Private Sub radThemecolor_Tap(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs) Handles radThemecolor.Tap
        ' The tap only applies the accent when it leaves the radio button checked.
        If radThemecolor.IsChecked Then
            ColorChanged = True
            rctCurColor.Fill = Application.Current.Resources("PhoneAccentBrush")
            MainPage.SelectedColor = rctCurColor.Fill
        End If
    End Sub


End Class
