Imports System.Windows
Imports System.Windows.Controls

Partial Public Class PivotWeek
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    ''' <summary>
    ''' Tap handler for ContentPanel1, where e is the sender. Each tap flips between the expanded
    ''' and collapsed size of the active layout. It gives the matching bars the same height so they
    ''' line up with the panel: one bar in the first layout, three in the alternate one.
    ''' </summary>
    Private Sub ToggleContentRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        If _layoutPhase = 0 Then
            ' Only the first layout rebuilds the rows, replacing any rows declared in XAML with
            ' four new ones. Children with Grid.Row above 3 are placed in the last row.
            ContentPanel1.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            ContentPanel1.RowDefinitions.Add(rowDef1)
            ContentPanel1.RowDefinitions.Add(rowDef2)
            ContentPanel1.RowDefinitions.Add(rowDef3)
            ContentPanel1.RowDefinitions.Add(rowDef4)

            ' Width is the same in both branches, so a tap changes only heights. The width changes
            ' only when _layoutPhase changes.
            If _contentRowsToggled = False Then
                ContentPanel1.Height = _initialHeight
                ContentPanel1.Width = _contentWidth
                HighlightBar.Height = _initialHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    rd.Height = New GridLength(_initialRowHeight)
                Next
                _contentRowsToggled = True
            Else
                ContentPanel1.Height = _collapsedHeight
                ContentPanel1.Width = _contentWidth
                HighlightBar.Height = _collapsedHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    ' The collapsed row height is a fixed value rather than a field. Four rows of
                    ' 168 request 672 pixels in total, so the rows' sum does not follow
                    ' _collapsedHeight.
                    rd.Height = New GridLength(168)
                Next
                _contentRowsToggled = False
            End If
        Else
            ' The alternate layout does not rebuild rows. It resizes whatever rows the grid holds:
            ' the four from an earlier first-layout tap, or those from XAML. With no rows the loop
            ' does nothing, and only the panel and bars resize.
            If _contentAltRowsToggled = False Then
                ContentPanel1.Height = _expandedHeight
                ContentPanel1.Width = _altContentWidth
                ShadeBar.Height = _expandedHeight
                BorderBar.Height = _expandedHeight
                AccentBar.Height = _expandedHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    rd.Height = New GridLength(_middleRowHeight)
                Next
                _contentAltRowsToggled = True
            Else
                ContentPanel1.Height = _compactHeight
                ContentPanel1.Width = _altContentWidth
                ShadeBar.Height = _compactHeight
                BorderBar.Height = _compactHeight
                AccentBar.Height = _compactHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    rd.Height = New GridLength(_lastRowHeight)
                Next
                _contentAltRowsToggled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as ToggleContentRowLayout, applied to ContentGrid. BackdropBar follows the first
    ''' layout; ThirdRectangle, FourthRectangle and FifthRectangle follow the alternate one.
    ''' </summary>
    Private Sub ToggleMainRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        If _layoutPhase = 0 Then
            ContentGrid.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            ContentGrid.RowDefinitions.Add(rowDef1)
            ContentGrid.RowDefinitions.Add(rowDef2)
            ContentGrid.RowDefinitions.Add(rowDef3)
            ContentGrid.RowDefinitions.Add(rowDef4)

            If _isRefreshing = False Then
                ContentGrid.Height = _initialHeight
                ContentGrid.Width = _contentWidth
                BackdropBar.Height = _initialHeight
                For Each rd As RowDefinition In ContentGrid.RowDefinitions
                    rd.Height = New GridLength(_initialRowHeight)
                Next
                _isRefreshing = True
            Else
                ContentGrid.Height = _collapsedHeight
                ContentGrid.Width = _contentWidth
                BackdropBar.Height = _collapsedHeight
                For Each rd As RowDefinition In ContentGrid.RowDefinitions
                    rd.Height = New GridLength(168)
                Next
                _isRefreshing = False
            End If
        Else
            If _isSelectionChanged = False Then
                ContentGrid.Height = _expandedHeight
                ContentGrid.Width = _altContentWidth
                ThirdRectangle.Height = _expandedHeight
                FourthRectangle.Height = _expandedHeight
                FifthRectangle.Height = _expandedHeight
                For Each rd As RowDefinition In ContentGrid.RowDefinitions
                    rd.Height = New GridLength(_middleRowHeight)
                Next
                _isSelectionChanged = True
            Else
                ContentGrid.Height = _compactHeight
                ContentGrid.Width = _altContentWidth
                ThirdRectangle.Height = _compactHeight
                FourthRectangle.Height = _compactHeight
                FifthRectangle.Height = _compactHeight
                For Each rd As RowDefinition In ContentGrid.RowDefinitions
                    rd.Height = New GridLength(_lastRowHeight)
                Next
                _isSelectionChanged = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same toggle as ToggleContentRowLayout, applied to HeaderGrid. SixthRectangle follows the
    ''' first layout; EleventhRectangle, TwelfthRectangle and ThirteenthRectangle follow the
    ''' alternate one.
    ''' </summary>
    Private Sub ToggleListRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        If _layoutPhase = 0 Then
            HeaderGrid.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            HeaderGrid.RowDefinitions.Add(rowDef1)
            HeaderGrid.RowDefinitions.Add(rowDef2)
            HeaderGrid.RowDefinitions.Add(rowDef3)
            HeaderGrid.RowDefinitions.Add(rowDef4)

            If _isNavigating = False Then
                HeaderGrid.Height = _initialHeight
                HeaderGrid.Width = _contentWidth
                SixthRectangle.Height = _initialHeight
                For Each rd As RowDefinition In HeaderGrid.RowDefinitions
                    rd.Height = New GridLength(_initialRowHeight)
                Next
                _isNavigating = True
            Else
                HeaderGrid.Height = _collapsedHeight
                HeaderGrid.Width = _contentWidth
                SixthRectangle.Height = _collapsedHeight
                For Each rd As RowDefinition In HeaderGrid.RowDefinitions
                    rd.Height = New GridLength(168)
                Next
                _isNavigating = False
            End If
        Else
            If _isEditMode = False Then
                HeaderGrid.Height = _expandedHeight
                HeaderGrid.Width = _altContentWidth
                EleventhRectangle.Height = _expandedHeight
                TwelfthRectangle.Height = _expandedHeight
                ThirteenthRectangle.Height = _expandedHeight
                For Each rd As RowDefinition In HeaderGrid.RowDefinitions
                    rd.Height = New GridLength(_middleRowHeight)
                Next
                _isEditMode = True
            Else
                HeaderGrid.Height = _compactHeight
                HeaderGrid.Width = _altContentWidth
                EleventhRectangle.Height = _compactHeight
                TwelfthRectangle.Height = _compactHeight
                ThirteenthRectangle.Height = _compactHeight
                For Each rd As RowDefinition In HeaderGrid.RowDefinitions
                    rd.Height = New GridLength(_lastRowHeight)
                Next
                _isEditMode = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same toggle as ToggleContentRowLayout, applied to FooterGrid. MondayMarker follows the first
    ''' layout; SaturdayMarker, SundayMarker and TodayMarker follow the alternate one.
    ''' </summary>
    Private Sub ToggleTitleRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        If _layoutPhase = 0 Then
            FooterGrid.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            FooterGrid.RowDefinitions.Add(rowDef1)
            FooterGrid.RowDefinitions.Add(rowDef2)
            FooterGrid.RowDefinitions.Add(rowDef3)
            FooterGrid.RowDefinitions.Add(rowDef4)

            If _isDirty = False Then
                FooterGrid.Height = _initialHeight
                FooterGrid.Width = _contentWidth
                MondayMarker.Height = _initialHeight
                For Each rd As RowDefinition In FooterGrid.RowDefinitions
                    rd.Height = New GridLength(_initialRowHeight)
                Next
                _isDirty = True
            Else
                FooterGrid.Height = _collapsedHeight
                FooterGrid.Width = _contentWidth
                MondayMarker.Height = _collapsedHeight
                For Each rd As RowDefinition In FooterGrid.RowDefinitions
                    rd.Height = New GridLength(168)
                Next
                _isDirty = False
            End If
        Else
            If _isFirstLoad = False Then
                FooterGrid.Height = _expandedHeight
                FooterGrid.Width = _altContentWidth
                SaturdayMarker.Height = _expandedHeight
                SundayMarker.Height = _expandedHeight
                TodayMarker.Height = _expandedHeight
                For Each rd As RowDefinition In FooterGrid.RowDefinitions
                    rd.Height = New GridLength(_middleRowHeight)
                Next
                _isFirstLoad = True
            Else
                FooterGrid.Height = _compactHeight
                FooterGrid.Width = _altContentWidth
                SaturdayMarker.Height = _compactHeight
                SundayMarker.Height = _compactHeight
                TodayMarker.Height = _compactHeight
                For Each rd As RowDefinition In FooterGrid.RowDefinitions
                    rd.Height = New GridLength(_lastRowHeight)
                Next
                _isFirstLoad = False
            End If
        End If

    End Sub

End Class
