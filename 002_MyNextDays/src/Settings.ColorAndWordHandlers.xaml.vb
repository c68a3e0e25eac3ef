' Handles the settings page's color swatches, its word list and its landscape grid-size boxes, and
' keeps the chosen values in shared MainPage fields. Picking a color is a round trip. A tap
' records in _colorTarget what is being colored, preloads MainPage.SelectedColor and navigates
' away. When the page lays out again, UserControl_LayoutUpdated copies MainPage.SelectedColor into
' the matching MainPage field and rectangle. Words are removed from SubjectListBox and
' MainPage.WortListe together by index. Grid text is parsed and clamped into MainPage counts, and
' several handlers enable the first application bar button or set DataChanged to mark changes.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports System.Windows.Shapes
Imports System.Globalization
Imports Localization
Partial Public Class Settings
    Inherits PhoneApplicationPage
    ''' <summary>
    ''' Names the target of the pending color pick and is set by OnSwatchTapped and OnSaveWordClick.
    ''' UserControl_LayoutUpdated compares it against embedded strings, and a value that matches
    ''' none of its cases makes that handler do nothing.
    ''' </summary>
    Private _colorTarget As String
    ''' <summary>
    ''' Runs on every layout pass, including the one after the page is shown again, and that is how
    ''' the picked color gets applied. _colorTarget is not reset here, so later passes repeat the
    ''' same assignment with whatever MainPage.SelectedColor holds at that time. Each case writes
    ''' the shared MainPage field first and then paints the rectangle from that field, so both hold
    ''' the same brush.
    ''' </summary>
    Private Sub UserControl_LayoutUpdated(ByVal sender As Object, ByVal e As EventArgs)
        Select Case _colorTarget
            ' Each of the four fixed targets has its own rectangle on the page. The account
            ' targets below find their rectangles by searching AccColorPanel instead.
            Case ResourceVault.ReadEmbeddedString(45606)
                MainPage.colorWeekFullday = MainPage.SelectedColor
                Me.rctAllday().Fill = MainPage.colorWeekFullday
            Case ResourceVault.ReadEmbeddedString(45626)
                MainPage.colorWeekStandard = MainPage.SelectedColor
                Me.rctStandard.Fill = MainPage.colorWeekStandard
            Case ResourceVault.ReadEmbeddedString(45650)
                MainPage.colorWeekFortsetzung = MainPage.SelectedColor
                Me.rctContday().Fill = MainPage.colorWeekFortsetzung
            Case ResourceVault.ReadEmbeddedString(45672)
                MainPage.TileColor = MainPage.SelectedColor
                Me.rctTileColor().Fill = MainPage.TileColor
            Case ResourceVault.ReadEmbeddedString(45698)
                ' Each account row is a StackPanel in AccColorPanel whose first child must be a
                ' Rectangle, or the cast throws. Every row whose rectangle name contains the
                ' marker is repainted, not just the first.
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45714)) Then
                            rect.Fill = MainPage.SelectedColor
                            ' AccountColor is indexed from 1 here. Cases 1 through 10 map to
                            ' indices 1 through 10 in the same order as the Select block in
                            ' OnSwatchTapped, so the two blocks must be changed together.
                            MainPage.AccountColor(1) = MainPage.SelectedColor
                        End If
                    End If
                Next
            ' Same search as the case above, with its own marker and AccountColor(2). The
            ' remaining account cases differ only in marker and index.
            Case ResourceVault.ReadEmbeddedString(45732)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45748)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(2) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45766)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45782)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(3) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45800)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45816)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(4) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45834)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45850)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(5) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45868)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45884)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(6) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45902)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45918)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(7) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45936)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45952)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(8) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(45970)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(45986)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(9) = MainPage.SelectedColor
                        End If
                    End If
                Next
            Case ResourceVault.ReadEmbeddedString(46004)
                Dim sp As StackPanel
                For Each child As Object In Me.AccColorPanel().Children
                    If TypeOf child Is StackPanel Then
                        sp = CType(child, StackPanel)
                        Dim rect = CType(sp.Children(0), Rectangle)
                        Dim nm = rect.Name
                        If nm.Contains(ResourceVault.ReadEmbeddedString(46022)) Then
                            rect.Fill = MainPage.SelectedColor
                            MainPage.AccountColor(10) = MainPage.SelectedColor
                        End If
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Empty handler. The gesture is accepted and nothing happens.
    ''' </summary>
    Private Sub OnPreviewTap(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
    End Sub

    Private Sub OnSecondaryTap(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
    End Sub

    Private Sub OnHoldTap(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
    End Sub

    ''' <summary>
    ''' Tapping an account swatch only opens the picker while chkColAccount is checked.
    ''' </summary>
    Private Sub OnSwatchTapped(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
        'selected AccountColor[i]
        If Me.chkColAccount().IsChecked = True Then
            ' The sender must be a Rectangle or the cast throws, and its Name picks the account. A
            ' name that matches no case leaves _colorTarget and SelectedColor as they were, yet
            ' the navigation below still happens.
            Dim tagrectangle = CType(sender, Rectangle)
            Select Case tagrectangle.Name
                Case ResourceVault.ReadEmbeddedString(46042)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46060)
                    ' SelectedColor is preloaded with the account's current color. If it is still
                    ' unchanged when the page lays out again, LayoutUpdated writes the same color
                    ' back.
                    MainPage.SelectedColor = MainPage.AccountColor(1)
                Case ResourceVault.ReadEmbeddedString(46076)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46094)
                    MainPage.SelectedColor = MainPage.AccountColor(2)
                Case ResourceVault.ReadEmbeddedString(46110)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46128)
                    MainPage.SelectedColor = MainPage.AccountColor(3)
                Case ResourceVault.ReadEmbeddedString(46144)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46162)
                    MainPage.SelectedColor = MainPage.AccountColor(4)
                Case ResourceVault.ReadEmbeddedString(46178)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46196)
                    MainPage.SelectedColor = MainPage.AccountColor(5)
                Case ResourceVault.ReadEmbeddedString(46212)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46230)
                    MainPage.SelectedColor = MainPage.AccountColor(6)
                Case ResourceVault.ReadEmbeddedString(46246)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46264)
                    MainPage.SelectedColor = MainPage.AccountColor(7)
                Case ResourceVault.ReadEmbeddedString(46280)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46298)
                    MainPage.SelectedColor = MainPage.AccountColor(8)
                Case ResourceVault.ReadEmbeddedString(46314)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46332)
                    MainPage.SelectedColor = MainPage.AccountColor(9)
                Case ResourceVault.ReadEmbeddedString(46348)
                    _colorTarget = ResourceVault.ReadEmbeddedString(46368)
                    MainPage.SelectedColor = MainPage.AccountColor(10)
            End Select
            ' This navigation must come after _colorTarget and SelectedColor are set, because the
            ' color is read back from them when this page lays out again.
            Me.NavigationService.Navigate(New Uri(ResourceVault.ReadEmbeddedString(46386), UriKind.Relative))
            ' DataChanged is set as soon as the other page is opened, whether or not a new color
            ' is chosen there.
            DataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Records the chkColAccount state in MainPage.AccountsFarbe. The change counts as data either
    ''' way.
    ''' </summary>
    Private Sub OnAccountColorToggled(ByVal sender As Object, ByVal e As RoutedEventArgs)
        'wenn BtnApplyToAllAccounts gechecked
        If Me.chkColAccount().IsChecked = True Then
            'alle setzen
            MainPage.AccountsFarbe = True
            ' generate_AccountRct is called only when the option is switched on. Switching it off
            ' only clears the flag.
            Me.generate_AccountRct()
        Else
            MainPage.AccountsFarbe = False
        End If
        DataChanged = True
    End Sub

    Private Sub OnClearWordClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Buttons(0) is treated as the save button and must be an ApplicationBarIconButton or the
        ' cast throws. Clearing the text disables it until OnSaveWordClick or one of the grid
        ' handlers enables it again.
        Dim appbarbuttonsave As ApplicationBarIconButton = CType(Me.ApplicationBar.Buttons(0), ApplicationBarIconButton)
        appbarbuttonsave.IsEnabled = False
        Me.txtTitle().Text = String.Empty
    End Sub

    Private Sub OnSaveWordClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Trim drops leading and trailing spaces, so "  Gym " is stored as "Gym", and an all-blank
        ' entry becomes an empty string.
        Me.CurrentWord = Me.txtTitle().Text.Trim()
        ' Sets a color target before navigating. The picked color then goes through
        ' UserControl_LayoutUpdated on the next layout pass, provided this value matches one of
        ' its cases.
        _colorTarget = ResourceVault.ReadEmbeddedString(46414)
        Dim appbarbuttonsave As ApplicationBarIconButton = CType(Me.ApplicationBar.Buttons(0), ApplicationBarIconButton)
        appbarbuttonsave.IsEnabled = True
        Me.NavigationService.Navigate(New Uri(ResourceVault.ReadEmbeddedString(46432), UriKind.Relative))
    End Sub

    Private Sub OnNavigatedNoOp(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub OnDeleteWordTapped(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
        ' Any exception inside is caught and dropped, for example a selected item that is not a
        ' ListBoxItem with TextBlock content. In that case nothing is removed and no message
        ' appears.
        Try
            Dim item As ListBoxItem
            ' SelectedIndex is -1 when nothing is selected, and the check below turns that into a
            ' silent return.
            Dim selectedIndex As Int32 = Me.SubjectListBox().SelectedIndex
            If selectedIndex < 0 Then
                Exit Sub
            End If
            item = New ListBoxItem()
            Dim tB As New TextBlock()
            item = CType(Me.SubjectListBox().SelectedItem, ListBoxItem)
            ' The selected entry is expected to be a ListBoxItem holding a TextBlock. Its text
            ' becomes the caption of the confirmation box.
            tB = CType(item.Content, TextBlock)
            Dim word = tB.Text
            ' Cancel leaves both lists and DataChanged untouched.
            If MessageBox.Show(_deleteMessage, word, MessageBoxButton.OKCancel) = MessageBoxResult.OK Then
                ' SubjectListBox and MainPage.WortListe are removed at the same index, so the two must
                ' stay in the same order and length. Otherwise the wrong word is deleted from the
                ' stored list.
                Me.SubjectListBox().Items.RemoveAt(selectedIndex)
                MainPage.WortListe.RemoveAt(selectedIndex)
                DataChanged = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnBackNavigating(ByVal sender As Object, ByVal e As EventArgs)
        ' In trial mode a navigation to another page is requested first. The method still goes on
        ' to StoreData and GoBack in either case.
        If App.IsTrial Then
            Me.NavigationService.Navigate(New Uri(ResourceVault.ReadEmbeddedString(46460), UriKind.Relative))
        End If
        ' StoreData runs before GoBack, so the settings are written before the page is left.
        ' GoBack is skipped when there is no back entry, and the page stays shown.
        StoreData()
        If (Me.NavigationService.CanGoBack) Then
            Me.NavigationService.GoBack()
        End If
    End Sub

    Private Sub OnEmptyClickA(ByVal sender As Object, ByVal e As RoutedEventArgs)
    End Sub

    Private Sub OnNormalColumnsChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Accepted text is clamped to 2..7 columns and written back when it was out of range: "9"
        ' becomes 7, "1" becomes 2 and "5" stays 5. Text that isInteger rejects, such as "abc", is
        ' replaced by the stored count, which stays unchanged.
        If isInteger(Me.txtLandColsNorm().Text, NumberStyles.Integer) Then
            MainPage.NumSpaltenLandscapeMonatNormal = Int32.Parse(Me.txtLandColsNorm().Text)
            If MainPage.NumSpaltenLandscapeMonatNormal < 2 Then
                MainPage.NumSpaltenLandscapeMonatNormal = 2
                Me.txtLandColsNorm().Text = MainPage.NumSpaltenLandscapeMonatNormal.ToString()
            End If
            If MainPage.NumSpaltenLandscapeMonatNormal > 7 Then
                MainPage.NumSpaltenLandscapeMonatNormal = 7
                Me.txtLandColsNorm().Text = MainPage.NumSpaltenLandscapeMonatNormal.ToString()
            End If
        Else
            Me.txtLandColsNorm().Text = MainPage.NumSpaltenLandscapeMonatNormal.ToString()
        End If
        ' The save button is enabled on every call, even when the input was rejected and nothing
        ' changed.
        Dim appbarbuttonsave As ApplicationBarIconButton = CType(Me.ApplicationBar.Buttons(0), ApplicationBarIconButton)
        appbarbuttonsave.IsEnabled = True
    End Sub

    Private Sub OnTallColumnsChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Same rules as OnNormalColumnsChanged, applied to txtLandColsZoomed and
        ' NumSpaltenLandscapeMonatHoch.
        If isInteger(Me.txtLandColsZoomed().Text, NumberStyles.Integer) Then

            MainPage.NumSpaltenLandscapeMonatHoch = Int32.Parse(Me.txtLandColsZoomed().Text)
            If MainPage.NumSpaltenLandscapeMonatHoch < 2 Then
                MainPage.NumSpaltenLandscapeMonatHoch = 2
                Me.txtLandColsZoomed().Text = MainPage.NumSpaltenLandscapeMonatHoch.ToString()
            End If
            If MainPage.NumSpaltenLandscapeMonatHoch > 7 Then
                MainPage.NumSpaltenLandscapeMonatHoch = 7
                Me.txtLandColsZoomed().Text = MainPage.NumSpaltenLandscapeMonatHoch.ToString()
            End If
        Else
            Me.txtLandColsZoomed().Text = MainPage.NumSpaltenLandscapeMonatHoch.ToString()
        End If
        Dim appbarbuttonsave As ApplicationBarIconButton = CType(Me.ApplicationBar.Buttons(0), ApplicationBarIconButton)
        appbarbuttonsave.IsEnabled = True
    End Sub

    Private Sub OnNormalRowsChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Rows are clamped to 1..MainPage.CurZeilenMonat. With CurZeilenMonat at 6, "8" becomes 6
        ' and "0" becomes 1. The upper check runs second, so if CurZeilenMonat were below 1, its
        ' value would win over the lower bound.
        If isInteger(Me.txtLandRowsNorm().Text, NumberStyles.Integer) Then
            MainPage.NumZeilenLandscapeMonatNormal = Int32.Parse(Me.txtLandRowsNorm().Text)
            If MainPage.NumZeilenLandscapeMonatNormal < 1 Then
                MainPage.NumZeilenLandscapeMonatNormal = 1
                Me.txtLandRowsNorm().Text = MainPage.NumZeilenLandscapeMonatNormal.ToString()
            End If
            If MainPage.NumZeilenLandscapeMonatNormal > MainPage.CurZeilenMonat Then
                MainPage.NumZeilenLandscapeMonatNormal = MainPage.CurZeilenMonat
                Me.txtLandRowsNorm().Text = MainPage.NumZeilenLandscapeMonatNormal.ToString()
            End If
        Else
            Me.txtLandRowsNorm().Text = MainPage.NumZeilenLandscapeMonatNormal.ToString()
        End If
        Dim appbarbuttonsave As ApplicationBarIconButton = CType(Me.ApplicationBar.Buttons(0), ApplicationBarIconButton)
        appbarbuttonsave.IsEnabled = True
    End Sub

    Private Sub OnTallRowsChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Same rules as OnNormalRowsChanged, but the text is read from and written back to
        ' LocationBox, and the result goes to NumZeilenLandscapeMonatHoch.
        If isInteger(Me.LocationBox().Text, NumberStyles.Integer) Then
            MainPage.NumZeilenLandscapeMonatHoch = Int32.Parse(Me.LocationBox().Text)
            If MainPage.NumZeilenLandscapeMonatHoch < 1 Then
                MainPage.NumZeilenLandscapeMonatHoch = 1
                Me.LocationBox().Text = MainPage.NumZeilenLandscapeMonatHoch.ToString()
            End If
            If MainPage.NumZeilenLandscapeMonatHoch > MainPage.CurZeilenMonat Then
                MainPage.NumZeilenLandscapeMonatHoch = MainPage.CurZeilenMonat
                Me.LocationBox().Text = MainPage.NumZeilenLandscapeMonatHoch.ToString()
            End If
        Else
            Me.LocationBox().Text = MainPage.NumZeilenLandscapeMonatHoch.ToString()
        End If
        Dim appbarbuttonsave As ApplicationBarIconButton = CType(Me.ApplicationBar.Buttons(0), ApplicationBarIconButton)
        appbarbuttonsave.IsEnabled = True
    End Sub

End Class
