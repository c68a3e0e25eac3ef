' Builds the main page's state at construction from one comma-separated settings string, falling
' back to embedded defaults. It fills shared fields of the partial class: forward and back
' horizons, colours, month and week grid sizes, font sizes, tile flags, per-account calendar
' choices and a colour word list. Each field is read by a fixed index inside its own Try, so a
' short or malformed string only resets the fields it cannot supply, and range checks pull
' out-of-bounds numbers back to defaults. Afterwards it adds application bar buttons, sets labels
' for the current language, picks theme greys and starts a one-second timer. For a non-trial copy
' with a saved start view, it hides the page and may apply that view.
Imports Microsoft.Phone.Tasks
Imports Microsoft.Phone.Scheduler
Imports System.IO.IsolatedStorage
Imports Microsoft.Phone.Controls
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports Microsoft.Phone
Imports Microsoft.Phone.UserData
Imports Coding4Fun.Phone.Controls
Imports System.Windows.Threading
Imports Microsoft.Phone.Shell
Imports Localization


Partial Public Class MainPage
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Holds 21 counters, indexes 0 to 20, because a VB array bound is the last index rather than
    ''' the length.
    ''' </summary>
    Private _accountSearchCounts(20) As Integer
    ''' <summary>
    ''' These appointment buckets are empty when the page is built; the constructor does not fill
    ''' them.
    ''' </summary>
    Private _laterAppointments As New List(Of Appointment)
    Private _tomorrowAppointments As New List(Of Appointment)
    Private _todayAppointments As New List(Of Appointment)
    Private _weekAppointments As New List(Of Appointment)

    ' Constructor
    Public Sub New()
        InitializeComponent()

        Dim myTile As ShellTile
        ' Finding a pinned tile whose address contains this path sets LiveTileGenerated, which
        ' decides at the end whether ApplyStartView opens the saved start view.
        myTile = ShellTile.ActiveTiles.FirstOrDefault(Function(t) t.NavigationUri.ToString.Contains("Path=/Tile=1"))

        If Not (myTile Is Nothing) Then
            LiveTileGenerated = True
        End If


        ' Only the two-letter language code is kept, so regional variants of one language share a
        ' branch of the Select Case below.
        Kultur = System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName


        ' Reading the clock once gives StartDatum and Heute the very same instant; two Date.Now
        ' calls could straddle midnight and disagree on the day.
        Dim tmpdate As Date = Date.Now

        StartDatum = tmpdate
        Heute = tmpdate

        Dim mystringarray() As String = Nothing


        Dim teilstring As String = Nothing
        Dim mystring As String = Nothing
        Dim s() As Char = {","}
        ' LoadStoredText fills mystring by reference. In VB, comparing a String to Nothing with =
        ' is also true for an empty string, so an empty saved text falls back to the first
        ' embedded default just as a missing one does. Any exception while loading or splitting
        ' switches to the second embedded default instead.
        Try
            LoadStoredText(mystring)
            If mystring = Nothing Then
                mystring = ResourceVault.ReadEmbeddedString(8266)
            End If
            ' Fields are addressed by position: 0 forward horizon, 1 to 10 per-account calendar
            ' flags, 11 AccountsFarbe, 12 to 14 week colours, 15 to 24 account colours, 25 start
            ' view, 26 to 33 month grid rows and columns, 34 to 39 week options and month font
            ' size, 40 back horizon, 41 frame fill, 42 day font size, 43 tile colour, 44 to 51
            ' tile flags and ShowBack values, and 61 to 80 the word list; 52 to 60 are not read
            ' here.
            mystringarray = mystring.Split(s)
            teilstring = mystringarray(0)
        Catch
            mystring = ResourceVault.ReadEmbeddedString(8920)
            mystringarray = mystring.Split(s)
            teilstring = mystringarray(0)

        End Try

        teilstring = mystringarray(0)

        Try
            If teilstring IsNot Nothing Then
                ' A non-numeric first field falls into the Catch and gives the same 90 as the
                ' Nothing branch.
                HorizonForward = Integer.Parse(teilstring)
            Else
                HorizonForward = 90
            End If
        Catch
            HorizonForward = 90
        End Try


        Try
            ' Anything other than a parseable True or False in field 11, including a missing
            ' field, gives False.
            AccountsFarbe = Boolean.Parse(mystringarray(11))
        Catch ex As Exception
            AccountsFarbe = False
        End Try

        Dim tmpres As String
        'Farben einstellen

        Try

            ' Each inner Try covers only a missing field, substituting that colour's own embedded
            ' default. The outer Catch runs when GetColorFromHexa or a resource read throws, and
            ' then it replaces all three colours at once, including any already set.
            Try
                tmpres = mystringarray(12).Trim
            Catch
                tmpres = ResourceVault.ReadEmbeddedString(9514)
            End Try

            colorWeekStandard = GetColorFromHexa(tmpres)

            Try
                tmpres = mystringarray(13).Trim
            Catch
                tmpres = ResourceVault.ReadEmbeddedString(9536)
            End Try

            colorWeekFullday = GetColorFromHexa(tmpres)

            Try
                tmpres = mystringarray(14).Trim
            Catch
                tmpres = ResourceVault.ReadEmbeddedString(9558)
            End Try

            colorWeekFortsetzung = GetColorFromHexa(tmpres)


        Catch
            ' A Visibility resource from the page's Resources selects between two fixed colour
            ' triples, one for when it is Visible and one for when it is not.
            Dim resource1 As Visibility = CType(Resources(ResourceVault.ReadEmbeddedString(9580)), Visibility)
            If resource1 = Visibility.Visible Then
                colorWeekFortsetzung = DodgerBlue
                colorWeekFullday = Red
                colorWeekStandard = Black
            Else
                colorWeekFortsetzung = NavajoWhite1
                colorWeekFullday = Salmon
                colorWeekStandard = White
            End If

        End Try
        ' Read after the colour Try, so a colour field that fails to convert cannot skip it.
        numAccounts = New Microsoft.Phone.UserData.Appointments().Accounts.Count
        If numAccounts > 0 Then
            ' At most ten accounts get a colour, from fields 15 to 24: account 1 reads field 15
            ' and account 10 reads field 24. With 12 accounts, the eleventh and twelfth get no
            ' AccountColor entry here.
            Dim maxAccounts As Integer = numAccounts
            If maxAccounts > 10 Then
                maxAccounts = 10
            End If


            For accountIndex As Integer = 1 To maxAccounts
                Try
                    tmpres = mystringarray(accountIndex + 14).Trim
                    ' An empty field and a missing field each use their own embedded default. If
                    ' GetColorFromHexa throws on the resulting value, nothing in this loop catches
                    ' it.
                    If tmpres = "" Then
                        tmpres = ResourceVault.ReadEmbeddedString(9634)
                    End If
                Catch
                    tmpres = ResourceVault.ReadEmbeddedString(9656)
                End Try

                AccountColor(accountIndex) = GetColorFromHexa(tmpres)


            Next

        End If

        Try
            ' Only values 1 to 4 later trigger the hidden start-up path; 0, the default, and any
            ' other value open the page normally.
            StartWithWeekView = Integer.Parse(mystringarray(25))
        Catch
            StartWithWeekView = 0
        End Try

        Try
            NumZeilenPortraitMonatNormal = Integer.Parse(mystringarray(26))
        Catch
            NumZeilenPortraitMonatNormal = CurZeilenMonat
        End Try
        ' Rows must lie in 2 to CurZeilenMonat. A stored 1, or a value above CurZeilenMonat,
        ' resets to CurZeilenMonat, the same as a missing field.
        If NumZeilenPortraitMonatNormal < 2 Or NumZeilenPortraitMonatNormal > CurZeilenMonat Then
            NumZeilenPortraitMonatNormal = CurZeilenMonat
        End If
        '------------
        Try
            NumSpaltenPortraitMonatNormal = Integer.Parse(mystringarray(27))
        Catch
            NumSpaltenPortraitMonatNormal = 7
        End Try
        If NumSpaltenPortraitMonatNormal < 2 Or NumSpaltenPortraitMonatNormal > 7 Then
            NumSpaltenPortraitMonatNormal = 7
        End If

        '-----------------

        Try
            NumZeilenPortraitMonatHoch = Integer.Parse(mystringarray(28))
        Catch
            NumZeilenPortraitMonatHoch = 3
        End Try
        ' The remaining grid sizes follow one pattern: parse, default on failure, then reset to
        ' that same default when outside the range. For example, 6 rows in portrait tall becomes
        ' 3, and 8 columns becomes 5.
        If NumZeilenPortraitMonatHoch < 1 Or NumZeilenPortraitMonatHoch > 5 Then
            NumZeilenPortraitMonatHoch = 3
        End If
        '------------
        Try
            NumSpaltenPortraitMonatHoch = Integer.Parse(mystringarray(29))
        Catch
            NumSpaltenPortraitMonatHoch = 5
        End Try
        If NumSpaltenPortraitMonatHoch < 2 Or NumSpaltenPortraitMonatHoch > 7 Then
            NumSpaltenPortraitMonatHoch = 5
        End If

        '-----------------

        Try
            NumZeilenLandscapeMonatNormal = Integer.Parse(mystringarray(30))
        Catch
            NumZeilenLandscapeMonatNormal = 3
        End Try
        If NumZeilenLandscapeMonatNormal < 1 Or NumZeilenLandscapeMonatNormal > 5 Then
            NumZeilenLandscapeMonatNormal = 3
        End If
        '------------
        Try
            NumSpaltenLandscapeMonatNormal = Integer.Parse(mystringarray(31))
        Catch
            NumSpaltenLandscapeMonatNormal = 7
        End Try
        If NumSpaltenLandscapeMonatNormal < 2 Or NumSpaltenLandscapeMonatNormal > 7 Then
            NumSpaltenLandscapeMonatNormal = 7
        End If

        '-----------------

        Try
            NumZeilenLandscapeMonatHoch = Integer.Parse(mystringarray(32))
        Catch
            NumZeilenLandscapeMonatHoch = 2
        End Try
        If NumZeilenLandscapeMonatHoch < 1 Or NumZeilenLandscapeMonatHoch > 5 Then
            NumZeilenLandscapeMonatHoch = 2
        End If
        '------------
        Try
            ' This field is assigned without Integer.Parse, so VB's implicit String to Integer
            ' conversion does the parsing; an unconvertible text or a missing field still ends in
            ' the Catch and yields 5.
            NumSpaltenLandscapeMonatHoch = mystringarray(33)
        Catch
            NumSpaltenLandscapeMonatHoch = 5
        End Try
        If NumSpaltenLandscapeMonatHoch < 2 Or NumSpaltenLandscapeMonatHoch > 7 Then
            NumSpaltenLandscapeMonatHoch = 5
        End If

        '------Wochenansichten --------

        Try
            ' The week-view width flags default to False when the field is absent or is not the
            ' text True or False.
            portraitbreit = Boolean.Parse(mystringarray(34))
        Catch ex As Exception
            portraitbreit = False
        End Try


        Try
            landscapebreit = Boolean.Parse(mystringarray(35))
        Catch ex As Exception
            landscapebreit = False
        End Try

        Try
            DisplayStart = Double.Parse(mystringarray(36))
        Catch ex As Exception
            DisplayStart = 8
        End Try

        Try
            DisplayEnde = Double.Parse(mystringarray(37))
            ' The end hour must exceed the start by more than one, otherwise it becomes start plus
            ' 8: start 8 with end 9 gives end 16, while start 8 with end 10 stands. A missing
            ' field skips this check and gives 22.
            If DisplayEnde <= DisplayStart + 1 Then
                DisplayEnde = DisplayStart + 8
            End If

        Catch ex As Exception
            DisplayEnde = 22
        End Try

        Try
            DisplayDaysPerWeek = Integer.Parse(mystringarray(38))
        Catch ex As Exception
            DisplayDaysPerWeek = 5
        End Try
        ' A missing field gives 5, but an out-of-range stored value gives 7, so both 4 and 9
        ' become 7.
        If DisplayDaysPerWeek < 5 Or DisplayDaysPerWeek > 7 Then
            DisplayDaysPerWeek = 7
        End If

        Try
            ' This is again an implicit conversion. A stored 0 counts as unset and becomes 18, as
            ' does a missing or non-numeric field.
            Monthfontsize = mystringarray(39)
            If Monthfontsize = 0 Then
                Monthfontsize = 18
            End If
        Catch
            Monthfontsize = 18
        End Try

        ' Week text always uses the month font size; no field of its own is read for it.
        Weekfontsize = Monthfontsize

        Try
            ' A missing or non-numeric field gives 0.
            HorizonBack = CInt(mystringarray(40))
        Catch
            HorizonBack = 0
        End Try


        Try
            ' Unlike the other Boolean settings, this one defaults to True.
            AppRahmenFill = Boolean.Parse(mystringarray(41))
        Catch ex As Exception
            AppRahmenFill = True
        End Try

        Try
            Dayfontsize = mystringarray(42)
            If Dayfontsize = 0 Then
                Dayfontsize = 18
            End If
        Catch
            Dayfontsize = 18
        End Try

        Try
            tmpres = mystringarray(43).Trim
            ' Unlike the colour reads above, a failed conversion of the stored tile colour also
            ' lands in this Catch, which retries with the embedded default.
            TileColor = GetColorFromHexa(tmpres)
        Catch
            tmpres = ResourceVault.ReadEmbeddedString(9678)
            TileColor = GetColorFromHexa(tmpres)
        End Try

        Try
            ' The four tile flags and the four ShowBack numbers that follow each default
            ' independently, to False or 0.
            ShowNormaltile = Boolean.Parse(mystringarray(44))
        Catch ex As Exception
            ShowNormaltile = False
        End Try

        Try
            ShowAlldaytile = Boolean.Parse(mystringarray(45))
        Catch ex As Exception
            ShowAlldaytile = False

        End Try

        Try
            ShowMonthtile = Boolean.Parse(mystringarray(46))
        Catch ex As Exception
            ShowMonthtile = False
        End Try

        Try
            ShowWeektile = Boolean.Parse(mystringarray(47))
        Catch ex As Exception
            ShowWeektile = False
        End Try

        Try
            ShowBackNormal = Integer.Parse(mystringarray(48))

        Catch ex As Exception
            ShowBackNormal = 0
        End Try
        Try
            ShowBackAllday = Integer.Parse(mystringarray(49))

        Catch ex As Exception
            ShowBackAllday = 0
        End Try
        Try
            ShowBackMonat = Integer.Parse(mystringarray(50))

        Catch ex As Exception
            ShowBackMonat = 0
        End Try
        Try
            ShowBackWochen = Integer.Parse(mystringarray(51))

        Catch ex As Exception
            ShowBackWochen = 0
        End Try

        ' Ten text and colour pairs sit in fields 61/62 through 79/80. Each pair is added as soon
        ' as it converts, and the first missing index or bad colour ends the loop while keeping
        ' the earlier pairs. With 70 fields (indices 0 to 69), pairs 61/62 to 67/68 are added,
        ' then reading index 70 stops the loop, leaving four entries.
        Dim j As Integer = 60
        Dim tmpString As String
        Dim tmpString2 As String
        Dim k As SolidColorBrush
        Try
            For i = j + 1 To j + 20 Step 2
                tmpString = mystringarray(i)
                tmpString2 = mystringarray(i + 1).Trim
                k = GetColorFromHexa(tmpString2)

                WortListe.Add(New ColorItem With {.Text = mystringarray(i).Trim, .Color = k})
            Next
        Catch ex As Exception

        End Try


        Dim x As Integer = 0

        ' Accounts are numbered from 1 in enumeration order, matching the indexes of Kalender and
        ' AccountColor. Appending the number keeps Kalendername entries distinct when two accounts
        ' share a name; two accounts named Mail become Mail1 and Mail2.
        For Each item In New Microsoft.Phone.UserData.Appointments().Accounts
            x += 1
            Kalendername(x) = item.Name & x.ToString
            AccountName(x) = item.Name

        Next

        For i = 1 To numAccounts
            Try
                ' These are read as one Boolean per account in account order, in fields 1 to 10.
                ' Accounts past the tenth have no field, and like a missing or non-Boolean field
                ' count as False.
                Kalender(i) = i <= 10 AndAlso Boolean.Parse(mystringarray(i))
            Catch
                Kalender(i) = False
            End Try
        Next

        ' SearchButton is created in code so that its Click can go to BuildAppointmentList; the
        ' Select Case below then replaces its text for the current language.
        Dim SearchButton As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(9700), UriKind.Relative))
        SearchButton.Text = ResourceVault.ReadEmbeddedString(9764)
        ApplicationBar.Buttons.Add(SearchButton)
        AddHandler SearchButton.Click, AddressOf BuildAppointmentList

        Dim btngittergrid As Grid = MainGrid

        ' Kultur is matched against embedded language codes, the first match wins, and Case Else
        ' covers every other language. Every branch adds the same two buttons wired to
        ' OpenDetailsPage and OpenWeekView and renames Buttons(0) and MenuItems(1) to
        ' MenuItems(4). The page's application bar must therefore already define at least five
        ' menu items, or the indexing throws.
        Select Case Kultur
            Case ResourceVault.ReadEmbeddedString(9780)


                btngittergrid.ColumnDefinitions(0).Width = New GridLength(100)

                Dim LVBtnPfeilLinks As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(9788), UriKind.Relative))
                LVBtnPfeilLinks.Text = ResourceVault.ReadEmbeddedString(9840)
                ApplicationBar.Buttons.Add(LVBtnPfeilLinks)
                AddHandler LVBtnPfeilLinks.Click, AddressOf OpenDetailsPage

                Dim LVBtnPfeilRechts As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(9854), UriKind.Relative))
                LVBtnPfeilRechts.Text = ResourceVault.ReadEmbeddedString(9888)
                ApplicationBar.Buttons.Add(LVBtnPfeilRechts)
                AddHandler LVBtnPfeilRechts.Click, AddressOf OpenWeekView

                ' This branch has no about text, so AboutText is set to empty.
                AboutText = ""

                DirektWeekString = ResourceVault.ReadEmbeddedString(9902)
                DetailsString = ResourceVault.ReadEmbeddedString(9932)

                CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = ResourceVault.ReadEmbeddedString(9950)

                lblToday.Header = ResourceVault.ReadEmbeddedString(9966)

                lblTomorrow.Header = ResourceVault.ReadEmbeddedString(9980)

                lblWeek.Header = ResourceVault.ReadEmbeddedString(9996)
                lblNextWeek.Header = ResourceVault.ReadEmbeddedString(10022)
                SearchButton.Text = ResourceVault.ReadEmbeddedString(10052)
                CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10066)
                CType(ApplicationBar.MenuItems(2), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10096)
                CType(ApplicationBar.MenuItems(3), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10126)
                CType(ApplicationBar.MenuItems(4), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10160)

            Case ResourceVault.ReadEmbeddedString(10198)

                btngittergrid.ColumnDefinitions(0).Width = New GridLength(140)


                Dim LVBtnPfeilLinks As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(10206), UriKind.Relative))
                LVBtnPfeilLinks.Text = ResourceVault.ReadEmbeddedString(10258)
                ApplicationBar.Buttons.Add(LVBtnPfeilLinks)
                AddHandler LVBtnPfeilLinks.Click, AddressOf OpenDetailsPage

                Dim LVBtnPfeilRechts As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(10270), UriKind.Relative))
                LVBtnPfeilRechts.Text = ResourceVault.ReadEmbeddedString(10304)
                ApplicationBar.Buttons.Add(LVBtnPfeilRechts)
                AddHandler LVBtnPfeilRechts.Click, AddressOf OpenWeekView


                AboutText = ""

                DirektWeekString = ResourceVault.ReadEmbeddedString(10322)
                DetailsString = ResourceVault.ReadEmbeddedString(10362)

                CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = ResourceVault.ReadEmbeddedString(10380)

                lblToday.Header = ResourceVault.ReadEmbeddedString(10396)
                lblTomorrow.Header = ResourceVault.ReadEmbeddedString(10422)
                lblWeek.Header = ResourceVault.ReadEmbeddedString(10438)
                lblNextWeek.Header = ResourceVault.ReadEmbeddedString(10468)
                SearchButton.Text = ResourceVault.ReadEmbeddedString(10506)
                CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10526)
                CType(ApplicationBar.MenuItems(2), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10546)
                CType(ApplicationBar.MenuItems(3), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10570)
                CType(ApplicationBar.MenuItems(4), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(10620)

            Case ResourceVault.ReadEmbeddedString(10662)

                btngittergrid.ColumnDefinitions(0).Width = New GridLength(140)

                Dim LVBtnPfeilLinks As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(10670), UriKind.Relative))
                LVBtnPfeilLinks.Text = ResourceVault.ReadEmbeddedString(10722)
                ApplicationBar.Buttons.Add(LVBtnPfeilLinks)
                AddHandler LVBtnPfeilLinks.Click, AddressOf OpenDetailsPage


                Dim LVBtnPfeilRechts As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(10752), UriKind.Relative))
                LVBtnPfeilRechts.Text = ResourceVault.ReadEmbeddedString(10786)
                ApplicationBar.Buttons.Add(LVBtnPfeilRechts)
                AddHandler LVBtnPfeilRechts.Click, AddressOf OpenWeekView

                AboutText = ResourceVault.ReadEmbeddedString(10824)

                DirektWeekString = ResourceVault.ReadEmbeddedString(10954)
                DetailsString = ResourceVault.ReadEmbeddedString(10994)

                CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = ResourceVault.ReadEmbeddedString(11014)

                lblToday.Header = ResourceVault.ReadEmbeddedString(11038)
                lblTomorrow.Header = ResourceVault.ReadEmbeddedString(11050)
                lblWeek.Header = ResourceVault.ReadEmbeddedString(11066)
                lblNextWeek.Header = ResourceVault.ReadEmbeddedString(11102)
                SearchButton.Text = ResourceVault.ReadEmbeddedString(11142)
                CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11160)
                CType(ApplicationBar.MenuItems(2), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11182)
                CType(ApplicationBar.MenuItems(3), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11206)
                CType(ApplicationBar.MenuItems(4), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11242)

            Case ResourceVault.ReadEmbeddedString(11284)


                btngittergrid.ColumnDefinitions(0).Width = New GridLength(100)

                Dim LVBtnPfeilLinks As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(11292), UriKind.Relative))
                LVBtnPfeilLinks.Text = ResourceVault.ReadEmbeddedString(11344)
                ApplicationBar.Buttons.Add(LVBtnPfeilLinks)
                AddHandler LVBtnPfeilLinks.Click, AddressOf OpenDetailsPage


                Dim LVBtnPfeilRechts As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(11350), UriKind.Relative))
                LVBtnPfeilRechts.Text = ResourceVault.ReadEmbeddedString(11384)
                ApplicationBar.Buttons.Add(LVBtnPfeilRechts)
                AddHandler LVBtnPfeilRechts.Click, AddressOf OpenWeekView


                ' This branch leaves DirektWeekString unset. It is the only one that also retitles
                ' MenuItems(0) and lblAgenda; the other branches keep the page's own text for
                ' those.
                AboutText = ResourceVault.ReadEmbeddedString(11390)

                DetailsString = ResourceVault.ReadEmbeddedString(11434)

                CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = ResourceVault.ReadEmbeddedString(11442)

                lblAgenda.Header = ResourceVault.ReadEmbeddedString(11450)
                lblToday.Header = ResourceVault.ReadEmbeddedString(11458)
                lblTomorrow.Header = ResourceVault.ReadEmbeddedString(11466)
                lblWeek.Header = ResourceVault.ReadEmbeddedString(11474)
                lblNextWeek.Header = ResourceVault.ReadEmbeddedString(11482)
                SearchButton.Text = ResourceVault.ReadEmbeddedString(11490)
                CType(ApplicationBar.MenuItems(0), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11498)
                CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11506)
                CType(ApplicationBar.MenuItems(2), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11514)
                CType(ApplicationBar.MenuItems(3), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11522)
                CType(ApplicationBar.MenuItems(4), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11534)

            Case Else

                ' The width of MainGrid's first column depends on the language, ranging from
                ' 100 to 140 across the branches.
                btngittergrid.ColumnDefinitions(0).Width = New GridLength(120)

                Dim LVBtnPfeilLinks As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(11546), UriKind.Relative))
                LVBtnPfeilLinks.Text = ResourceVault.ReadEmbeddedString(11598)
                ApplicationBar.Buttons.Add(LVBtnPfeilLinks)
                AddHandler LVBtnPfeilLinks.Click, AddressOf OpenDetailsPage

                Dim LVBtnPfeilRechts As ApplicationBarIconButton = New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(11622), UriKind.Relative))
                LVBtnPfeilRechts.Text = ResourceVault.ReadEmbeddedString(11656)
                ApplicationBar.Buttons.Add(LVBtnPfeilRechts)
                AddHandler LVBtnPfeilRechts.Click, AddressOf OpenWeekView

                AboutText = ResourceVault.ReadEmbeddedString(11678)

                DirektWeekString = ResourceVault.ReadEmbeddedString(11808)
                DetailsString = ResourceVault.ReadEmbeddedString(11830)

                CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = ResourceVault.ReadEmbeddedString(11848)

                lblToday.Header = ResourceVault.ReadEmbeddedString(11860)
                lblTomorrow.Header = ResourceVault.ReadEmbeddedString(11874)
                lblWeek.Header = ResourceVault.ReadEmbeddedString(11894)
                lblNextWeek.Header = ResourceVault.ReadEmbeddedString(11916)
                SearchButton.Text = ResourceVault.ReadEmbeddedString(11938)
                CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11954)
                CType(ApplicationBar.MenuItems(2), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11974)
                CType(ApplicationBar.MenuItems(3), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(11992)
                CType(ApplicationBar.MenuItems(4), ApplicationBarMenuItem).Text = ResourceVault.ReadEmbeddedString(12030)
        End Select

        ' Clearing the local only drops this variable's reference; the width set on MainGrid
        ' remains.
        btngittergrid = Nothing

        Dim resource As Visibility

        ' Visible here sets curTheme to False with a light grey of 211 per channel; otherwise
        ' curTheme is True with a dark grey of 50.
        resource = CType(Resources(ResourceVault.ReadEmbeddedString(12066)), Visibility)

        If resource = Visibility.Visible Then
            curTheme = False
            HellGrau = New System.Windows.Media.SolidColorBrush(Color.FromArgb(255, 211, 211, 211))
        Else
            curTheme = True
            HellGrau = New SolidColorBrush(Color.FromArgb(255, 50, 50, 50))
        End If


        ' From here HandleTimerTick runs once a second while the timer runs; the timer is started
        ' before the page is shown.
        Dim myTimer As DispatcherTimer = New DispatcherTimer()

        myTimer.Interval = TimeSpan.FromSeconds(1)

        AddHandler myTimer.Tick, AddressOf HandleTimerTick
        myTimer.Start()

        ' A trial copy never hides the page or applies a saved start view, whatever
        ' StartWithWeekView holds.
        If App.IsTrial Then
            InitMessage.Visibility = Windows.Visibility.Collapsed
        Else
            If StartWithWeekView > 0 And StartWithWeekView < 5 Then

                ' The pivot and title are made transparent, the bar is hidden and InitMessage is
                ' shown, whether or not ApplyStartView is called; this constructor does not undo
                ' these settings.
                PivotMain.Opacity = 0
                ApplicationTitle.Opacity = 0
                InitMessage.Visibility = Windows.Visibility.Visible
                ApplicationBar.IsVisible = False

                If LiveTileGenerated = True Then
                    ' ApplyStartView gets Nothing for both sender and arguments, so it must not rely
                    ' on either. It runs only when LiveTileGenerated is set.
                    ApplyStartView(Nothing, Nothing)
                End If
            Else
                InitMessage.Visibility = Windows.Visibility.Collapsed
            End If

        End If


    End Sub


End Class
