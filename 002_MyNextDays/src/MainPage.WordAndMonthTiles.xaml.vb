' Renders two kinds of 173×173 tile images off-screen into a WriteableBitmap, saves each as a JPEG
' in isolated storage under "Bilder/Retro_Diary/", and returns its "isostore:/" path.
' RenderWordTile draws a title plus multi-line content and styles each content line by its leading
' marker. Lines marked for coloring take the color of the first matching MainPage.WortListe entry.
' RenderCalendarTile draws the month name as a faded backdrop, a weekday header and a Monday-first
' grid of day numbers, with today highlighted. Both use MainPage.TileColor and
' colorTileForeground, and each call overwrites the file named by imgName.
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports System.IO.IsolatedStorage
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Partial Public Class MainPage
    Inherits PhoneApplicationPage

    ' Tileerstellungen
    ' Hintergrund
    Private Function RenderWordTile(ByVal imgName As String, ByVal strTitel As String, _
                                        ByVal strInhalt As String) As String

        Dim WBmp As WriteableBitmap = New WriteableBitmap(173, 173)

        Dim rc As String
        Dim dummyLoader As New System.Resources.ResourceManager("strdummy", _
                                                                System.Reflection.Assembly.GetExecutingAssembly)
        Dim Pfad As String = "Bilder"
        Pfad = dummyLoader.GetString("Bilder")


        ' -----------------------------------------------

        Dim rect As New System.Windows.Shapes.Rectangle()

        rect.Width = 173
        rect.Height = 173
        ' Rendered first, this filled rectangle forms the tile background behind the text blocks.
        rect.Fill = MainPage.TileColor

        ' ------------------------------------------

        Dim tb As New TextBlock()
        tb.Text = strTitel
        tb.Foreground = MainPage.colorTileForeground
        tb.FontSize = 20
        tb.MaxWidth = 163
        tb.Margin = New Thickness(0, 5, 0, 0)
        tb.VerticalAlignment = Windows.VerticalAlignment.Top

        Dim tbGanztag As New TextBlock()
        tbGanztag.Text = strGanztag
        tbGanztag.Foreground = MainPage.colorTileForeground
        tbGanztag.FontSize = 17
        tbGanztag.MaxWidth = 163
        tbGanztag.Margin = New Thickness(0, 5, 0, 0)
        tbGanztag.VerticalAlignment = Windows.VerticalAlignment.Top

        Dim tbInhalt As New TextBlock()
        tbInhalt.Text = strInhalt.ToString
        tbInhalt.Foreground = MainPage.colorTileForeground
        tbInhalt.FontSize = 17
        tbInhalt.TextTrimming = TextTrimming.WordEllipsis
        tbInhalt.MaxWidth = 168
        tbInhalt.MaxHeight = 163
        tbInhalt.Padding = New Thickness(0, 5, 0, 0)
        tbInhalt.VerticalAlignment = Windows.VerticalAlignment.Top
        tbInhalt.HorizontalAlignment = Windows.HorizontalAlignment.Left

        'Text farbig machen nach Color-Item

        Dim inlinesToAdd As New List(Of Inline)

        ' RemoveEmptyEntries drops blank lines, so every remaining s has at least one character
        ' and Substring(0, 1) cannot fail; e.g. "ºMon" & vbCrLf & vbCrLf & "§#Meeting" yields two
        ' lines.
        For Each s As String In tbInhalt.Text.ToString.Split(New String(0) {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            ' A leading "º" gives a larger Semilight run and "©" a smaller Segoe WP run; the
            ' marker character itself is stripped.
            If s.Substring(0, 1) = "º" Then
                s = s.Substring(1, s.Length - 1)
                inlinesToAdd.Add(New Run() With {.Text = s, .FontSize = 18, .FontFamily = New FontFamily("Segoe WP Semilight")})
            ElseIf s.Substring(0, 1) = "©" Then
                s = s.Substring(1, s.Length - 1)
                inlinesToAdd.Add(New Run() With {.Text = s, .FontSize = 16, .FontFamily = New FontFamily("Segoe WP")})

            ElseIf s.Length >= 2 AndAlso s.Substring(0, 2) = "§#" Then
                ' Strips the two-character "§#" marker; the length test above keeps a
                ' single-character line out of this branch.
                s = s.Substring(2, s.Length - 2)
                Dim WortGefunden As Boolean = False
                Try

                    ' The first WortListe entry whose Text occurs anywhere in the line decides the
                    ' color, so list order matters; any exception, e.g. from a Nothing list, is
                    ' swallowed and the line falls back to the default color.
                    For Each item As ColorItem In MainPage.WortListe
                        If s.Contains(item.Text) Then
                            inlinesToAdd.Add(New Run() With {.Text = s, .Foreground = item.Color})
                            WortGefunden = True
                            Exit For
                        End If
                    Next

                Catch

                End Try
                ' Stadardfarbe
                If WortGefunden = False Then
                    inlinesToAdd.Add(New Run() With {.Text = s, .Foreground = _
                                                     CType(Application.Current.Resources("harmlosText"), Brush)})
                End If
            Else
                ' Lines without any marker are drawn in the phone accent color.
                inlinesToAdd.Add(New Run() With {.Text = s, .Foreground = _
                                                 CType(Application.Current.Resources("PhoneAccentBrush"), Brush)})
            End If
        Next

        ' Text is cleared before the runs are added so the raw marked text is not shown alongside
        ' them.
        tbInhalt.Text = String.Empty

        For Each i As Inline In inlinesToAdd
            tbInhalt.Inlines.Add(i)
        Next

        ' --------------------------------------------

        WBmp.Render(rect, New TranslateTransform())
        WBmp.Render(tb, New TranslateTransform With {.X = 3, .Y = 3})
        ' The content starts at y = 28, below the 20-point title drawn at (3, 3).
        WBmp.Render(tbInhalt, New TranslateTransform With {.X = 3, .Y = 28})
        ' Invalidate commits the rendered elements to the pixel buffer before SaveJpeg reads it.
        WBmp.Invalidate()

        rc = "Bilder/Retro_Diary/"

        Dim filename As String = rc & "" & imgName & ""
        Dim store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()

        Using store
            If store.DirectoryExists(rc) = False Then
                store.CreateDirectory(rc)
            End If

            ' FileMode.Create replaces any earlier image with the same name; storage errors here
            ' are not caught and reach the caller.
            Using output As IsolatedStorageFileStream = store.OpenFile(filename, FileMode.Create)
                WBmp.SaveJpeg(output, 173, 173, Nothing, 100)
                output.Close()
            End Using
        End Using

        ' Shell tiles reference images in isolated storage through the "isostore:/" scheme.
        Return "isostore:/" & filename

    End Function


    Private Function RenderCalendarTile(ByVal imgName As String) As String

        Dim rect As New System.Windows.Shapes.Rectangle()

        rect.Width = 173
        rect.Height = 173
        rect.Fill = MainPage.TileColor

        ' aktuellen Monat ermitteln
        Dim Heute As Date = Date.Today
        Dim StartDate As Date
        Dim StartDay As Integer
        ' Index 0 is a placeholder, so Monate(Heute.Month) gives the day count directly for months
        ' 1 to 12.
        Dim Monate As Integer() = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        If Date.IsLeapYear(Heute.Year) Then
            Monate(2) = 29
        End If

        StartDate = New Date(Heute.Year, Heute.Month, 1)
        ' DayOfWeek numbers Sunday as 0; remapping it to 7 gives Monday = 1 through Sunday = 7.
        StartDay = StartDate.DayOfWeek
        If StartDay = 0 Then
            StartDay = 7
        End If

        ' The Monday on or before the 1st, used only to name the header columns; e.g. a month
        ' starting on Wednesday (StartDay 3) goes back 2 days.
        Dim DisplayDate As Date = StartDate.AddDays(-(StartDay - 1))
        Dim AnzahlZeilen As Integer

        ' e.g. StartDay 7 with 31 days gives 38 > 35, so 7 rows; StartDay 3 with 30 days gives 33,
        ' so 6 rows.
        If StartDay + Monate(Heute.Month) > 35 Then
            AnzahlZeilen = 7
        Else
            AnzahlZeilen = 6
        End If

        Dim WBmp As WriteableBitmap = New WriteableBitmap(173, 173)
        WBmp.Render(rect, New TranslateTransform())


        ' Monat anzeigen
        Dim tb As New TextBlock()
        tb.Text = DateTime.Now.ToString("MMMM", Globalization.CultureInfo.CurrentCulture)
        tb.FontSize = 80
        tb.TextAlignment = TextAlignment.Center
        tb.Opacity = 0.7
        tb.Foreground = CType(Application.Current.Resources("volltransparentAccentBrush"), Brush)
        ' Centers the month name on the point (85, 85) using half of its measured size.
        Dim plTBLeft As Double = 85 - (tb.ActualWidth / 2)
        Dim plTBTop As Double = 85 - (tb.ActualHeight / 2)

        WBmp.Render(tb, New TranslateTransform With {.X = plTBLeft, .Y = plTBTop})

        ' Kalender zeichnen

        Dim dyn As Double = 173 / 7
        ' dyn (173/7 ≈ 24.7) is the column width and dxn the row height; for 6 rows dxn = 173/6.2
        ' ≈ 27.9, and for 7 rows 173/7.2 ≈ 24.0.
        Dim dxn As Double = 173 / (AnzahlZeilen + 0.2)
        Dim daym As Integer
        Dim i As Integer

        For daym = 1 To 7
            Dim tbd As New TextBlock()
            tbd.Text = DisplayDate.AddDays(daym - 1).ToString("ddd", Globalization.CultureInfo.CurrentCulture)
            tbd.Foreground = MainPage.colorTileForeground
            tbd.TextAlignment = TextAlignment.Center
            ' The header row sits 0.3 row heights from the top, and each label is indented by 0.2
            ' of a column.
            plTBTop = dxn * 0.3
            plTBLeft = (daym - 1) * dyn + 0.2 * dyn
            WBmp.Render(tbd, New TranslateTransform With {.X = plTBLeft, .Y = plTBTop})
        Next

        Dim DayNr As Integer = 0

        For i = 1 To AnzahlZeilen
            For daym = 1 To 7
                ' erste Woche
                If i = 1 And daym < StartDay Then
                    ' In the first row, cells before the weekday of the 1st stay empty.
                    Continue For

                End If
                DayNr = DayNr + 1

                If DayNr > Monate(Heute.Month) Then
                    ' Exit For leaves only the inner loop, so each later row increments DayNr
                    ' once, exits again and draws nothing.
                    Exit For
                End If

                Dim tbt As New TextBlock()
                ' "{0:0#}" pads to two digits, e.g. 5 becomes "05".
                tbt.Text = String.Format("{0:0#}", DayNr)
                tbt.FontSize = 18.0
                tbt.Foreground = MainPage.colorTileForeground

                If DayNr = Heute.Day Then
                    ' Today's number is drawn in the contrast color to stand out.
                    tbt.Foreground = MainPage.colorTileContrast
                End If
                tbt.TextAlignment = TextAlignment.Right
                ' Date row i lies i row heights below the header row, so row 1 starts one row
                ' below the weekday names.
                plTBTop = dxn * 0.3 + i * dxn
                plTBLeft = (daym - 1) * dyn + 0.1 * dyn
                WBmp.Render(tbt, New TranslateTransform With {.X = plTBLeft, .Y = plTBTop})

            Next
        Next

        WBmp.Invalidate()

        Dim rc As String

        rc = "Bilder/Retro_Diary/"

        Dim filename As String = rc & "" & imgName & ""

        ' Storage failures are swallowed here, so the isostore path is returned even if no file
        ' was written.
        Try
            Dim store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
            Using store
                If store.DirectoryExists(rc) = False Then
                    store.CreateDirectory(rc)
                End If


                Using output As IsolatedStorageFileStream = store.OpenFile(filename, FileMode.Create)
                    WBmp.SaveJpeg(output, 173, 173, Nothing, 100)
                    output.Close()
                End Using


            End Using
        Catch
            ' keine Berechtigung bekommen (Abbruch)
        End Try


        Return "isostore:/" & filename

    End Function

End Class
