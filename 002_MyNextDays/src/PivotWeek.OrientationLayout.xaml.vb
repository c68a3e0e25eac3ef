' Rearranges the page's four weekly panels each time the device orientation changes. Each panel is
' a Grid holding seven day titles, seven day lists and one header label. For each panel, the
' handler sets the size from that panel's expanded flag and shared size fields on the class. It
' then rebuilds the grid's rows and columns and moves every child into a cell. Portrait uses two
' columns by four rows and landscape uses four columns by two rows; in both, cells fill row by row
' in day order and the header takes the last cell. The handler also swaps each header's text,
' shows one of two sets of bar rectangles per panel, and records the applied layout in
' _layoutPhase (0 portrait, 1 landscape).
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

        ' PortraitUp and PortraitDown both carry the Portrait flag, so masking with And and
        ' comparing to Portrait accepts either one. Every other value, including the landscape
        ' ones, falls to the Else branch. That also means a value without the Portrait bit gets
        ' the landscape layout, not the portrait one.
        If (o.Orientation And PageOrientation.Portrait) = PageOrientation.Portrait Then
            '' Portrait
            _layoutPhase = 0

            ' Each panel has its own flag. When the flag is False, the panel and its bar take
            ' _collapsedHeight; when it is True, they take _portraitExpandedHeight. The width is
            ' _contentWidth either way. The bar height is kept equal to its panel's height.
            If (Not _weekOnePortraitExpanded) Then
                ' Collapsed portrait case: the panel and its vertical bar share one height value,
                ' so the bar always spans exactly the panel it borders.
                Me.ContentPanel1.Height = _collapsedHeight
                Me.ContentPanel1.Width = _contentWidth
                Me.rectBalken1Vertp.Height = _collapsedHeight
            Else
                ' Expanded portrait case: only the height changes here. The width stays
                ' _contentWidth, so toggling the flag grows or shrinks the panel vertically
                ' without moving its horizontal extent.
                Me.ContentPanel1.Height = _portraitExpandedHeight
                Me.ContentPanel1.Width = _contentWidth
                Me.rectBalken1Vertp.Height = _portraitExpandedHeight
            End If

            ' Same rule for the second panel, whose bar is _weekTwoBarVertPrimary.
            If (Not _weekTwoPortraitExpanded) Then
                ' Same collapsed-case sizing as the first panel, so all collapsed panels match in
                ' portrait.
                Me._weekTwoContent.Height = _collapsedHeight
                Me._weekTwoContent.Width = _contentWidth
                Me._weekTwoBarVertPrimary.Height = _collapsedHeight
            Else
                ' Expanded second panel; its bar follows the same height so the two stay aligned.
                Me._weekTwoContent.Height = _portraitExpandedHeight
                Me._weekTwoContent.Width = _contentWidth
                Me._weekTwoBarVertPrimary.Height = _portraitExpandedHeight
            End If

            ' Same rule for the third panel, whose bar is _weekThreeBarVertPrimary.
            If (Not _weekThreePortraitExpanded) Then
                ' Collapsed third panel in portrait, using the shared collapsed height.
                Me._weekThreeContent.Height = _collapsedHeight
                Me._weekThreeContent.Width = _contentWidth
                Me._weekThreeBarVertPrimary.Height = _collapsedHeight
            Else
                ' Expanded third panel; height and bar height are changed together.
                Me._weekThreeContent.Height = _portraitExpandedHeight
                Me._weekThreeContent.Width = _contentWidth
                Me._weekThreeBarVertPrimary.Height = _portraitExpandedHeight
            End If

            ' Same rule for the fourth panel, whose bar is weekFourBarVertPrimary.
            If (Not _weekFourPortraitExpanded) Then
                ' Collapsed fourth panel in portrait.
                Me._weekFourContent.Height = _collapsedHeight
                Me._weekFourContent.Width = _contentWidth
                Me.weekFourBarVertPrimary.Height = _collapsedHeight
            Else
                ' Expanded fourth panel; the bar is kept equal to the panel height, as with the
                ' other three.
                Me._weekFourContent.Height = _portraitExpandedHeight
                Me._weekFourContent.Width = _contentWidth
                Me.weekFourBarVertPrimary.Height = _portraitExpandedHeight
            End If

            '' On attribue sa position dans la grille à chaque élément
            '' Ceci après avoir défini les colonnes et les lignes

            ''''' Definition de la grille '''''
            Dim cd1 As New ColumnDefinition
            ' A ColumnDefinition or RowDefinition can belong to only one Grid at a time, so each
            ' panel gets its own set: cd1/cd2 and rd1–rd4 for the first panel, cd3/cd4 and rd5–rd8
            ' for the second, and so on. Sharing one instance between two grids would fail when it
            ' is added to the second.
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
            ' Columns for the second panel; they are created here and attached after the first
            ' panel is laid out.
            cd3 = New ColumnDefinition
            cd4 = New ColumnDefinition
            Dim rd5 As New RowDefinition
            Dim rd6 As New RowDefinition
            Dim rd7 As New RowDefinition
            Dim rd8 As New RowDefinition
            ' Columns for the third panel.
            cd5 = New ColumnDefinition
            cd6 = New ColumnDefinition
            Dim rd9 As New RowDefinition
            Dim rd10 As New RowDefinition
            Dim rd11 As New RowDefinition
            Dim rd12 As New RowDefinition
            ' Columns for the fourth panel, the last pair of the eight portrait columns.
            cd7 = New ColumnDefinition
            cd8 = New ColumnDefinition
            Dim rd13 As New RowDefinition
            Dim rd14 As New RowDefinition
            Dim rd15 As New RowDefinition
            Dim rd16 As New RowDefinition

            ' Clearing first makes the rebuild repeatable: each orientation change replaces the
            ' definitions instead of appending to them. Without Clear, repeated rotations would
            ' keep adding columns and rows, and the cells would shrink with every turn.
            Me.ContentPanel1.ColumnDefinitions.Clear()
            Me.ContentPanel1.ColumnDefinitions.Add(cd1)
            Me.ContentPanel1.ColumnDefinitions.Add(cd2)
            Me.ContentPanel1.RowDefinitions.Clear()
            ' Four fresh rows with default star sizing split the panel's height equally, so each
            ' row gets a quarter of the height set above.
            Me.ContentPanel1.RowDefinitions.Add(rd1)
            Me.ContentPanel1.RowDefinitions.Add(rd2)
            Me.ContentPanel1.RowDefinitions.Add(rd3)
            Me.ContentPanel1.RowDefinitions.Add(rd4)
            ' Portrait cell rule: for a day at zero-based index i, row = i \ 2 and column = i Mod
            ' 2. For example, the fifth day (i = 4) goes to row 2, column 0, and the sixth (i = 5)
            ' to row 2, column 1.
            Grid.SetRow(Me.TagesTitel01, 0)
            Grid.SetColumn(Me.TagesTitel01, 0)
            Grid.SetRow(Me.TagesTitel02, 0)
            Grid.SetColumn(Me.TagesTitel02, 1)
            Grid.SetRow(Me.TagesTitel03, 1)
            Grid.SetColumn(Me.TagesTitel03, 0)
            Grid.SetRow(Me.TagesTitel04, 1)
            Grid.SetColumn(Me.TagesTitel04, 1)
            Grid.SetRow(Me.TagesTitel05, 2)
            Grid.SetColumn(Me.TagesTitel05, 0)
            Grid.SetRow(Me.TagesTitel06, 2)
            Grid.SetColumn(Me.TagesTitel06, 1)
            Grid.SetRow(Me.TagesTitel07, 3)
            Grid.SetColumn(Me.TagesTitel07, 0)
            ' The header is the eighth item (i = 7), so it lands in row 3, column 1, the cell left
            ' free after the seventh day.
            Grid.SetRow(Me.GridTitel91, 3)
            Grid.SetColumn(Me.GridTitel91, 1)
            ' Each list takes the same cell as its day title, so title and list overlap in one
            ' cell. How they stack is set by their order among the Grid's children.
            Grid.SetRow(Me.ListBox01, 0)
            Grid.SetColumn(Me.ListBox01, 0)
            Grid.SetRow(Me.ListBox02, 0)
            Grid.SetColumn(Me.ListBox02, 1)
            Grid.SetRow(Me.ListBox03, 1)
            Grid.SetColumn(Me.ListBox03, 0)
            Grid.SetRow(Me.ListBox04, 1)
            Grid.SetColumn(Me.ListBox04, 1)
            Grid.SetRow(Me.ListBox05, 2)
            Grid.SetColumn(Me.ListBox05, 0)
            Grid.SetRow(Me.ListBox06, 2)
            Grid.SetColumn(Me.ListBox06, 1)
            ' The seventh list ends at row 3, column 0. No list is placed in row 3, column 1,
            ' which holds only the header.
            Grid.SetRow(Me.ListBox07, 3)
            Grid.SetColumn(Me.ListBox07, 0)
            ' Second panel: the same two-by-four pattern, built on its own definitions cd3/cd4 and
            ' rd5–rd8.
            Me._weekTwoContent.ColumnDefinitions.Clear()
            Me._weekTwoContent.ColumnDefinitions.Add(cd3)
            Me._weekTwoContent.ColumnDefinitions.Add(cd4)
            Me._weekTwoContent.RowDefinitions.Clear()
            Me._weekTwoContent.RowDefinitions.Add(rd5)
            Me._weekTwoContent.RowDefinitions.Add(rd6)
            Me._weekTwoContent.RowDefinitions.Add(rd7)
            Me._weekTwoContent.RowDefinitions.Add(rd8)
            ' Titles follow the same index rule as the first panel: day n goes to row (n−1) \ 2,
            ' column (n−1) Mod 2.
            Grid.SetRow(Me._weekTwoDay1Title, 0)
            Grid.SetColumn(Me._weekTwoDay1Title, 0)
            Grid.SetRow(Me._weekTwoDay2Title, 0)
            Grid.SetColumn(Me._weekTwoDay2Title, 1)
            Grid.SetRow(Me._weekTwoDay3Title, 1)
            Grid.SetColumn(Me._weekTwoDay3Title, 0)
            Grid.SetRow(Me._weekTwoDay4Title, 1)
            Grid.SetColumn(Me._weekTwoDay4Title, 1)
            Grid.SetRow(Me._weekTwoDay5Title, 2)
            Grid.SetColumn(Me._weekTwoDay5Title, 0)
            Grid.SetRow(Me._weekTwoDay6Title, 2)
            Grid.SetColumn(Me._weekTwoDay6Title, 1)
            Grid.SetRow(Me._weekTwoDay7Title, 3)
            Grid.SetColumn(Me._weekTwoDay7Title, 0)
            ' The second panel's header also takes the last cell, row 3, column 1.
            Grid.SetRow(Me._weekTwoHeader, 3)
            Grid.SetColumn(Me._weekTwoHeader, 1)
            ' Lists mirror their titles cell for cell, as in the first panel.
            Grid.SetRow(Me._weekTwoDay1List, 0)
            Grid.SetColumn(Me._weekTwoDay1List, 0)
            Grid.SetRow(Me._weekTwoDay2List, 0)
            Grid.SetColumn(Me._weekTwoDay2List, 1)
            Grid.SetRow(Me._weekTwoDay3List, 1)
            Grid.SetColumn(Me._weekTwoDay3List, 0)
            Grid.SetRow(Me._weekTwoDay4List, 1)
            Grid.SetColumn(Me._weekTwoDay4List, 1)
            Grid.SetRow(Me._weekTwoDay5List, 2)
            Grid.SetColumn(Me._weekTwoDay5List, 0)
            Grid.SetRow(Me._weekTwoDay6List, 2)
            Grid.SetColumn(Me._weekTwoDay6List, 1)
            Grid.SetRow(Me._weekTwoDay7List, 3)
            Grid.SetColumn(Me._weekTwoDay7List, 0)
            ' Third panel: same layout, on cd5/cd6 and rd9–rd12.
            Me._weekThreeContent.ColumnDefinitions.Clear()
            Me._weekThreeContent.ColumnDefinitions.Add(cd5)
            Me._weekThreeContent.ColumnDefinitions.Add(cd6)
            Me._weekThreeContent.RowDefinitions.Clear()
            Me._weekThreeContent.RowDefinitions.Add(rd9)
            Me._weekThreeContent.RowDefinitions.Add(rd10)
            Me._weekThreeContent.RowDefinitions.Add(rd11)
            Me._weekThreeContent.RowDefinitions.Add(rd12)
            Grid.SetRow(Me._weekThreeDay1Title, 0)
            Grid.SetColumn(Me._weekThreeDay1Title, 0)
            Grid.SetRow(Me._weekThreeDay2Title, 0)
            Grid.SetColumn(Me._weekThreeDay2Title, 1)
            Grid.SetRow(Me._weekThreeDay3Title, 1)
            Grid.SetColumn(Me._weekThreeDay3Title, 0)
            Grid.SetRow(Me._weekThreeDay4Title, 1)
            Grid.SetColumn(Me._weekThreeDay4Title, 1)
            Grid.SetRow(Me._weekThreeDay5Title, 2)
            Grid.SetColumn(Me._weekThreeDay5Title, 0)
            Grid.SetRow(Me._weekThreeDay6Title, 2)
            Grid.SetColumn(Me._weekThreeDay6Title, 1)
            Grid.SetRow(Me._weekThreeDay7Title, 3)
            Grid.SetColumn(Me._weekThreeDay7Title, 0)
            ' Header for the third panel in the last portrait cell.
            Grid.SetRow(Me._weekThreeHeader, 3)
            Grid.SetColumn(Me._weekThreeHeader, 1)
            ' Day lists for the third panel share their titles' cells.
            Grid.SetRow(Me._weekThreeDay1List, 0)
            Grid.SetColumn(Me._weekThreeDay1List, 0)
            Grid.SetRow(Me._weekThreeDay2List, 0)
            Grid.SetColumn(Me._weekThreeDay2List, 1)
            Grid.SetRow(Me._weekThreeDay3List, 1)
            Grid.SetColumn(Me._weekThreeDay3List, 0)
            Grid.SetRow(Me._weekThreeDay4List, 1)
            Grid.SetColumn(Me._weekThreeDay4List, 1)
            Grid.SetRow(Me._weekThreeDay5List, 2)
            Grid.SetColumn(Me._weekThreeDay5List, 0)
            Grid.SetRow(Me._weekThreeDay6List, 2)
            Grid.SetColumn(Me._weekThreeDay6List, 1)
            Grid.SetRow(Me._weekThreeDay7List, 3)
            Grid.SetColumn(Me._weekThreeDay7List, 0)
            ' Fourth panel: same layout, on cd7/cd8 and rd13–rd16, the last of the portrait
            ' definitions.
            Me._weekFourContent.ColumnDefinitions.Clear()
            Me._weekFourContent.ColumnDefinitions.Add(cd7)
            Me._weekFourContent.ColumnDefinitions.Add(cd8)
            Me._weekFourContent.RowDefinitions.Clear()
            Me._weekFourContent.RowDefinitions.Add(rd13)
            Me._weekFourContent.RowDefinitions.Add(rd14)
            Me._weekFourContent.RowDefinitions.Add(rd15)
            Me._weekFourContent.RowDefinitions.Add(rd16)
            Grid.SetRow(Me._weekFourDay1Title, 0)
            Grid.SetColumn(Me._weekFourDay1Title, 0)
            Grid.SetRow(Me._weekFourDay2Title, 0)
            Grid.SetColumn(Me._weekFourDay2Title, 1)
            Grid.SetRow(Me._weekFourDay3Title, 1)
            Grid.SetColumn(Me._weekFourDay3Title, 0)
            Grid.SetRow(Me._weekFourDay4Title, 1)
            Grid.SetColumn(Me._weekFourDay4Title, 1)
            Grid.SetRow(Me._weekFourDay5Title, 2)
            Grid.SetColumn(Me._weekFourDay5Title, 0)
            ' Days six and seven and the header of this panel continue the same row-major
            ' sequence: (2,1), (3,0), then (3,1).
            Grid.SetRow(Me.weekFourDay6Title, 2)
            Grid.SetColumn(Me.weekFourDay6Title, 1)
            Grid.SetRow(Me.weekFourDay7Title, 3)
            Grid.SetColumn(Me.weekFourDay7Title, 0)
            Grid.SetRow(Me.weekFourHeader, 3)
            Grid.SetColumn(Me.weekFourHeader, 1)

            ' Fourth-panel lists share their titles' cells; there is no list for the header cell.
            Grid.SetRow(Me._weekFourDay1List, 0)
            Grid.SetColumn(Me._weekFourDay1List, 0)
            Grid.SetRow(Me._weekFourDay2List, 0)
            Grid.SetColumn(Me._weekFourDay2List, 1)
            Grid.SetRow(Me._weekFourDay3List, 1)
            Grid.SetColumn(Me._weekFourDay3List, 0)
            Grid.SetRow(Me._weekFourDay4List, 1)
            Grid.SetColumn(Me._weekFourDay4List, 1)
            Grid.SetRow(Me._weekFourDay5List, 2)
            Grid.SetColumn(Me._weekFourDay5List, 0)
            Grid.SetRow(Me.weekFourDay6List, 2)
            Grid.SetColumn(Me.weekFourDay6List, 1)
            Grid.SetRow(Me.weekFourDay7List, 3)
            Grid.SetColumn(Me.weekFourDay7List, 0)


            ' The label in the eighth cell of each panel is the one whose text depends on
            ' orientation. It shows each week's portrait header text in portrait and its
            ' landscape header text in landscape.
            Me.GridTitel91.Text = _weekOnePortraitHeaderText
            ' The portrait header text of each of the other three weeks goes to its own header
            ' label. Only the text property is touched, so the labels' position comes solely from
            ' the grid assignments above.
            Me._weekTwoHeader.Text = _weekTwoPortraitHeaderText
            Me._weekThreeHeader.Text = _weekThreePortraitHeaderText
            Me.weekFourHeader.Text = _weekFourPortraitHeaderText

            ' Each panel has two sets of bars, one vertical and three horizontal. Portrait shows
            ' the first set and collapses the second. Collapsed elements take no layout space, so
            ' the hidden set does not affect the grid sizing.
            Me.rectBalken1Vertp.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Hor1p.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Hor2p.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Hor3p.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Vertl.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Hor1l.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Hor2l.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Hor3l.Visibility = Windows.Visibility.Collapsed
            ' Second panel: the Primary bars are shown and the Light bars collapsed in portrait.
            Me._weekTwoBarVertPrimary.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarHor1Primary.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarHor2Primary.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarHor3Primary.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarVertLight.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarHor1Light.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarHor2Light.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarHor3Light.Visibility = Windows.Visibility.Collapsed
            ' Third panel: the same portrait bar choice.
            Me._weekThreeBarVertPrimary.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarHor1Primary.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarHor2Primary.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarHor3Primary.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarVertLight.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarHor1Light.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarHor2Light.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarHor3Light.Visibility = Windows.Visibility.Collapsed
            ' Fourth panel: the same portrait bar choice. The landscape branch inverts all four of
            ' these blocks.
            Me.weekFourBarVertPrimary.Visibility = Windows.Visibility.Visible
            Me.weekFourBarHor1Primary.Visibility = Windows.Visibility.Visible
            Me.weekFourBarHor2Primary.Visibility = Windows.Visibility.Visible
            Me.weekFourBarHor3Primary.Visibility = Windows.Visibility.Visible
            Me.weekFourBarVertLight.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarHor1Light.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarHor2Light.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarHor3Light.Visibility = Windows.Visibility.Collapsed

        Else
            '' Paysage
            _layoutPhase = 1

            ' Landscape sizing uses its own flags and heights, independent of the portrait ones.
            ' This way a panel can be expanded in one orientation and collapsed in the other.
            ' Width is _altContentWidth in both cases.
            If (Not _weekOneLandscapeExpanded) Then
                Me.ContentPanel1.Height = _compactHeight
                Me.ContentPanel1.Width = _altContentWidth
            Else
                Me.ContentPanel1.Height = _expandedHeight
                Me.ContentPanel1.Width = _altContentWidth
            End If

            ' Second panel in landscape: only the height depends on its landscape flag.
            If (Not _weekTwoLandscapeExpanded) Then
                Me._weekTwoContent.Height = _compactHeight
                Me._weekTwoContent.Width = _altContentWidth
            Else
                Me._weekTwoContent.Height = _expandedHeight
                Me._weekTwoContent.Width = _altContentWidth
            End If

            ' Third panel in landscape, with the same compact-or-expanded choice.
            If (Not _weekThreeLandscapeExpanded) Then
                Me._weekThreeContent.Height = _compactHeight
                Me._weekThreeContent.Width = _altContentWidth
            Else
                Me._weekThreeContent.Height = _expandedHeight
                Me._weekThreeContent.Width = _altContentWidth
            End If

            ' Fourth panel in landscape. Only the panels are resized in this branch; the bar
            ' rectangles keep their current sizes and only switch visibility below.
            If (Not _weekFourLandscapeExpanded) Then
                Me._weekFourContent.Height = _compactHeight
                Me._weekFourContent.Width = _altContentWidth
            Else
                Me._weekFourContent.Height = _expandedHeight
                Me._weekFourContent.Width = _altContentWidth
            End If

            ' Landscape shows the second bar set and collapses the first, the reverse of the
            ' portrait branch, so exactly one set per panel is visible after either branch.
            Me.rectBalken1Vertp.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Hor1p.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Hor2p.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Hor3p.Visibility = Windows.Visibility.Collapsed
            Me.rectBalken1Vertl.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Hor1l.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Hor2l.Visibility = Windows.Visibility.Visible
            Me.rectBalken1Hor3l.Visibility = Windows.Visibility.Visible
            ' Second panel: the Light bars are shown in landscape.
            Me._weekTwoBarVertPrimary.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarHor1Primary.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarHor2Primary.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarHor3Primary.Visibility = Windows.Visibility.Collapsed
            Me._weekTwoBarVertLight.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarHor1Light.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarHor2Light.Visibility = Windows.Visibility.Visible
            Me._weekTwoBarHor3Light.Visibility = Windows.Visibility.Visible
            ' Third panel: the Light bars are shown in landscape.
            Me._weekThreeBarVertPrimary.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarHor1Primary.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarHor2Primary.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarHor3Primary.Visibility = Windows.Visibility.Collapsed
            Me._weekThreeBarVertLight.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarHor1Light.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarHor2Light.Visibility = Windows.Visibility.Visible
            Me._weekThreeBarHor3Light.Visibility = Windows.Visibility.Visible
            ' Fourth panel: the Light bars are shown in landscape.
            Me.weekFourBarVertPrimary.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarHor1Primary.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarHor2Primary.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarHor3Primary.Visibility = Windows.Visibility.Collapsed
            Me.weekFourBarVertLight.Visibility = Windows.Visibility.Visible
            Me.weekFourBarHor1Light.Visibility = Windows.Visibility.Visible
            Me.weekFourBarHor2Light.Visibility = Windows.Visibility.Visible
            Me.weekFourBarHor3Light.Visibility = Windows.Visibility.Visible

            '' On définit la grille à 4 colonnes et 2 lignes

            Dim cd1 As New ColumnDefinition
            ' Sixteen columns and eight rows give four fresh columns and two fresh rows per panel,
            ' for the same reason as in portrait: a definition cannot be shared between grids. The
            ' portrait instances were attached to the panels, and Clear below detaches them.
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

            Me.ContentPanel1.ColumnDefinitions.Clear()
            ' Clear, then add four star-sized columns, so each day column takes a quarter of the
            ' panel's width.
            Me.ContentPanel1.ColumnDefinitions.Add(cd1)
            Me.ContentPanel1.ColumnDefinitions.Add(cd2)
            Me.ContentPanel1.ColumnDefinitions.Add(cd3)
            Me.ContentPanel1.ColumnDefinitions.Add(cd4)
            Me.ContentPanel1.RowDefinitions.Clear()
            ' Two rows, each half the panel height.
            Me.ContentPanel1.RowDefinitions.Add(rd1)
            Me.ContentPanel1.RowDefinitions.Add(rd2)
            ' Landscape cell rule: row = i \ 4 and column = i Mod 4. For example, the fifth day (i
            ' = 4) wraps to row 1, column 0, and the sixth (i = 5) goes to row 1, column 1.
            Grid.SetRow(Me.TagesTitel01, 0)
            Grid.SetColumn(Me.TagesTitel01, 0)
            Grid.SetRow(Me.TagesTitel02, 0)
            Grid.SetColumn(Me.TagesTitel02, 1)
            Grid.SetRow(Me.TagesTitel03, 0)
            Grid.SetColumn(Me.TagesTitel03, 2)
            Grid.SetRow(Me.TagesTitel04, 0)
            Grid.SetColumn(Me.TagesTitel04, 3)
            Grid.SetRow(Me.TagesTitel05, 1)
            Grid.SetColumn(Me.TagesTitel05, 0)
            Grid.SetRow(Me.TagesTitel06, 1)
            Grid.SetColumn(Me.TagesTitel06, 1)
            Grid.SetRow(Me.TagesTitel07, 1)
            Grid.SetColumn(Me.TagesTitel07, 2)
            ' The header, as item i = 7, lands in row 1, column 3, the cell left free after the
            ' seventh day.
            Grid.SetRow(Me.GridTitel91, 1)
            Grid.SetColumn(Me.GridTitel91, 3)
            ' Lists again share their titles' cells, so each day's title and list stay together
            ' after the move.
            Grid.SetRow(Me.ListBox01, 0)
            Grid.SetColumn(Me.ListBox01, 0)
            Grid.SetRow(Me.ListBox02, 0)
            Grid.SetColumn(Me.ListBox02, 1)
            Grid.SetRow(Me.ListBox03, 0)
            Grid.SetColumn(Me.ListBox03, 2)
            Grid.SetRow(Me.ListBox04, 0)
            Grid.SetColumn(Me.ListBox04, 3)
            Grid.SetRow(Me.ListBox05, 1)
            Grid.SetColumn(Me.ListBox05, 0)
            Grid.SetRow(Me.ListBox06, 1)
            Grid.SetColumn(Me.ListBox06, 1)
            ' The seventh list ends at row 1, column 2; the header cell has no list.
            Grid.SetRow(Me.ListBox07, 1)
            Grid.SetColumn(Me.ListBox07, 2)
            ' Second panel: four columns cd5–cd8 and two rows rd3–rd4.
            Me._weekTwoContent.ColumnDefinitions.Clear()
            Me._weekTwoContent.ColumnDefinitions.Add(cd5)
            Me._weekTwoContent.ColumnDefinitions.Add(cd6)
            Me._weekTwoContent.ColumnDefinitions.Add(cd7)
            Me._weekTwoContent.ColumnDefinitions.Add(cd8)
            Me._weekTwoContent.RowDefinitions.Clear()
            Me._weekTwoContent.RowDefinitions.Add(rd3)
            Me._weekTwoContent.RowDefinitions.Add(rd4)
            Grid.SetRow(Me._weekTwoDay1Title, 0)
            Grid.SetColumn(Me._weekTwoDay1Title, 0)
            Grid.SetRow(Me._weekTwoDay2Title, 0)
            Grid.SetColumn(Me._weekTwoDay2Title, 1)
            Grid.SetRow(Me._weekTwoDay3Title, 0)
            Grid.SetColumn(Me._weekTwoDay3Title, 2)
            Grid.SetRow(Me._weekTwoDay4Title, 0)
            Grid.SetColumn(Me._weekTwoDay4Title, 3)
            Grid.SetRow(Me._weekTwoDay5Title, 1)
            Grid.SetColumn(Me._weekTwoDay5Title, 0)
            Grid.SetRow(Me._weekTwoDay6Title, 1)
            Grid.SetColumn(Me._weekTwoDay6Title, 1)
            Grid.SetRow(Me._weekTwoDay7Title, 1)
            Grid.SetColumn(Me._weekTwoDay7Title, 2)
            ' The second panel's header takes the last landscape cell.
            Grid.SetRow(Me._weekTwoHeader, 1)
            Grid.SetColumn(Me._weekTwoHeader, 3)
            Grid.SetRow(Me._weekTwoDay1List, 0)
            Grid.SetColumn(Me._weekTwoDay1List, 0)
            Grid.SetRow(Me._weekTwoDay2List, 0)
            Grid.SetColumn(Me._weekTwoDay2List, 1)
            Grid.SetRow(Me._weekTwoDay3List, 0)
            Grid.SetColumn(Me._weekTwoDay3List, 2)
            Grid.SetRow(Me._weekTwoDay4List, 0)
            Grid.SetColumn(Me._weekTwoDay4List, 3)
            Grid.SetRow(Me._weekTwoDay5List, 1)
            Grid.SetColumn(Me._weekTwoDay5List, 0)
            Grid.SetRow(Me._weekTwoDay6List, 1)
            Grid.SetColumn(Me._weekTwoDay6List, 1)
            Grid.SetRow(Me._weekTwoDay7List, 1)
            Grid.SetColumn(Me._weekTwoDay7List, 2)
            ' Third panel: columns cd9–cd12 and rows rd5–rd6.
            Me._weekThreeContent.ColumnDefinitions.Clear()
            Me._weekThreeContent.ColumnDefinitions.Add(cd9)
            Me._weekThreeContent.ColumnDefinitions.Add(cd10)
            Me._weekThreeContent.ColumnDefinitions.Add(cd11)
            Me._weekThreeContent.ColumnDefinitions.Add(cd12)
            Me._weekThreeContent.RowDefinitions.Clear()
            Me._weekThreeContent.RowDefinitions.Add(rd5)
            Me._weekThreeContent.RowDefinitions.Add(rd6)
            Grid.SetRow(Me._weekThreeDay1Title, 0)
            Grid.SetColumn(Me._weekThreeDay1Title, 0)
            Grid.SetRow(Me._weekThreeDay2Title, 0)
            Grid.SetColumn(Me._weekThreeDay2Title, 1)
            Grid.SetRow(Me._weekThreeDay3Title, 0)
            Grid.SetColumn(Me._weekThreeDay3Title, 2)
            Grid.SetRow(Me._weekThreeDay4Title, 0)
            Grid.SetColumn(Me._weekThreeDay4Title, 3)
            Grid.SetRow(Me._weekThreeDay5Title, 1)
            Grid.SetColumn(Me._weekThreeDay5Title, 0)
            Grid.SetRow(Me._weekThreeDay6Title, 1)
            Grid.SetColumn(Me._weekThreeDay6Title, 1)
            Grid.SetRow(Me._weekThreeDay7Title, 1)
            Grid.SetColumn(Me._weekThreeDay7Title, 2)
            ' The third panel's header takes row 1, column 3.
            Grid.SetRow(Me._weekThreeHeader, 1)
            Grid.SetColumn(Me._weekThreeHeader, 3)
            ' Third-panel lists follow their titles into the four-by-two grid.
            Grid.SetRow(Me._weekThreeDay1List, 0)
            Grid.SetColumn(Me._weekThreeDay1List, 0)
            Grid.SetRow(Me._weekThreeDay2List, 0)
            Grid.SetColumn(Me._weekThreeDay2List, 1)
            Grid.SetRow(Me._weekThreeDay3List, 0)
            Grid.SetColumn(Me._weekThreeDay3List, 2)
            Grid.SetRow(Me._weekThreeDay4List, 0)
            Grid.SetColumn(Me._weekThreeDay4List, 3)
            Grid.SetRow(Me._weekThreeDay5List, 1)
            Grid.SetColumn(Me._weekThreeDay5List, 0)
            Grid.SetRow(Me._weekThreeDay6List, 1)
            Grid.SetColumn(Me._weekThreeDay6List, 1)
            Grid.SetRow(Me._weekThreeDay7List, 1)
            Grid.SetColumn(Me._weekThreeDay7List, 2)
            ' Fourth panel: columns cd13–cd16 and rows rd7–rd8, the last of the landscape
            ' definitions.
            Me._weekFourContent.ColumnDefinitions.Clear()
            Me._weekFourContent.ColumnDefinitions.Add(cd13)
            Me._weekFourContent.ColumnDefinitions.Add(cd14)
            Me._weekFourContent.ColumnDefinitions.Add(cd15)
            Me._weekFourContent.ColumnDefinitions.Add(cd16)
            Me._weekFourContent.RowDefinitions.Clear()
            Me._weekFourContent.RowDefinitions.Add(rd7)
            Me._weekFourContent.RowDefinitions.Add(rd8)
            Grid.SetRow(Me._weekFourDay1Title, 0)
            Grid.SetColumn(Me._weekFourDay1Title, 0)
            Grid.SetRow(Me._weekFourDay2Title, 0)
            Grid.SetColumn(Me._weekFourDay2Title, 1)
            Grid.SetRow(Me._weekFourDay3Title, 0)
            Grid.SetColumn(Me._weekFourDay3Title, 2)
            Grid.SetRow(Me._weekFourDay4Title, 0)
            Grid.SetColumn(Me._weekFourDay4Title, 3)
            Grid.SetRow(Me._weekFourDay5Title, 1)
            Grid.SetColumn(Me._weekFourDay5Title, 0)
            Grid.SetRow(Me.weekFourDay6Title, 1)
            Grid.SetColumn(Me.weekFourDay6Title, 1)
            Grid.SetRow(Me.weekFourDay7Title, 1)
            Grid.SetColumn(Me.weekFourDay7Title, 2)
            ' The fourth panel's header takes the last cell, matching the other panels.
            Grid.SetRow(Me.weekFourHeader, 1)
            Grid.SetColumn(Me.weekFourHeader, 3)

            ' Fourth-panel lists follow the same row-major order as its titles.
            Grid.SetRow(Me._weekFourDay1List, 0)
            Grid.SetColumn(Me._weekFourDay1List, 0)
            Grid.SetRow(Me._weekFourDay2List, 0)
            Grid.SetColumn(Me._weekFourDay2List, 1)
            Grid.SetRow(Me._weekFourDay3List, 0)
            Grid.SetColumn(Me._weekFourDay3List, 2)
            Grid.SetRow(Me._weekFourDay4List, 0)
            Grid.SetColumn(Me._weekFourDay4List, 3)
            Grid.SetRow(Me._weekFourDay5List, 1)
            Grid.SetColumn(Me._weekFourDay5List, 0)
            Grid.SetRow(Me.weekFourDay6List, 1)
            Grid.SetColumn(Me.weekFourDay6List, 1)
            Grid.SetRow(Me.weekFourDay7List, 1)
            Grid.SetColumn(Me.weekFourDay7List, 2)

            ' Each header now shows its landscape text, undoing the portrait text set in the other
            ' branch, so the labels always match the current orientation.
            Me.GridTitel91.Text = _weekOneLandscapeHeaderText
            Me._weekTwoHeader.Text = _weekTwoLandscapeHeaderText
            Me._weekThreeHeader.Text = _weekThreeLandscapeHeaderText
            Me.weekFourHeader.Text = _weekFourLandscapeHeaderText
        End If
    End Sub

#End Region

End Class
