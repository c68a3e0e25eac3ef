Imports System.Windows.Controls
Imports Microsoft.Phone.Controls

Partial Public Class PivotWeek

    Inherits PhoneApplicationPage

#Region "Méthodes d'événementiel"

    ''' <summary>
    ''' Lorsqu'on effectue une rotation de l'écran, on redimensionne les différents volets de l'interface
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="o"></param>
    ''' <remarks></remarks>
    Private Sub OnOrientationChanged(ByVal e As Object, ByVal o As OrientationChangedEventArgs)

        ' PageOrientation is a flag set, so masking with Portrait matches both PortraitUp and
        ' PortraitDown. Every other value, None included, takes the landscape branch. Each branch
        ' sets every panel size, grid shape, cell position, label text and visibility it touches,
        ' so the result does not depend on the orientation that came before.
        If (o.Orientation And PageOrientation.Portrait) = PageOrientation.Portrait Then
            '' Portrait
            _layoutPhase = 0

            ' Each panel has its own flag. When the flag is False, the panel and its bar take
            ' _collapsedHeight; when it is True, they take _initialHeight. The width is
            ' _contentWidth either way. The bar height is kept equal to its panel's height.
            If (Not _contentRowsToggled) Then
                Me.GetContentPanel1().Height = _collapsedHeight
                Me.GetContentPanel1().Width = _contentWidth
                Me.HighlightBar().Height = _collapsedHeight
            Else
                Me.GetContentPanel1().Height = _initialHeight
                Me.GetContentPanel1().Width = _contentWidth
                Me.HighlightBar().Height = _initialHeight
            End If

            ' Same rule for the second panel, whose bar is BackdropBar.
            If (Not _isRefreshing) Then
                Me.ContentGrid().Height = _collapsedHeight
                Me.ContentGrid().Width = _contentWidth
                Me.BackdropBar().Height = _collapsedHeight
            Else
                Me.ContentGrid().Height = _initialHeight
                Me.ContentGrid().Width = _contentWidth
                Me.BackdropBar().Height = _initialHeight
            End If

            ' Same rule for the third panel, whose bar is GetSixthRectangle.
            If (Not _isNavigating) Then
                Me.GetHeaderGrid().Height = _collapsedHeight
                Me.GetHeaderGrid().Width = _contentWidth
                Me.GetSixthRectangle().Height = _collapsedHeight
            Else
                Me.GetHeaderGrid().Height = _initialHeight
                Me.GetHeaderGrid().Width = _contentWidth
                Me.GetSixthRectangle().Height = _initialHeight
            End If

            ' Same rule for the fourth panel, whose bar is get_MondayMarker.
            If (Not _isDirty) Then
                Me.GetFooterGrid().Height = _collapsedHeight
                Me.GetFooterGrid().Width = _contentWidth
                Me.get_MondayMarker().Height = _collapsedHeight
            Else
                Me.GetFooterGrid().Height = _initialHeight
                Me.GetFooterGrid().Width = _contentWidth
                Me.get_MondayMarker().Height = _initialHeight
            End If

            '' On attribue sa position dans la grille à chaque élément
            '' Ceci après avoir défini les colonnes et les lignes

            ''''' Definition de la grille '''''
            Dim cd1 As New ColumnDefinition
            ' Each panel gets two columns and four rows: cd1 and cd2 with rd1 to rd4 for the first
            ' panel, cd3 and cd4 with rd5 to rd8 for the second, and so on. These are left at the
            ' default star sizes, so the columns split the panel width in half and the rows split
            ' its height in quarters. For example, a height of 400 gives four rows of 100.
            Dim cd2 As New ColumnDefinition
            Dim cd3 As ColumnDefinition
            Dim cd4 As ColumnDefinition
            Dim cd5 As ColumnDefinition
            Dim cd6 As ColumnDefinition
            Dim cd7 As ColumnDefinition
            Dim cd8 As ColumnDefinition
            Dim rd1 As New RowDefinition
            Dim rd2 As New RowDefinition
            Dim rd3 As New RowDefinition
            Dim rd4 As New RowDefinition
            cd3 = New ColumnDefinition
            cd4 = New ColumnDefinition
            Dim rd5 As New RowDefinition
            Dim rd6 As New RowDefinition
            Dim rd7 As New RowDefinition
            Dim rd8 As New RowDefinition
            cd5 = New ColumnDefinition
            cd6 = New ColumnDefinition
            Dim rd9 As New RowDefinition
            Dim rd10 As New RowDefinition
            Dim rd11 As New RowDefinition
            Dim rd12 As New RowDefinition
            cd7 = New ColumnDefinition
            cd8 = New ColumnDefinition
            Dim rd13 As New RowDefinition
            Dim rd14 As New RowDefinition
            Dim rd15 As New RowDefinition
            Dim rd16 As New RowDefinition

            ' A ColumnDefinition or RowDefinition can belong to only one grid's collection, which
            ' is why each of the four panels gets its own new objects. Adding one that another
            ' grid already owns throws. Clear comes first so the panel ends with exactly two
            ' columns and four rows instead of appending to the old set.
            Me.GetContentPanel1().ColumnDefinitions.Clear()
            Me.GetContentPanel1().ColumnDefinitions.Add(cd1)
            Me.GetContentPanel1().ColumnDefinitions.Add(cd2)
            Me.GetContentPanel1().RowDefinitions.Clear()
            Me.GetContentPanel1().RowDefinitions.Add(rd1)
            Me.GetContentPanel1().RowDefinitions.Add(rd2)
            Me.GetContentPanel1().RowDefinitions.Add(rd3)
            Me.GetContentPanel1().RowDefinitions.Add(rd4)
            ' Cells fill row by row: item k goes to row k \ 2, column k Mod 2, so the sixth item
            ' (k = 5) lands in row 2, column 1. Each list below gets the same row and column as
            ' the label of the same index. There are eight labels but only seven lists, so the
            ' last cell (row 3, column 1) is given only a label.
            Grid.SetRow(Me.GetTagesTitel01, 0)
            Grid.SetColumn(Me.GetTagesTitel01, 0)
            Grid.SetRow(Me.GetTagesTitel02, 0)
            Grid.SetColumn(Me.GetTagesTitel02, 1)
            Grid.SetRow(Me.HeaderLabel, 1)
            Grid.SetColumn(Me.HeaderLabel, 0)
            Grid.SetRow(Me.TitleLabel, 1)
            Grid.SetColumn(Me.TitleLabel, 1)
            Grid.SetRow(Me.DateLabel, 2)
            Grid.SetColumn(Me.DateLabel, 0)
            Grid.SetRow(Me.SummaryLabel, 2)
            Grid.SetColumn(Me.SummaryLabel, 1)
            Grid.SetRow(Me.CountLabel, 3)
            Grid.SetColumn(Me.CountLabel, 0)
            Grid.SetRow(Me.TodayLabel, 3)
            Grid.SetColumn(Me.TodayLabel, 1)
            ' Every element is placed again because its Grid.Row and Grid.Column keep the values
            ' from the previous orientation. A landscape column of 2 or 3 left unchanged would be
            ' clamped into the last of the two portrait columns instead of the intended cell.
            Grid.SetRow(Me.GetListBox01, 0)
            Grid.SetColumn(Me.GetListBox01, 0)
            Grid.SetRow(Me.GetListBox02, 0)
            Grid.SetColumn(Me.GetListBox02, 1)
            Grid.SetRow(Me.ContentList, 1)
            Grid.SetColumn(Me.ContentList, 0)
            Grid.SetRow(Me.DayList, 1)
            Grid.SetColumn(Me.DayList, 1)
            Grid.SetRow(Me.WeekList, 2)
            Grid.SetColumn(Me.WeekList, 0)
            Grid.SetRow(Me.MonthList, 2)
            Grid.SetColumn(Me.MonthList, 1)
            Grid.SetRow(Me.YearList, 3)
            Grid.SetColumn(Me.YearList, 0)
            ' The second panel gets the same two-by-four shape with its own new definitions, and
            ' its items follow the same k \ 2, k Mod 2 placement.
            Me.ContentGrid().ColumnDefinitions.Clear()
            Me.ContentGrid().ColumnDefinitions.Add(cd3)
            Me.ContentGrid().ColumnDefinitions.Add(cd4)
            Me.ContentGrid().RowDefinitions.Clear()
            Me.ContentGrid().RowDefinitions.Add(rd5)
            Me.ContentGrid().RowDefinitions.Add(rd6)
            Me.ContentGrid().RowDefinitions.Add(rd7)
            Me.ContentGrid().RowDefinitions.Add(rd8)
            Grid.SetRow(Me.HintLabel, 0)
            Grid.SetColumn(Me.HintLabel, 0)
            Grid.SetRow(Me.NoteLabel, 0)
            Grid.SetColumn(Me.NoteLabel, 1)
            Grid.SetRow(Me.RangeLabel, 1)
            Grid.SetColumn(Me.RangeLabel, 0)
            Grid.SetRow(Me.StatusLabel, 1)
            Grid.SetColumn(Me.StatusLabel, 1)
            Grid.SetRow(Me.FooterLabel, 2)
            Grid.SetColumn(Me.FooterLabel, 0)
            Grid.SetRow(Me.ErrorLabel, 2)
            Grid.SetColumn(Me.ErrorLabel, 1)
            Grid.SetRow(Me.ReminderLabel, 3)
            Grid.SetColumn(Me.ReminderLabel, 0)
            Grid.SetRow(Me.ActionLabel, 3)
            Grid.SetColumn(Me.ActionLabel, 1)
            Grid.SetRow(Me.ScrollList, 0)
            Grid.SetColumn(Me.ScrollList, 0)
            Grid.SetRow(Me.SwipeList, 0)
            Grid.SetColumn(Me.SwipeList, 1)
            Grid.SetRow(Me.FilterList, 1)
            Grid.SetColumn(Me.FilterList, 0)
            Grid.SetRow(Me.SortList, 1)
            Grid.SetColumn(Me.SortList, 1)
            Grid.SetRow(Me.GroupList, 2)
            Grid.SetColumn(Me.GroupList, 0)
            Grid.SetRow(Me.ViewList, 2)
            Grid.SetColumn(Me.ViewList, 1)
            Grid.SetRow(Me.ChoiceList, 3)
            Grid.SetColumn(Me.ChoiceList, 0)
            Me.GetHeaderGrid().ColumnDefinitions.Clear()
            Me.GetHeaderGrid().ColumnDefinitions.Add(cd5)
            Me.GetHeaderGrid().ColumnDefinitions.Add(cd6)
            Me.GetHeaderGrid().RowDefinitions.Clear()
            Me.GetHeaderGrid().RowDefinitions.Add(rd9)
            Me.GetHeaderGrid().RowDefinitions.Add(rd10)
            Me.GetHeaderGrid().RowDefinitions.Add(rd11)
            Me.GetHeaderGrid().RowDefinitions.Add(rd12)
            Grid.SetRow(Me.GetTitleText, 0)
            Grid.SetColumn(Me.GetTitleText, 0)
            Grid.SetRow(Me.GetFirstText, 0)
            Grid.SetColumn(Me.GetFirstText, 1)
            Grid.SetRow(Me.GetSecondText, 1)
            Grid.SetColumn(Me.GetSecondText, 0)
            Grid.SetRow(Me.GetThirdText, 1)
            Grid.SetColumn(Me.GetThirdText, 1)
            Grid.SetRow(Me.GetFourthText, 2)
            Grid.SetColumn(Me.GetFourthText, 0)
            Grid.SetRow(Me.GetFifthText, 2)
            Grid.SetColumn(Me.GetFifthText, 1)
            Grid.SetRow(Me.GetSixthText, 3)
            Grid.SetColumn(Me.GetSixthText, 0)
            Grid.SetRow(Me.GetSeventhText, 3)
            Grid.SetColumn(Me.GetSeventhText, 1)
            Grid.SetRow(Me.GetFirstList, 0)
            Grid.SetColumn(Me.GetFirstList, 0)
            Grid.SetRow(Me.GetSecondList, 0)
            Grid.SetColumn(Me.GetSecondList, 1)
            Grid.SetRow(Me.GetThirdList, 1)
            Grid.SetColumn(Me.GetThirdList, 0)
            Grid.SetRow(Me.GetFourthList, 1)
            Grid.SetColumn(Me.GetFourthList, 1)
            Grid.SetRow(Me.GetFifthList, 2)
            Grid.SetColumn(Me.GetFifthList, 0)
            Grid.SetRow(Me.GetSixthList, 2)
            Grid.SetColumn(Me.GetSixthList, 1)
            Grid.SetRow(Me.GetSeventhList, 3)
            Grid.SetColumn(Me.GetSeventhList, 0)
            Me.GetFooterGrid().ColumnDefinitions.Clear()
            Me.GetFooterGrid().ColumnDefinitions.Add(cd7)
            Me.GetFooterGrid().ColumnDefinitions.Add(cd8)
            Me.GetFooterGrid().RowDefinitions.Clear()
            Me.GetFooterGrid().RowDefinitions.Add(rd13)
            Me.GetFooterGrid().RowDefinitions.Add(rd14)
            Me.GetFooterGrid().RowDefinitions.Add(rd15)
            Me.GetFooterGrid().RowDefinitions.Add(rd16)
            Grid.SetRow(Me.GetTwelfthText, 0)
            Grid.SetColumn(Me.GetTwelfthText, 0)
            Grid.SetRow(Me.GetEighthText, 0)
            Grid.SetColumn(Me.GetEighthText, 1)
            Grid.SetRow(Me.GetNinthText, 1)
            Grid.SetColumn(Me.GetNinthText, 0)
            Grid.SetRow(Me.GetEleventhText, 1)
            Grid.SetColumn(Me.GetEleventhText, 1)
            Grid.SetRow(Me.GetTenthText, 2)
            Grid.SetColumn(Me.GetTenthText, 0)
            Grid.SetRow(Me.get_TitleText, 2)
            Grid.SetColumn(Me.get_TitleText, 1)
            Grid.SetRow(Me.get_WeekHeader, 3)
            Grid.SetColumn(Me.get_WeekHeader, 0)
            Grid.SetRow(Me.get_EmptyStateText, 3)
            Grid.SetColumn(Me.get_EmptyStateText, 1)

            Grid.SetRow(Me.GetEighthList, 0)
            Grid.SetColumn(Me.GetEighthList, 0)
            Grid.SetRow(Me.GetNinthList, 0)
            Grid.SetColumn(Me.GetNinthList, 1)
            Grid.SetRow(Me.GetTenthList, 1)
            Grid.SetColumn(Me.GetTenthList, 0)
            Grid.SetRow(Me.GetEleventhList, 1)
            Grid.SetColumn(Me.GetEleventhList, 1)
            Grid.SetRow(Me.GetTwelfthList, 2)
            Grid.SetColumn(Me.GetTwelfthList, 0)
            Grid.SetRow(Me.get_DayList, 2)
            Grid.SetColumn(Me.get_DayList, 1)
            Grid.SetRow(Me.get_TaskList, 3)
            Grid.SetColumn(Me.get_TaskList, 0)


            ' The label in the eighth cell of each panel is the one whose text depends on
            ' orientation. It shows the Monday to Thursday texts in portrait and the Friday,
            ' Saturday, Sunday and week title texts in landscape.
            Me.TodayLabel().Text = _mondayText
            Me.ActionLabel().Text = _tuesdayText
            Me.GetSeventhText().Text = _wednesdayText
            Me.get_EmptyStateText().Text = _thursdayText

            ' Portrait and landscape show complementary sets. Each of these 32 elements is set in
            ' both branches, 16 visible and 16 collapsed each time, so none keeps a visibility
            ' left over from the other orientation.
            Me.HighlightBar().Visibility = Windows.Visibility.Visible
            Me.AccentBar().Visibility = Windows.Visibility.Visible
            Me.DividerBar().Visibility = Windows.Visibility.Visible
            Me.FrameBar().Visibility = Windows.Visibility.Visible
            Me.SeparatorBar().Visibility = Windows.Visibility.Collapsed
            Me.ShadeBar().Visibility = Windows.Visibility.Collapsed
            Me.BorderBar().Visibility = Windows.Visibility.Collapsed
            Me.EdgeBar().Visibility = Windows.Visibility.Collapsed
            Me.BackdropBar().Visibility = Windows.Visibility.Visible
            Me.ProgressBar().Visibility = Windows.Visibility.Visible
            Me.LegendBar().Visibility = Windows.Visibility.Visible
            Me.GetFirstRectangle().Visibility = Windows.Visibility.Visible
            Me.GetSecondRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetThirdRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetFourthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetFifthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetSixthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetSeventhRectangle().Visibility = Windows.Visibility.Visible
            Me.GetEighthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetNinthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetTenthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetEleventhRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetTwelfthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetThirteenthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.get_MondayMarker().Visibility = Windows.Visibility.Visible
            Me.get_TuesdayMarker().Visibility = Windows.Visibility.Visible
            Me.WednesdayMarker().Visibility = Windows.Visibility.Visible
            Me.get_ThursdayMarker().Visibility = Windows.Visibility.Visible
            Me.get_FridayMarker().Visibility = Windows.Visibility.Collapsed
            Me.get_SaturdayMarker().Visibility = Windows.Visibility.Collapsed
            Me.get_SundayMarker().Visibility = Windows.Visibility.Collapsed
            Me.get_TodayMarker().Visibility = Windows.Visibility.Collapsed

        Else
            '' Paysage
            _layoutPhase = 1

            ' Landscape reads a separate flag per panel from portrait, so a panel can be compact
            ' in one orientation and full in the other. False gives _compactHeight and True gives
            ' _expandedHeight, with _altContentWidth either way. No bar height is set here. The
            ' four bars sized in the portrait branch are all collapsed below, so their heights
            ' from portrait do not show.
            If (Not _contentAltRowsToggled) Then
                Me.GetContentPanel1().Height = _compactHeight
                Me.GetContentPanel1().Width = _altContentWidth
            Else
                Me.GetContentPanel1().Height = _expandedHeight
                Me.GetContentPanel1().Width = _altContentWidth
            End If

            If (Not _isSelectionChanged) Then
                Me.ContentGrid().Height = _compactHeight
                Me.ContentGrid().Width = _altContentWidth
            Else
                Me.ContentGrid().Height = _expandedHeight
                Me.ContentGrid().Width = _altContentWidth
            End If

            If (Not _isEditMode) Then
                Me.GetHeaderGrid().Height = _compactHeight
                Me.GetHeaderGrid().Width = _altContentWidth
            Else
                Me.GetHeaderGrid().Height = _expandedHeight
                Me.GetHeaderGrid().Width = _altContentWidth
            End If

            If (Not _isFirstLoad) Then
                Me.GetFooterGrid().Height = _compactHeight
                Me.GetFooterGrid().Width = _altContentWidth
            Else
                Me.GetFooterGrid().Height = _expandedHeight
                Me.GetFooterGrid().Width = _altContentWidth
            End If

            ' This branch sets visibility before rebuilding the grids, while the portrait branch
            ' does it after. Both branches finish in the same state.
            Me.HighlightBar().Visibility = Windows.Visibility.Collapsed
            Me.AccentBar().Visibility = Windows.Visibility.Collapsed
            Me.DividerBar().Visibility = Windows.Visibility.Collapsed
            Me.FrameBar().Visibility = Windows.Visibility.Collapsed
            Me.SeparatorBar().Visibility = Windows.Visibility.Visible
            Me.ShadeBar().Visibility = Windows.Visibility.Visible
            Me.BorderBar().Visibility = Windows.Visibility.Visible
            Me.EdgeBar().Visibility = Windows.Visibility.Visible
            Me.BackdropBar().Visibility = Windows.Visibility.Collapsed
            Me.ProgressBar().Visibility = Windows.Visibility.Collapsed
            Me.LegendBar().Visibility = Windows.Visibility.Collapsed
            Me.GetFirstRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetSecondRectangle().Visibility = Windows.Visibility.Visible
            Me.GetThirdRectangle().Visibility = Windows.Visibility.Visible
            Me.GetFourthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetFifthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetSixthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetSeventhRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetEighthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetNinthRectangle().Visibility = Windows.Visibility.Collapsed
            Me.GetTenthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetEleventhRectangle().Visibility = Windows.Visibility.Visible
            Me.GetTwelfthRectangle().Visibility = Windows.Visibility.Visible
            Me.GetThirteenthRectangle().Visibility = Windows.Visibility.Visible
            Me.get_MondayMarker().Visibility = Windows.Visibility.Collapsed
            Me.get_TuesdayMarker().Visibility = Windows.Visibility.Collapsed
            Me.WednesdayMarker().Visibility = Windows.Visibility.Collapsed
            Me.get_ThursdayMarker().Visibility = Windows.Visibility.Collapsed
            Me.get_FridayMarker().Visibility = Windows.Visibility.Visible
            Me.get_SaturdayMarker().Visibility = Windows.Visibility.Visible
            Me.get_SundayMarker().Visibility = Windows.Visibility.Visible
            Me.get_TodayMarker().Visibility = Windows.Visibility.Visible

            '' On définit la grille à 4 colonnes et 2 lignes

            Dim cd1 As New ColumnDefinition
            Dim cd2 As New ColumnDefinition
            Dim cd3 As New ColumnDefinition
            Dim cd4 As New ColumnDefinition
            Dim cd5 As New ColumnDefinition
            Dim cd6 As New ColumnDefinition
            Dim cd7 As New ColumnDefinition
            Dim cd8 As New ColumnDefinition
            Dim cd9 As New ColumnDefinition
            Dim cd10 As New ColumnDefinition
            Dim cd11 As New ColumnDefinition
            Dim cd12 As New ColumnDefinition
            Dim cd13 As New ColumnDefinition
            Dim cd14 As New ColumnDefinition
            Dim cd15 As New ColumnDefinition
            Dim cd16 As New ColumnDefinition
            Dim rd1 As New RowDefinition
            Dim rd2 As New RowDefinition
            Dim rd3 As New RowDefinition
            Dim rd4 As New RowDefinition
            Dim rd5 As New RowDefinition
            Dim rd6 As New RowDefinition
            Dim rd7 As New RowDefinition
            Dim rd8 As New RowDefinition

            '' On attribue sa position dans la grille à chaque élément
            '' Ceci après avoir défini les colonnes et les lignes

            ''''' Definition de la grille '''''

            Me.GetContentPanel1().ColumnDefinitions.Clear()
            Me.GetContentPanel1().ColumnDefinitions.Add(cd1)
            Me.GetContentPanel1().ColumnDefinitions.Add(cd2)
            Me.GetContentPanel1().ColumnDefinitions.Add(cd3)
            Me.GetContentPanel1().ColumnDefinitions.Add(cd4)
            Me.GetContentPanel1().RowDefinitions.Clear()
            Me.GetContentPanel1().RowDefinitions.Add(rd1)
            Me.GetContentPanel1().RowDefinitions.Add(rd2)
            ' Items keep the same order as in portrait, now four to a row: item k goes to row k \
            ' 4, column k Mod 4. The sixth item (k = 5) therefore moves from row 2, column 1 to
            ' row 1, column 1. The last cell, row 1 column 3, again holds only a label.
            Grid.SetRow(Me.GetTagesTitel01, 0)
            Grid.SetColumn(Me.GetTagesTitel01, 0)
            Grid.SetRow(Me.GetTagesTitel02, 0)
            Grid.SetColumn(Me.GetTagesTitel02, 1)
            Grid.SetRow(Me.HeaderLabel, 0)
            Grid.SetColumn(Me.HeaderLabel, 2)
            Grid.SetRow(Me.TitleLabel, 0)
            Grid.SetColumn(Me.TitleLabel, 3)
            Grid.SetRow(Me.DateLabel, 1)
            Grid.SetColumn(Me.DateLabel, 0)
            Grid.SetRow(Me.SummaryLabel, 1)
            Grid.SetColumn(Me.SummaryLabel, 1)
            Grid.SetRow(Me.CountLabel, 1)
            Grid.SetColumn(Me.CountLabel, 2)
            Grid.SetRow(Me.TodayLabel, 1)
            Grid.SetColumn(Me.TodayLabel, 3)
            Grid.SetRow(Me.GetListBox01, 0)
            Grid.SetColumn(Me.GetListBox01, 0)
            Grid.SetRow(Me.GetListBox02, 0)
            Grid.SetColumn(Me.GetListBox02, 1)
            Grid.SetRow(Me.ContentList, 0)
            Grid.SetColumn(Me.ContentList, 2)
            Grid.SetRow(Me.DayList, 0)
            Grid.SetColumn(Me.DayList, 3)
            Grid.SetRow(Me.WeekList, 1)
            Grid.SetColumn(Me.WeekList, 0)
            Grid.SetRow(Me.MonthList, 1)
            Grid.SetColumn(Me.MonthList, 1)
            Grid.SetRow(Me.YearList, 1)
            Grid.SetColumn(Me.YearList, 2)
            ' The second panel gets the same four-by-two shape with its own definitions, and its
            ' items follow the same k \ 4, k Mod 4 placement.
            Me.ContentGrid().ColumnDefinitions.Clear()
            Me.ContentGrid().ColumnDefinitions.Add(cd5)
            Me.ContentGrid().ColumnDefinitions.Add(cd6)
            Me.ContentGrid().ColumnDefinitions.Add(cd7)
            Me.ContentGrid().ColumnDefinitions.Add(cd8)
            Me.ContentGrid().RowDefinitions.Clear()
            Me.ContentGrid().RowDefinitions.Add(rd3)
            Me.ContentGrid().RowDefinitions.Add(rd4)
            Grid.SetRow(Me.HintLabel, 0)
            Grid.SetColumn(Me.HintLabel, 0)
            Grid.SetRow(Me.NoteLabel, 0)
            Grid.SetColumn(Me.NoteLabel, 1)
            Grid.SetRow(Me.RangeLabel, 0)
            Grid.SetColumn(Me.RangeLabel, 2)
            Grid.SetRow(Me.StatusLabel, 0)
            Grid.SetColumn(Me.StatusLabel, 3)
            Grid.SetRow(Me.FooterLabel, 1)
            Grid.SetColumn(Me.FooterLabel, 0)
            Grid.SetRow(Me.ErrorLabel, 1)
            Grid.SetColumn(Me.ErrorLabel, 1)
            Grid.SetRow(Me.ReminderLabel, 1)
            Grid.SetColumn(Me.ReminderLabel, 2)
            Grid.SetRow(Me.ActionLabel, 1)
            Grid.SetColumn(Me.ActionLabel, 3)
            Grid.SetRow(Me.ScrollList, 0)
            Grid.SetColumn(Me.ScrollList, 0)
            Grid.SetRow(Me.SwipeList, 0)
            Grid.SetColumn(Me.SwipeList, 1)
            Grid.SetRow(Me.FilterList, 0)
            Grid.SetColumn(Me.FilterList, 2)
            Grid.SetRow(Me.SortList, 0)
            Grid.SetColumn(Me.SortList, 3)
            Grid.SetRow(Me.GroupList, 1)
            Grid.SetColumn(Me.GroupList, 0)
            Grid.SetRow(Me.ViewList, 1)
            Grid.SetColumn(Me.ViewList, 1)
            Grid.SetRow(Me.ChoiceList, 1)
            Grid.SetColumn(Me.ChoiceList, 2)
            Me.GetHeaderGrid().ColumnDefinitions.Clear()
            Me.GetHeaderGrid().ColumnDefinitions.Add(cd9)
            Me.GetHeaderGrid().ColumnDefinitions.Add(cd10)
            Me.GetHeaderGrid().ColumnDefinitions.Add(cd11)
            Me.GetHeaderGrid().ColumnDefinitions.Add(cd12)
            Me.GetHeaderGrid().RowDefinitions.Clear()
            Me.GetHeaderGrid().RowDefinitions.Add(rd5)
            Me.GetHeaderGrid().RowDefinitions.Add(rd6)
            Grid.SetRow(Me.GetTitleText, 0)
            Grid.SetColumn(Me.GetTitleText, 0)
            Grid.SetRow(Me.GetFirstText, 0)
            Grid.SetColumn(Me.GetFirstText, 1)
            Grid.SetRow(Me.GetSecondText, 0)
            Grid.SetColumn(Me.GetSecondText, 2)
            Grid.SetRow(Me.GetThirdText, 0)
            Grid.SetColumn(Me.GetThirdText, 3)
            Grid.SetRow(Me.GetFourthText, 1)
            Grid.SetColumn(Me.GetFourthText, 0)
            Grid.SetRow(Me.GetFifthText, 1)
            Grid.SetColumn(Me.GetFifthText, 1)
            Grid.SetRow(Me.GetSixthText, 1)
            Grid.SetColumn(Me.GetSixthText, 2)
            Grid.SetRow(Me.GetSeventhText, 1)
            Grid.SetColumn(Me.GetSeventhText, 3)
            Grid.SetRow(Me.GetFirstList, 0)
            Grid.SetColumn(Me.GetFirstList, 0)
            Grid.SetRow(Me.GetSecondList, 0)
            Grid.SetColumn(Me.GetSecondList, 1)
            Grid.SetRow(Me.GetThirdList, 0)
            Grid.SetColumn(Me.GetThirdList, 2)
            Grid.SetRow(Me.GetFourthList, 0)
            Grid.SetColumn(Me.GetFourthList, 3)
            Grid.SetRow(Me.GetFifthList, 1)
            Grid.SetColumn(Me.GetFifthList, 0)
            Grid.SetRow(Me.GetSixthList, 1)
            Grid.SetColumn(Me.GetSixthList, 1)
            Grid.SetRow(Me.GetSeventhList, 1)
            Grid.SetColumn(Me.GetSeventhList, 2)
            Me.GetFooterGrid().ColumnDefinitions.Clear()
            Me.GetFooterGrid().ColumnDefinitions.Add(cd13)
            Me.GetFooterGrid().ColumnDefinitions.Add(cd14)
            Me.GetFooterGrid().ColumnDefinitions.Add(cd15)
            Me.GetFooterGrid().ColumnDefinitions.Add(cd16)
            Me.GetFooterGrid().RowDefinitions.Clear()
            Me.GetFooterGrid().RowDefinitions.Add(rd7)
            Me.GetFooterGrid().RowDefinitions.Add(rd8)
            Grid.SetRow(Me.GetTwelfthText, 0)
            Grid.SetColumn(Me.GetTwelfthText, 0)
            Grid.SetRow(Me.GetEighthText, 0)
            Grid.SetColumn(Me.GetEighthText, 1)
            Grid.SetRow(Me.GetNinthText, 0)
            Grid.SetColumn(Me.GetNinthText, 2)
            Grid.SetRow(Me.GetEleventhText, 0)
            Grid.SetColumn(Me.GetEleventhText, 3)
            Grid.SetRow(Me.GetTenthText, 1)
            Grid.SetColumn(Me.GetTenthText, 0)
            Grid.SetRow(Me.get_TitleText, 1)
            Grid.SetColumn(Me.get_TitleText, 1)
            Grid.SetRow(Me.get_WeekHeader, 1)
            Grid.SetColumn(Me.get_WeekHeader, 2)
            Grid.SetRow(Me.get_EmptyStateText, 1)
            Grid.SetColumn(Me.get_EmptyStateText, 3)

            Grid.SetRow(Me.GetEighthList, 0)
            Grid.SetColumn(Me.GetEighthList, 0)
            Grid.SetRow(Me.GetNinthList, 0)
            Grid.SetColumn(Me.GetNinthList, 1)
            Grid.SetRow(Me.GetTenthList, 0)
            Grid.SetColumn(Me.GetTenthList, 2)
            Grid.SetRow(Me.GetEleventhList, 0)
            Grid.SetColumn(Me.GetEleventhList, 3)
            Grid.SetRow(Me.GetTwelfthList, 1)
            Grid.SetColumn(Me.GetTwelfthList, 0)
            Grid.SetRow(Me.get_DayList, 1)
            Grid.SetColumn(Me.get_DayList, 1)
            Grid.SetRow(Me.get_TaskList, 1)
            Grid.SetColumn(Me.get_TaskList, 2)

            ' These are the same four labels as in portrait, now given the landscape texts.
            ' Without this step they would keep the texts set by the last portrait pass.
            Me.TodayLabel().Text = _fridayText
            Me.ActionLabel().Text = _saturdayText
            Me.GetSeventhText().Text = _sundayText
            Me.get_EmptyStateText().Text = _weekTitle
        End If
    End Sub

#End Region

End Class
