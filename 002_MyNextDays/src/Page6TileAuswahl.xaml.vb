' Lets the user choose, for one of four settings picked by the pageType query value, whether a
' group of four options is enabled and which option is selected. The choice is stored as an
' integer from 0 to 4 in a matching shared MainPage field. OnNavigatedTo loads that field into the
' radBackNormalKachel toggle and four radio buttons. OnNavigatedFrom turns the controls back into
' the integer, so the setting is saved whenever the page is left, whether by the app bar check
' button or the hardware back key. typPage is the state the two overrides share, so a value is
' written back to the same field it was read from.
Option Explicit On
Option Strict On
#Region "Using"
Imports Microsoft.Phone.Controls
Imports System.Windows.Navigation
Imports System.Windows
Imports Microsoft.Phone.Shell
Imports System
Imports System.Windows.Controls
#End Region

Partial Public Class Page6TileAuswahl
    ''' <summary>
    ''' Label for the app bar button; the constructor always replaces this initial value, because
    ''' its Case Else covers every culture not listed.
    ''' </summary>
    Private TextDone As String = "BUTTON_TEXT_DEFAULT"
    ''' <summary>
    ''' Holds the pageType query value from OnNavigatedTo so that OnNavigatedFrom writes to the same
    ''' MainPage field; it is Nothing before the first navigation.
    ''' </summary>
    Private typPage As String

#Region "Constructor"
    Public Sub New()
        InitializeComponent()
        ' Picks the button label from the shared MainPage.Kultur string; an unmatched or empty
        ' value falls to the Case Else label.
        Select Case MainPage.Kultur
            Case "CULTURE_1"
                TextDone = "BUTTON_TEXT_1"
            Case "CULTURE_2"
                TextDone = "BUTTON_TEXT_2"
            Case "CULTURE_3"
                TextDone = "BUTTON_TEXT_3"
            Case "CULTURE_4"
                TextDone = "BUTTON_TEXT_4"
            Case Else
                TextDone = "BUTTON_TEXT_OTHER"
        End Select
        ' Creating the button in code lets its Text take the culture-dependent value chosen above.
        Dim aba As New ApplicationBarIconButton(New Uri("/Images/appbar.check.rest.png", UriKind.Relative))
        aba.Text = TextDone
        ApplicationBar.Buttons.Add(aba)
        ' The handler is attached once per page instance, when the constructor runs.
        AddHandler aba.Click, AddressOf appbtn_click
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' The check button only navigates back. Saving is left to OnNavigatedFrom, which runs on any
    ''' departure, so this button and the hardware back key store the same result.
    ''' </summary>
    Private Sub appbtn_click(ByVal sender As Object, ByVal e As EventArgs)
        ' GoBack throws when the journal has no back entry, so on a page with no previous page the
        ' tap does nothing.
        If NavigationService.CanGoBack Then
            NavigationService.GoBack()
        End If
    End Sub
#End Region

    Protected Overrides Sub OnNavigatedTo(ByVal e As NavigationEventArgs)
        MyBase.OnNavigatedTo(e)

        ' The pageType key must be present in the navigation URI. A value other than nrml, allday,
        ' monat or woche matches no case below, leaves every control as declared in markup, and
        ' causes nothing to be saved on leaving.
        Me.typPage = NavigationContext.QueryString("pageType")

        ' Each case maps one MainPage field onto the same five controls. A value of 0 or less
        ' unchecks radBackNormalKachel and collapses the radio buttons. Values 1 to 4 check it,
        ' show the radio buttons and select radBackNormal, radBackAllday, radBackMonat or
        ' radBackWochen in that order. For example, ShowBackMonat = 3 under monat checks only
        ' radBackMonat. A value above 4 shows the radio buttons but checks none of them from code.
        Select Case typPage
            Case "nrml"
                If MainPage.ShowBackNormal > 0 Then
                    radBackNormalKachel.IsChecked = True
                    radBackNormal.Visibility = Windows.Visibility.Visible
                    radBackAllday.Visibility = Windows.Visibility.Visible
                    radBackMonat.Visibility = Windows.Visibility.Visible
                    radBackWochen.Visibility = Windows.Visibility.Visible
                    ' Every branch sets all four IsChecked values, so no selection left over from
                    ' the markup stays next to the stored one.
                    Select Case MainPage.ShowBackNormal
                        Case 1
                            radBackNormal.IsChecked = True
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 2
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = True
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 3
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = True
                            radBackWochen.IsChecked = False
                        Case 4
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = True
                    End Select
                Else
                    ' The hidden radio buttons keep whatever IsChecked state they had;
                    ' OnNavigatedFrom ignores them while the toggle is unchecked.
                    radBackNormalKachel.IsChecked = False
                    radBackNormal.Visibility = Windows.Visibility.Collapsed
                    radBackAllday.Visibility = Windows.Visibility.Collapsed
                    radBackMonat.Visibility = Windows.Visibility.Collapsed
                    radBackWochen.Visibility = Windows.Visibility.Collapsed
                End If
            ' Same mapping as the nrml case, driven by ShowBackAllday.
            Case "allday"
                If MainPage.ShowBackAllday > 0 Then
                    radBackNormalKachel.IsChecked = True
                    radBackNormal.Visibility = Windows.Visibility.Visible
                    radBackAllday.Visibility = Windows.Visibility.Visible
                    radBackMonat.Visibility = Windows.Visibility.Visible
                    radBackWochen.Visibility = Windows.Visibility.Visible
                    Select Case MainPage.ShowBackAllday
                        Case 1
                            radBackNormal.IsChecked = True
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 2
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = True
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 3
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = True
                            radBackWochen.IsChecked = False
                        Case 4
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = True
                    End Select
                Else
                    radBackNormalKachel.IsChecked = False
                    radBackNormal.Visibility = Windows.Visibility.Collapsed
                    radBackAllday.Visibility = Windows.Visibility.Collapsed
                    radBackMonat.Visibility = Windows.Visibility.Collapsed
                    radBackWochen.Visibility = Windows.Visibility.Collapsed
                End If
            ' Same mapping, driven by ShowBackMonat.
            Case "monat"
                If MainPage.ShowBackMonat > 0 Then
                    radBackNormalKachel.IsChecked = True
                    radBackNormal.Visibility = Windows.Visibility.Visible
                    radBackAllday.Visibility = Windows.Visibility.Visible
                    radBackMonat.Visibility = Windows.Visibility.Visible
                    radBackWochen.Visibility = Windows.Visibility.Visible
                    Select Case MainPage.ShowBackMonat
                        Case 1
                            radBackNormal.IsChecked = True
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 2
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = True
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 3
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = True
                            radBackWochen.IsChecked = False
                        Case 4
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = True
                    End Select
                Else
                    radBackNormalKachel.IsChecked = False
                    radBackNormal.Visibility = Windows.Visibility.Collapsed
                    radBackAllday.Visibility = Windows.Visibility.Collapsed
                    radBackMonat.Visibility = Windows.Visibility.Collapsed
                    radBackWochen.Visibility = Windows.Visibility.Collapsed
                End If
            ' Same mapping, driven by ShowBackWochen.
            Case "woche"
                If MainPage.ShowBackWochen > 0 Then
                    radBackNormalKachel.IsChecked = True
                    radBackNormal.Visibility = Windows.Visibility.Visible
                    radBackAllday.Visibility = Windows.Visibility.Visible
                    radBackMonat.Visibility = Windows.Visibility.Visible
                    radBackWochen.Visibility = Windows.Visibility.Visible
                    Select Case MainPage.ShowBackWochen
                        Case 1
                            radBackNormal.IsChecked = True
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 2
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = True
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = False
                        Case 3
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = True
                            radBackWochen.IsChecked = False
                        Case 4
                            radBackNormal.IsChecked = False
                            radBackAllday.IsChecked = False
                            radBackMonat.IsChecked = False
                            radBackWochen.IsChecked = True
                    End Select
                Else
                    radBackNormalKachel.IsChecked = False
                    radBackNormal.Visibility = Windows.Visibility.Collapsed
                    radBackAllday.Visibility = Windows.Visibility.Collapsed
                    radBackMonat.Visibility = Windows.Visibility.Collapsed
                    radBackWochen.Visibility = Windows.Visibility.Collapsed
                End If
        End Select

    End Sub

    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedFrom(e)
        ' This reverses the mapping in OnNavigatedTo. IsChecked is a nullable Boolean, so a test
        ' against True fails for both False and Nothing. The radio buttons are tested in the order
        ' Normal, Allday, Monat, and the Else yields 4 even when none is checked. For example,
        ' with the toggle on and no option selected, 4 is stored, and a loaded value above 4 that
        ' was left untouched also comes back as 4.
        Select Case typPage
            Case "nrml"
                If radBackNormalKachel.IsChecked = True Then
                    If radBackNormal.IsChecked = True Then
                        MainPage.ShowBackNormal = 1
                    ElseIf radBackAllday.IsChecked = True Then
                        MainPage.ShowBackNormal = 2
                    ElseIf radBackMonat.IsChecked = True Then
                        MainPage.ShowBackNormal = 3
                    Else
                        MainPage.ShowBackNormal = 4
                    End If
                Else
                    ' With the toggle off, 0 is stored regardless of which radio button is still
                    ' checked.
                    MainPage.ShowBackNormal = 0
                End If
            ' Writes ShowBackAllday, the field OnNavigatedTo read for allday, with the same 0 to 4
            ' encoding.
            Case "allday"
                If radBackNormalKachel.IsChecked = True Then
                    If radBackNormal.IsChecked = True Then
                        MainPage.ShowBackAllday = 1
                    ElseIf radBackAllday.IsChecked = True Then
                        MainPage.ShowBackAllday = 2
                    ElseIf radBackMonat.IsChecked = True Then
                        MainPage.ShowBackAllday = 3
                    Else
                        MainPage.ShowBackAllday = 4
                    End If
                Else
                    MainPage.ShowBackAllday = 0
                End If
            ' Writes ShowBackMonat for monat, using the same encoding.
            Case "monat"
                If radBackNormalKachel.IsChecked = True Then
                    If radBackNormal.IsChecked = True Then
                        MainPage.ShowBackMonat = 1
                    ElseIf radBackAllday.IsChecked = True Then
                        MainPage.ShowBackMonat = 2
                    ElseIf radBackMonat.IsChecked = True Then
                        MainPage.ShowBackMonat = 3
                    Else
                        MainPage.ShowBackMonat = 4
                    End If
                Else
                    MainPage.ShowBackMonat = 0
                End If
            ' Writes ShowBackWochen for woche, using the same encoding.
            Case "woche"
                If radBackNormalKachel.IsChecked = True Then
                    If radBackNormal.IsChecked = True Then
                        MainPage.ShowBackWochen = 1
                    ElseIf radBackAllday.IsChecked = True Then
                        MainPage.ShowBackWochen = 2
                    ElseIf radBackMonat.IsChecked = True Then
                        MainPage.ShowBackWochen = 3
                    Else
                        MainPage.ShowBackWochen = 4
                    End If
                Else
                    MainPage.ShowBackWochen = 0
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the radio buttons' visibility in step with the toggle while the page is open, using
    ''' radBackNormalKachel.IsChecked as it reads at the time of the tap.
    ''' </summary>
    Private Sub Page6TileAuswahl_Tap(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles radBackNormalKachel.Tap
        If radBackNormalKachel.IsChecked = True Then
            radBackNormal.Visibility = Windows.Visibility.Visible
            radBackAllday.Visibility = Windows.Visibility.Visible
            radBackMonat.Visibility = Windows.Visibility.Visible
            radBackWochen.Visibility = Windows.Visibility.Visible
            ' Turning the toggle on selects radBackWochen by default, so leaving straight away
            ' stores 4, unless a button that comes earlier in OnNavigatedFrom's test order is
            ' still checked.
            radBackWochen.IsChecked = True
        Else
            ' Collapsing leaves the radio buttons' checked states unchanged; they count again only
            ' if the toggle is turned back on before leaving.
            radBackNormal.Visibility = Windows.Visibility.Collapsed
            radBackAllday.Visibility = Windows.Visibility.Collapsed
            radBackMonat.Visibility = Windows.Visibility.Collapsed
            radBackWochen.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub
End Class
