' Builds the text for a start tile showing today's appointments and renders a text block into a
' 173x173 JPEG in isolated storage. ErzeugeTileString walks myList and fills two "|"-separated
' strings: one for timed entries, which falls back to a resource text when empty, and one for
' all-day entries. RenderTileImage takes a title and a content string in the same "|" format. It
' picks a light or dark text colour from TileColor via ComputeBrightness, colours "=="-marked
' lines using WortListe, and saves the image. Both routines read shared page state (Kultur,
' myList, TileColor, WortListe and the brush fields), which must be set before they run.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Microsoft.Phone.Controls
Imports System.IO
Imports System.IO.IsolatedStorage
Imports Microsoft.Phone.UserData


Partial Public Class MainPage
    Inherits PhoneApplicationPage

    Sub ErzeugeTileString(ByRef StrNormal As String, ByRef StrAllday As String)
        Dim Line1 As String = "Keine Termine diese Woche!"
        Dim rm As System.Resources.ResourceManager
        rm = New System.Resources.ResourceManager("MyNextDays.text", Reflection.Assembly.GetExecutingAssembly())
        ' The literal assigned above is replaced by the resource lookup; it becomes strp only when
        ' no timed entry is produced.
        Line1 = rm.GetString("Keineterminediesewoche")
        ' Auf die Ressource zugreifen.
        Dim f As Integer = 0
        Dim count As Integer = 0
        Dim strf As String = String.Empty
        Dim strp As String = String.Empty
        Dim tmpSubject As String = Nothing
        Dim IstVonBisNoch As Boolean = False
        Dim Formatierung As String


        ' Kultur chooses day/month order: 5 March gives "05.03" for de-DE, "03/05" for en-US, and
        ' "05.03." with a trailing dot for any unlisted culture.
        Select Case Kultur
            Case "da-DK" : Formatierung = "dd.MM"
            Case "de-DE" : Formatierung = "dd.MM"
            Case "en-GB" : Formatierung = "dd/MM"
            Case "en-US" : Formatierung = "MM/dd"
            Case Else : Formatierung = "dd.MM."
        End Select

        For Each item As Appointment In myList
            Dim istallDay As Boolean = False
            ' Three cases count as all-day: flagged events, events that began before today and run
            ' past tomorrow's midnight, and events lasting exactly 1.0 OA days that start at
            ' midnight, such as Tuesday 00:00 to Wednesday 00:00.
            If item.IsAllDayEvent Then
                istallDay = True
            ElseIf item.StartTime < Date.Today And item.EndTime > Date.Today.AddDays(1) Then
                ' Fängt vor heute an und dauert noch an
                istallDay = True
            ElseIf item.EndTime.ToOADate - item.StartTime.ToOADate = 1 And item.StartTime.TimeOfDay.TotalMinutes = 0 Then
                ' ist ganztägig
                istallDay = True
            Else
                istallDay = False
            End If
            ' The first appointment starting after today ends the whole scan, so entries after it
            ' in myList are never looked at.
            If item.StartTime.Date > Date.Today.Date Then
                Exit For
            End If
            ' Appointments that have already finished, including earlier ones today, are skipped.
            If item.EndTime < Date.Now Then Continue For
            If Not istallDay Then

                ' Once three timed entries exist the loop ends entirely, so all-day entries later
                ' in myList are dropped as well.
                If f > 2 Then Exit For

                If item.StartTime.Date < Date.Today Then
                    ' geht länger als heute
                    IstVonBisNoch = True

                    If item.EndTime <= Date.Today.AddDays(1).Date Then
                        ' endet heute oder es ist eine Note
                        If f > 0 Then
                            ' strP and strp are one variable because VB identifiers ignore case;
                            ' "|" goes before every entry except the first.
                            strP += "|"
                        End If
                        ' Example: an appointment running from 04.03 20:00 to 05.03 02:00, with
                        ' today being 05.03 and de-DE, gives "04.03-02:00 :Subject".
                        strp += item.StartTime.Date.ToString(Formatierung)
                        strp += "-" + item.EndTime.ToString("HH:mm")
                        ' Private appointments never show their subject; the fixed "(Privat)" text
                        ' is used instead.
                        If item.IsPrivate Then
                            tmpSubject = "(Privat)"
                        Else
                            tmpSubject = item.Subject
                        End If
                        strp += " :" & tmpSubject & ""

                        f = f + 1
                    Else
                        If f > 0 Then
                            strP += "|"
                        End If
                        strp += item.StartTime.Date.ToString(Formatierung)
                        strp += "-" + item.EndTime.Date.ToString(Formatierung)
                        If item.IsPrivate Then
                            tmpSubject = "(Privat)"
                        Else
                            tmpSubject = item.Subject
                        End If
                        strp += " :" & tmpSubject & ""
                        f = f + 1
                    End If

                ElseIf item.StartTime.Date >= Date.Today And item.StartTime.Date < Date.Today.AddDays(1).Date Then
                    ' heute angefangen
                    If item.EndTime <= Date.Today.AddDays(1).Date Then
                        ' heute geendet
                        If f > 0 Then
                            strP += "|"
                        End If
                        ' Example: an appointment today from 09:00 to 10:30 gives "09:00-10:30
                        ' :Meeting".
                        strp += item.StartTime.ToString("HH:mm") & "-" & item.EndTime.ToString("HH:mm")
                        If item.IsPrivate Then
                            tmpSubject = "(Privat)"
                        Else
                            tmpSubject = item.Subject
                        End If
                        strp += " :" & tmpSubject & ""
                        f = f + 1
                    Else
                        ' endet später
                        If f > 0 Then
                            strP += "|"
                        End If
                        ' An appointment starting today and ending on a later day shows its start
                        ' time and end date, for example "18:00-06.03 :Subject".
                        strp += item.StartTime.ToString("HH:mm")
                        strp += "-" + item.EndTime.Date.ToString(Formatierung)
                        If item.IsPrivate Then
                            tmpSubject = "(Privat)"
                        Else
                            tmpSubject = item.Subject
                        End If
                        strp += " :" & tmpSubject & ""
                        f = f + 1
                    End If
                End If

            Else
                ' Ganztagstermin

                If count < 4 Then
                    ' Only all-day entries covering the whole of today are listed; a flagged event
                    ' for today ends at tomorrow 00:00, so it passes. At most four are taken.
                    If item.StartTime.Date <= Date.Today And item.EndTime.Date >= Date.Today.AddDays(1) Then

                        ' A is the length in days; anything longer than one day also shows its end
                        ' date.
                        Dim A As Double = item.EndTime.ToOADate - item.StartTime.ToOADate

                        If A > 1 Then
                            IstVonBisNoch = True
                        Else
                            IstVonBisNoch = False
                        End If
                        If item.IsPrivate Then
                            tmpSubject = "(Privat)"
                        Else
                            tmpSubject = item.Subject
                        End If

                        ' The first all-day entry gets a leading space, and each later one gets a
                        ' "|" separator.
                        If strf IsNot String.Empty Then
                            ' erster Termin ist schon drin
                            If IstVonBisNoch Then
                                If item.IsAllDayEvent Then
                                    ' Flagged all-day events end at midnight after their last day,
                                    ' so one day is subtracted: Monday 00:00 to Thursday 00:00
                                    ' shows Wednesday's date.
                                    strf = strF + "|" + "-" + item.EndTime.Date.AddDays(-1).ToString(Formatierung) + " :" + tmpSubject + ""
                                Else
                                    strf = strF + "|" + "-" + item.EndTime.Date.ToString(Formatierung) + " :" + tmpSubject + ""
                                End If

                            Else
                                strf = strF + "|" + tmpSubject + ""
                            End If
                            count = count + 1
                        Else
                            ' erster Eintrag
                            If IstVonBisNoch Then
                                If item.IsAllDayEvent Then
                                    strf = strF + " " + "-" + item.EndTime.Date.AddDays(-1).ToString(Formatierung) + " :" + tmpSubject + ""
                                Else
                                    strf = strF + " " + "-" + item.EndTime.Date.ToString(Formatierung) + " :" + tmpSubject + ""
                                End If

                            Else
                                strf = strF + " " + tmpSubject + ""
                            End If
                            count = count + 1
                        End If
                    End If

                End If
                ' Reset so the multi-day flag does not carry over to the next appointment.
                IstVonBisNoch = False

            End If


        Next

        If strP = String.Empty Then strP = Line1

        StrNormal = strP
        StrAllday = strF


    End Sub

    Sub Image_ImageOpened(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The implicit cast requires the sender to be a BitmapImage; any other sender throws.
        Dim img As BitmapImage = sender
        Dim backgroundimage As New WriteableBitmap(img)

    End Sub


    Private Shared Function ComputeBrightness(ByVal farbWert As System.Windows.Media.Color) As Integer
        Dim R As Int32 = farbWert.R
        Dim G As Int32 = farbWert.G
        Dim B As Int32 = farbWert.B
        ' The weights sum to 1.0, so the result stays within 0 to 255. Pure blue gives sqrt(255² ×
        ' 0.068) ≈ 66.5, and converting to Integer yields 66.
        Return Math.Sqrt(R ^ 2 * 0.241 + G ^ 2 * 0.691 + B ^ 2 * 0.068)
    End Function

    ''' <summary>
    ''' Renders a 173x173 tile image with `strTitel` as the heading and the "|"-separated `strInhalt` as
    ''' lines. It saves the image under the name `imgName` and returns its isostore URI. TileColor,
    ''' the shared brushes and WortListe must be set first.
    ''' </summary>
    Private Function RenderTileImage(ByVal imgName As String, ByVal strTitel As String, ByVal strInhalt As String) As String
        Dim helper As Integer = ComputeBrightness(TileColor.Color)
        ' Tiles darker than 130 get white text and brighter tiles get black: blue (66) gets white,
        ' and white (255) gets black.
        If helper < 130 Then
            colorTileForeground = White
            colorTileContrast = colormagenta
        Else
            colorTileForeground = Black
            colorTileContrast = colormagenta
        End If
        Dim strIsostoreFilename As String
        ' Color.ToString gives "#AARRGGBB", which is why the accent colour is compared with both
        ' named colours and hex literals.
        Dim farbe As System.Windows.Media.Color = CType(System.Windows.Application.Current.Resources("PhoneAccentColor"), System.Windows.Media.Color)
        Dim farbCode As String = farbe.ToString
        Dim kategory As String = ""

        ' The contrast colour defaults to magenta and switches to yellow only for the accent
        ' colours listed below; it is stored in the shared field.
        colorTileContrast = colormagenta

        Select Case farbCode
            Case System.Windows.Media.Colors.Yellow.ToString
                colorTileContrast = yellow
            Case "#FFFFD700"
                colorTileContrast = yellow
            Case System.Windows.Media.Colors.Orange.ToString
                colorTileContrast = yellow
            Case System.Windows.Media.Colors.Brown.ToString
                colorTileContrast = yellow
            Case "#FFD2691E"
                colorTileContrast = yellow
            Case "#FFFFC0CB"
                colorTileContrast = yellow
            Case System.Windows.Media.Colors.Purple.ToString
                colorTileContrast = yellow
            Case System.Windows.Media.Colors.Blue.ToString
                colorTileContrast = yellow
            Case "#FF000080", "#FF191970"
                colorTileContrast = yellow
            Case "#FF00008B", "#FF4B0082"
                colorTileContrast = yellow
            Case "#FF1E90FF"
                colorTileContrast = yellow
        End Select

        Dim backgroundimage As New WriteableBitmap(173, 173)

        Dim rm As System.Resources.ResourceManager
        rm = New System.Resources.ResourceManager("MyNextDays.text", Reflection.Assembly.GetExecutingAssembly())

        Dim Line1 As String = ""
        Line1 = rm.GetString("Woche")
        ' Auf die Ressource zugreifen.

        ' set the background

        Dim myrec As New System.Windows.Shapes.Rectangle()
        myrec.Width = 173
        myrec.Height = 173
        ' The rectangle is drawn first and fills the whole bitmap, so all text renders on top of
        ' TileColor.
        myrec.Fill = TileColor

        Dim txt As New TextBlock
        txt.Text = strTitel
        txt.Foreground = colorTileForeground
        txt.FontSize = 20
        txt.MaxWidth = 163

        txt.Margin = New Thickness(0, 5, 0, 0)
        txt.VerticalAlignment = VerticalAlignment.Top


        Dim txtTermine As New TextBlock
        txtTermine.Text = strInhalt.ToString
        txtTermine.Foreground = colorTileForeground
        txtTermine.FontSize = 17
        ' Content beyond MaxHeight is cut at a word boundary with an ellipsis.
        txtTermine.TextTrimming = TextTrimming.WordEllipsis
        txtTermine.MaxWidth = 168
        txtTermine.MaxHeight = 163
        txtTermine.Padding = New Thickness(5, 5, 0, 0)
        txtTermine.VerticalAlignment = VerticalAlignment.Top
        txtTermine.HorizontalAlignment = HorizontalAlignment.Left

        Dim inlinen As New List(Of Inline)
        Dim machmich As String = txtTermine.Text.ToString
        ' Empty segments are removed, so "a||b" yields two runs.
        Dim Stichwort() As String = machmich.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        For Each aktlowercase As String In Stichwort
            ' A "==" prefix marks a line for colouring. The marker is stripped, and the first
            ' WortListe entry whose Text occurs in the line supplies the colour; "==Sport today"
            ' matches an entry with Text "Sport".
            If aktlowercase.Length >= 2 AndAlso aktlowercase.Substring(0, 2) = "==" Then

                aktlowercase = aktlowercase.Substring(2, aktlowercase.Length - 2)
                Dim Alles As Boolean = False
                ' Any exception while scanning WortListe leaves Alles False, so the line falls
                ' back to the default foreground.
                Try
                    For Each tmp As ColorItem In WortListe
                        If aktlowercase.Contains(tmp.Text) Then
                            inlinen.Add(New Run With {.Text = aktlowercase, .Foreground = tmp.Color})
                            Alles = True
                            Exit For
                        End If
                    Next
                Catch
                End Try
                If Alles = False Then
                    inlinen.Add(New Run With {.Text = aktlowercase, .Foreground = colorTileForeground})
                End If

            Else
                inlinen.Add(New Run With {.Text = aktlowercase, .Foreground = colorTileForeground})
            End If

        Next
        ' The plain text is cleared so that only the coloured runs remain in the block.
        txtTermine.Text = String.Empty
        For Each test In inlinen
            txtTermine.Inlines.Add(test)

        Next

        ' Render calls draw in order, each over the previous ones: background, title at (3,3),
        ' content at (3,25), and later the footer at (3,150).
        backgroundimage.Render(myrec, New TranslateTransform)
        backgroundimage.Render(txt, New TranslateTransform With {.X = 3, .Y = 3})
        backgroundimage.Render(txtTermine, New TranslateTransform With {.X = 3, .Y = 25})

        Dim txtbottom As New TextBlock
        ' The footer combines the "Woche" resource text with the value PivotWeek.GetIsoWeek
        ' returns for the current time.
        txtbottom.Text = Line1 & " " & PivotWeek.GetIsoWeek(DateTime.Now).ToString
        txtbottom.FontSize = 16
        txtbottom.Foreground = colorTileForeground
        backgroundimage.Render(txtbottom, New TranslateTransform With {.X = 3, .Y = 150})

        ' Invalidate commits the rendered elements to the bitmap's pixels before it is saved.
        backgroundimage.Invalidate()

        ' Tiles can load local images only from /Shared/ShellContent, so the image is written
        ' under that folder.
        strIsostoreFilename = "/Shared/ShellContent/"

        ' Because kategory is empty, the same `imgName` always writes to the same file.
        Dim strTmp As String = strIsostoreFilename & imgName & kategory & ".jpg"

        Using appStorage = IsolatedStorageFile.GetUserStoreForApplication()
            If Not appStorage.DirectoryExists(strIsostoreFilename) Then
                appStorage.CreateDirectory(strIsostoreFilename)
            End If
            ' FileMode.Create overwrites any earlier image with the same name.
            Using bmpWriteStream As IsolatedStorageFileStream = appStorage.OpenFile(strTmp, FileMode.Create)
                ' Saves at 173x173 with orientation 0 and JPEG quality 100.
                backgroundimage.SaveJpeg(bmpWriteStream, 173, 173, 0, 100)
                bmpWriteStream.Close()
            End Using
        End Using

        ' Example: imgName "Tile1" returns "isostore:/Shared/ShellContent/Tile1.jpg".
        Return "isostore:" + strTmp
    End Function

End Class
