' Loads the settings page's controls from the shared static state held on MainPage each time the
' page is shown. It first sets MainPage's return flag and, when CurrentWord is set, appends it to
' the shared word list before rebuilding the list box. Colours, start view, tile switches, a
' toggle per calendar account and the month-grid and font-size text boxes are then filled from the
' same MainPage fields.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.UserData

Partial Public Class Settings
    Inherits PhoneApplicationPage

    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)

        MainPage.BackFromSettings = True

        OnNavigatedNoOp(Nothing, Nothing)

        If CurrentWord IsNot Nothing Then
            MainPage.WortListe.Add(New ColorItem With {.Text = CurrentWord, .Color = MainPage.SelectedColor})
        End If

        ' The list box is cleared before it is refilled, so repeated visits to the page do not
        ' pile up duplicate entries.
        SubjectListBox().Items.Clear()
        For Each wort As ColorItem In MainPage.WortListe
            Dim myListBoxItem As New ListBoxItem()
            Dim text As New TextBlock()
            text.Text = wort.Text
            text.FontSize = CType(System.Windows.Application.Current.Resources("PhoneFontSizeNormal"), Double)

            text.Foreground = wort.Color
            myListBoxItem.Content = text
            SubjectListBox().Items.Add(myListBoxItem)
        Next


        rctStandard.Fill = MainPage.colorWeekStandard
        rctAllday().Fill = MainPage.colorWeekFullday
        rctContday().Fill = MainPage.colorWeekFortsetzung
        rctTileColor().Fill = MainPage.TileColor
        chkColAccount().IsChecked = MainPage.AccountsFarbe


        ' Only the values 0 to 6 select a radio button; any other value leaves every start-view
        ' radio as it was.
        Select Case MainPage.StartWithWeekView

            Case 0
                SetStartNormalRadio.IsChecked = True
            Case 1
                SetStartWeekRadio.IsChecked = True
            Case 2
                SetStartMonthRadio.IsChecked = True
            Case 3
                SetStartWeekGraphRadio.IsChecked = True
            Case 4
                SetStartDayGraphRadio.IsChecked = True
            Case 5
                radStartAgenda().IsChecked = True
            Case 6
                SetStartThisWeekRadio.IsChecked = True
        End Select

        MainPage.MainpageLoaded = True

        ' A stored value of 0 or 1 is replaced by 5 in MainPage itself, so the box shows 5 and
        ' later readers of the field see 5 as well.
        If MainPage.DisplayDaysPerWeek < 2 Then MainPage.DisplayDaysPerWeek = 5
        SetDisplayDaysPerWeekBox.Text = MainPage.DisplayDaysPerWeek.ToString
        SetStartDisplayTextBox.Text = MainPage.DisplayStart.ToString
        SetEndDisplayTextBox.Text = MainPage.DisplayEnde.ToString


        SetAppFrameFillToggle.IsChecked = MainPage.AppRahmenFill
        SetNormalTileToggle.IsChecked = MainPage.ShowNormaltile
        SetAllDayTileToggle.IsChecked = MainPage.ShowAlldaytile
        SetMonthTileToggle.IsChecked = MainPage.ShowMonthtile
        SetWeekTileToggle.IsChecked = MainPage.ShowWeektile

        generate_AccountRct()

        ' The counter is incremented before it is used, so the first account maps to Kalender(1),
        ' the second to Kalender(2), and so on.
        Dim i = 0

        SetDisplayPanel.Children.Clear()
        For Each acc In (New Appointments()).Accounts

            i += 1
            Dim Toggle As New ToggleSwitch
            Toggle.Header = acc.Name.ToString
            If MainPage.Kalender(i) = True Then
                Toggle.IsChecked = True
            Else
                Toggle.IsChecked = False
            End If
            ' Each toggle's Name holds the same 1-based index that was used to read its Kalender
            ' entry.
            Toggle.Name = i.ToString
            AddHandler Toggle.Click, AddressOf toggle_Button_Click
            SetDisplayPanel.Children.Add(Toggle)
        Next

        txtPortRowsNorm().Text = MainPage.NumZeilenPortraitMonatNormal.ToString
        txtPortRowsZoomed.Text = MainPage.NumZeilenPortraitMonatHoch.ToString

        txtPortColsNorm().Text = MainPage.NumSpaltenPortraitMonatNormal.ToString
        NoteBox().Text = MainPage.NumSpaltenPortraitMonatHoch.ToString

        txtLandRowsNorm().Text = MainPage.NumZeilenLandscapeMonatNormal.ToString
        LocationBox().Text = MainPage.NumZeilenLandscapeMonatHoch.ToString

        txtLandColsNorm().Text = MainPage.NumSpaltenLandscapeMonatNormal.ToString
        txtLandColsZoomed().Text = MainPage.NumSpaltenLandscapeMonatHoch.ToString

        SetMonthFontSizeBox.Text = MainPage.Monthfontsize.ToString
        SetDayFontSizeBox.Text = MainPage.Dayfontsize.ToString


    End Sub

End Class
