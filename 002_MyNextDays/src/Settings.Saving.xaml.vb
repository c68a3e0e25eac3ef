' Saves the settings page's input into MainPage's shared fields and into a text file in the
' application's isolated storage. When the page is left, OnNavigatedFrom checks the day boxes with
' isInteger and copies the horizon, start view, frame fill and tile choices into MainPage.
' StoreData writes Config.txt in two parts: first newline-ended lines (forward days, ten calendar
' slots, the account-colour flag), then one unbroken run of tagged fields for colours, layout
' numbers, dates, toggles, reserved slots and the word list. OnEndDateButtonClick normalises the
' forward-days box and moves MainPage.EndeDatum at once.
Imports System.IO.IsolatedStorage 'Benötigt zum Schreiben von Dateien
Imports System.Windows.Navigation 'Wird benötigt, um Übergabeparameter zwischen den Windows zu verwenden
Imports System.Windows.Media
Imports Microsoft.Phone.Controls
Imports System.IO

Partial Public Class Settings
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Runs when the user leaves the page and pushes the edited values into MainPage's shared
    ''' fields, so the main page sees them without reading the file.
    ''' </summary>
    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedFrom(e)

        'Die aktuell gesetzte Eingabe wieder prüfen - dazu die Textbox lesen

        If isInteger(TextBoxDays.Text, Globalization.NumberStyles.Integer) Then
            'War Zahl - dann übertragen
            MainPage.HorizonForward = TextBoxDays.Text
            ' A forward horizon of 0 is replaced by 90 and shown in the box. Example: "0" gives
            ' HorizonForward 90 and EndeDatum = StartDatum + 90 days. Text that is not an integer
            ' skips this whole block, leaving HorizonForward and EndeDatum as they were.
            If MainPage.HorizonForward = 0 Then
                MainPage.HorizonForward = 90
                TextBoxDays.Text = MainPage.HorizonForward.ToString

            End If
            ' EndeDatum is derived from StartDatum, so it only follows a new horizon when this
            ' line runs.
            MainPage.EndeDatum = MainPage.StartDatum.AddDays(MainPage.HorizonForward)
        End If

        'Rückwärtstage prüfen
        If isInteger(SetHorizonBackBox.Text, Globalization.NumberStyles.Integer) Then
            'War Zahl - dann übertragen
            MainPage.HorizonBack = SetHorizonBackBox.Text

        Else 'wenn es keine Zahl ist, 0 nehmen
            ' Unlike the forward box, a non-integer back horizon is not ignored but reset to 0.
            MainPage.HorizonBack = 0

        End If

        MainPage.AccountsFarbe = chkColAccount().IsChecked

        'Standardansicht handeln : 0 = Tagesansicht / 1 = ersten Tag in Wochenansicht / 2 = letzter Tag in Wochenansicht
        If SetStartNormalRadio.IsChecked Then
            ' The radios are tested in a fixed order and the first checked one wins. With none
            ' checked, the view falls back to 0.
            MainPage.StartWithWeekView = 0
        ElseIf SetStartWeekRadio.IsChecked Then
            MainPage.StartWithWeekView = 1
        ElseIf SetStartMonthRadio.IsChecked Then
            MainPage.StartWithWeekView = 2
        ElseIf SetStartWeekGraphRadio.IsChecked Then
            MainPage.StartWithWeekView = 3
        ElseIf SetStartDayGraphRadio.IsChecked Then
            MainPage.StartWithWeekView = 4
        ElseIf radStartAgenda().IsChecked Then
            MainPage.StartWithWeekView = 5
        ElseIf SetStartThisWeekRadio.IsChecked Then
            MainPage.StartWithWeekView = 6
        Else
            MainPage.StartWithWeekView = 0
        End If

        ' The same toggle is written by StoreData under the ShowZusatzinfo tag.
        MainPage.AppRahmenFill = SetAppFrameFillToggle.IsChecked

        ' These four toggles are also read directly by StoreData, so the file and MainPage agree
        ' when both run after the same edits.
        MainPage.ShowNormaltile = SetNormalTileToggle.IsChecked
        MainPage.ShowAlldaytile = SetAllDayTileToggle.IsChecked
        MainPage.ShowMonthtile = SetMonthTileToggle.IsChecked
        MainPage.ShowWeektile = SetWeekTileToggle.IsChecked


    End Sub

    Private Sub OnPageEvent(ByVal e As Object, ByVal o As EventArgs)

    End Sub

    ''' <summary>
    ''' Parses with the current culture, so the decimal separator depends on the phone's region. The
    ''' Catch turns the ArgumentException that TryParse raises for an unsupported style into False.
    ''' </summary>
    Public Shared Function isNumeric(ByVal val As String, ByVal NumberStyle As System.Globalization.NumberStyles) As Boolean
        Try
            Dim result As Double
            Return Double.TryParse(val, NumberStyle, Globalization.CultureInfo.CurrentCulture, result)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With NumberStyles.Integer, surrounding spaces and a leading sign are accepted. "12.5" or
    ''' "1e3" fail. The parsed value is discarded; callers convert the text again themselves.
    ''' </summary>
    Public Shared Function isInteger(ByVal val As String, ByVal NumberStyle As System.Globalization.NumberStyles) As Boolean
        Try
            Dim result As Integer
            Return Integer.TryParse(val, NumberStyle, Globalization.CultureInfo.CurrentCulture, result)
        Catch
            Return False
        End Try
    End Function

    Sub StoreData()

        ' The existing file is deleted first, and the new one is opened write-only with
        ' FileMode.Create.
        Dim isoFile As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
        'Falls vorhanden, lösche bestehende Datei 
        If (isoFile.FileExists("Config.txt")) Then isoFile.DeleteFile("Config.txt")

        Dim isoStream As IsolatedStorageFileStream = _
            New IsolatedStorageFileStream("Config.txt", FileMode.Create, FileAccess.Write, isoFile)

        ' Fields up to the account-colour flag use WriteLine. Everything after it uses Write, so
        ' it lands on one line and relies on the tags to separate fields.
        Dim writer As StreamWriter = New StreamWriter(isoStream)

        'In DATEI schreiben : 
        'Zuerst die Kalender selektieren 
        writer.WriteLine(TextBoxDays.Text)

        ' Accounts are indexed from 1, so Kalender and AccountColor must hold entries 1 to Count.
        ' The file has ten account slots; accounts past the tenth get none, so the fields after
        ' them stay where MainPage reads them.
        Dim anzahlKalender As Integer = (New Microsoft.Phone.UserData.Appointments()).Accounts.Count
        ' Example: with 3 accounts, entries 1 to 3 are written here and the loop below adds 7
        ' filler lines, giving 10. With 12 accounts, only 10 are written and no filler follows.
        For i As Integer = 1 To Math.Min(anzahlKalender, 10)
            writer.WriteLine("appointmentcollection:" & CType(MainPage.Kalender(i), String))
        Next
        'auf 10 Einträge auffüllen, da vorerst mehr nicht möglich sind
        If anzahlKalender < 10 Then
            For i As Integer = anzahlKalender + 1 To 10
                writer.WriteLine("leererapoitnemnt:")
            Next

        End If

        ' This is the last newline-ended line of the file.
        writer.WriteLine("cbAccountscolor:" & chkColAccount().IsChecked)

        'Wochenfarben alle so in die Datei schreiben hintereinander weg
        Try
            ' Each Color is written through its ToString text right after its tag, with no
            ' separator.
            writer.Write("col:stand:")
            writer.Write(MainPage.colorWeekStandard.Color)
            writer.Write("col:fullday:")
            writer.Write(MainPage.colorWeekFullday.Color)
            writer.Write("col:andauernd:")
            writer.Write(MainPage.colorWeekFortsetzung.Color)
        Catch
            writer.Write("col:s:")
            writer.Write("Microsoft.Kits.Color [PhoneAccentColor]")
            writer.Write("col:f:")
            writer.Write("Microsoft.Kits.Color [PhoneBorderColor]")
            writer.Write("col:a:")
            writer.Write("Microsoft.Kits.Color [PhoneAccentColor]")
        End Try

        'Kalenderfarben nich als individuell zugeordnet
        Try
            'Kalendercolor schreiben - hier keine Option nötig, denn immer schreiben !!
            For AccountZähler = 1 To Math.Min(anzahlKalender, 10)
                ' One colour per account slot, always ten in total, matching the ten calendar
                ' lines above.
                writer.Write("col:Account:")
                writer.Write(MainPage.AccountColor(AccountZähler).Color)
            Next

            'auf 10 Einträge auffüllen, da vorerst mehr nicht möglich sind
            If anzahlKalender < 10 Then
                For AccountZähler = anzahlKalender + 1 To 10
                    writer.Write("col:Account:")
                    writer.Write(MainPage.colorWeekStandard.Color)
                Next

            End If
        Catch
            ' On failure, MainPage's account colours are reset to the standard week colour, and
            ' ten standard entries are written so the slot count stays ten.
            For AccountZähler = 1 To anzahlKalender
                MainPage.AccountColor(AccountZähler) = MainPage.colorWeekStandard
            Next


            For AccountZähler = 1 To 10
                writer.Write("col:Account:")
                writer.Write(MainPage.colorWeekStandard.Color)
            Next

        End Try

        ' This mapping (0 to 6) is the same as the one in OnNavigatedFrom, so whichever of the two
        ' runs last keeps the same value.
        writer.Write("v:sichtW:")
        If SetStartNormalRadio.IsChecked Then
            MainPage.StartWithWeekView = 0
        ElseIf SetStartWeekRadio.IsChecked Then
            MainPage.StartWithWeekView = 1
        ElseIf SetStartMonthRadio.IsChecked Then
            MainPage.StartWithWeekView = 2
        ElseIf SetStartWeekGraphRadio.IsChecked Then
            MainPage.StartWithWeekView = 3
        ElseIf SetStartDayGraphRadio.IsChecked Then
            MainPage.StartWithWeekView = 4
        ElseIf radStartAgenda().IsChecked Then
            MainPage.StartWithWeekView = 5
        ElseIf SetStartThisWeekRadio.IsChecked Then
            MainPage.StartWithWeekView = 6
        Else
            MainPage.StartWithWeekView = 0
        End If

        writer.Write(MainPage.StartWithWeekView.ToString)


        ' From here on, every tag starts with a colon, which separates it from the value written
        ' before it.
        writer.Write(":v:maxZ:")
        writer.Write(MainPage.NumZeilenPortraitMonatNormal.ToString)
        writer.Write(":v:maxS:")
        writer.Write(MainPage.NumSpaltenPortraitMonatNormal.ToString)
        writer.Write(":v:maxZl:")
        writer.Write(MainPage.NumZeilenPortraitMonatHoch.ToString)
        writer.Write(":v:maxSl:")
        writer.Write(MainPage.NumSpaltenPortraitMonatHoch.ToString)

        writer.Write(":v:maxZL:")
        writer.Write(MainPage.NumZeilenLandscapeMonatNormal.ToString)
        writer.Write(":v:maxSL:")
        writer.Write(MainPage.NumSpaltenLandscapeMonatNormal.ToString)
        writer.Write(":v:maxZLl:")
        writer.Write(MainPage.NumZeilenLandscapeMonatHoch.ToString)
        writer.Write(":v:maxSLl:")
        writer.Write(MainPage.NumSpaltenLandscapeMonatHoch.ToString)

        writer.Write(":f:portraitbreit:")
        writer.Write(MainPage.portraitbreit.ToString)
        writer.Write(":f:landscapebreit:")
        writer.Write(MainPage.landscapebreit.ToString)

        writer.Write(":d:startdate:")
        writer.Write(MainPage.DisplayStart.ToString)
        writer.Write(":d:enddate:")
        writer.Write(MainPage.DisplayEnde.ToString)

        writer.Write(":n:displaydays:")
        writer.Write(MainPage.DisplayDaysPerWeek.ToString)
        writer.Write(":n:monatfontsize:")
        writer.Write(MainPage.Monthfontsize.ToString)

        writer.Write(":i:tAnzeigeBack:")
        ' The raw box text is stored, not the parsed HorizonBack, so whatever the user typed ends
        ' up in the file.
        writer.Write(SetHorizonBackBox.Text)

        writer.Write(":n:ShowZusatzinfo:")
        writer.Write(SetAppFrameFillToggle.IsChecked.ToString)

        writer.Write(":n:tagefontsize:")
        writer.Write(MainPage.Dayfontsize.ToString)

        writer.Write(":n:TileColor:")
        writer.Write(MainPage.TileColor.Color)

        writer.Write(":n:ShowNormaltile:")
        writer.Write(SetNormalTileToggle.IsChecked.ToString)
        writer.Write(":n:ShowAlldaytile:")
        writer.Write(SetAllDayTileToggle.IsChecked.ToString)
        writer.Write(":n:ShowMonthtile:")
        writer.Write(SetMonthTileToggle.IsChecked.ToString)
        writer.Write(":n:ShowWeektile:")
        writer.Write(SetWeekTileToggle.IsChecked.ToString)

        writer.Write(":n:ShowBackNormal:")
        writer.Write(MainPage.ShowBackNormal.ToString)
        writer.Write(":n:ShowBackAllday:")
        writer.Write(MainPage.ShowBackAllday.ToString)
        writer.Write(":n:ShowBackMonat:")
        writer.Write(MainPage.ShowBackMonat.ToString)
        writer.Write(":n:ShowBackWochen:")
        writer.Write(MainPage.ShowBackWochen.ToString)

        ' Nine placeholder fields, each written with the value 0.
        Dim reserviert As Integer = 0
        writer.Write(":n:ReserviertR1:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR2:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR3:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR4:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR5:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR6:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR7:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR8:")
        writer.Write(reserviert.ToString)
        writer.Write(":n:ReserviertR9:")
        writer.Write(reserviert.ToString)


        'Nun weitere Parameter - zuerst die Wörter 

        For Each textundcolor In MainPage.WortListe

            ' Each word is stored as "col:WL:", the trimmed text, "sp:WL:" and the colour.
            ' Exceptions are swallowed so the loop moves on to the next entry.
            Try
                Dim minicolor As SolidColorBrush = textundcolor.Color
                writer.Write("col:WL:")

                Dim minitext As String = textundcolor.Text
                minitext = minitext.Trim

                writer.Write(minitext)
                writer.Write("sp:WL:")
                writer.Write(minicolor.Color)
            Catch
            End Try
        Next



        ' Closing the StreamWriter flushes the buffered text and closes the isolated-storage
        ' stream beneath it.
        writer.Close()
    End Sub


    Private Sub OnEndDateButtonClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        'Nachkomma entfernen und auf reine INT wandeln
        Try
            ' VB's string-to-Integer conversion rounds instead of truncating, so "12.6" becomes
            ' 13. Non-numeric text throws and goes to the Catch.
            Dim zwerg As Integer = CType(TextBoxDays.Text, Integer)
            TextBoxDays.Text = zwerg.ToString
            If zwerg = 0 Then
                zwerg = 90
                ' The box shows the 90 in use, as OnNavigatedFrom does, so it stays numeric for
                ' OnNavigatedFrom and StoreData.
                TextBoxDays.Text = zwerg.ToString

            End If
            ' Updates the end date at once, without waiting for OnNavigatedFrom. Example: "30"
            ' gives EndeDatum = StartDatum + 30 days.
            MainPage.EndeDatum = MainPage.StartDatum.AddDays(zwerg)

        Catch
            ' This message is not an integer, so OnNavigatedFrom later skips the forward-days
            ' block and leaves EndeDatum as it was before.
            TextBoxDays.Text = "90 (because not numeric input)"
        End Try

    End Sub

End Class
