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
        ' Any value other than 0 takes the alternate branch. The first layout's expanded flag is
        ' then left as it is, so each layout resumes from its own last state when _layoutPhase
        ' switches back.
        If _layoutPhase = 0 Then
            ' Only the first layout rebuilds the rows, replacing any rows declared in XAML with
            ' four new ones. Children with Grid.Row above 3 are placed in the last row.
            ContentPanel1.RowDefinitions.Clear()
            ' Clear runs before the four adds, so repeated taps always leave exactly four rows
            ' rather than adding four more each time.
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            ' A new RowDefinition starts with a star height. Both loops below replace it with a
            ' fixed pixel height, so no star row survives a first-layout tap.
            ContentPanel1.RowDefinitions.Add(rowDef1)
            ContentPanel1.RowDefinitions.Add(rowDef2)
            ContentPanel1.RowDefinitions.Add(rowDef3)
            ContentPanel1.RowDefinitions.Add(rowDef4)

            ' Width is the same in both branches, so a tap changes only heights. The width changes
            ' only when _layoutPhase changes.
            If _weekOnePortraitExpanded = False Then
                ' A False flag means the next tap expands. The flag is flipped only after all
                ' sizes are set, so it names the state now shown.
                ContentPanel1.Height = _portraitExpandedHeight
                ContentPanel1.Width = _contentWidth
                ' Only the vertical bar is sized in this layout; the horizontal bars keep their
                ' height until the alternate layout is tapped.
                rectBalken1Vertp.Height = _portraitExpandedHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    ' GridLength(Double) is an absolute pixel height, so the rows total four times
                    ' _portraitExpandedRowHeight. That sum and _portraitExpandedHeight are set
                    ' independently and need not match.
                    rd.Height = New GridLength(_portraitExpandedRowHeight)
                Next
                _weekOnePortraitExpanded = True
            Else
                ContentPanel1.Height = _collapsedHeight
                ContentPanel1.Width = _contentWidth
                rectBalken1Vertp.Height = _collapsedHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    ' The collapsed row height is a fixed value rather than a field. Four rows of
                    ' 168 request 672 pixels in total, so the rows' sum does not follow
                    ' _collapsedHeight.
                    rd.Height = New GridLength(168)
                Next
                _weekOnePortraitExpanded = False
            End If
        Else
            ' The alternate layout does not rebuild rows. It resizes whatever rows the grid holds:
            ' the four from an earlier first-layout tap, or those from XAML. With no rows the loop
            ' does nothing, and only the panel and bars resize.
            If _weekOneLandscapeExpanded = False Then
                ' The bars follow the panel height exactly, while each row gets
                ' _landscapeExpandedRowHeight. With four rows, the panel and rows agree only if
                ' _expandedHeight is four times that value.
                ContentPanel1.Height = _expandedHeight
                ContentPanel1.Width = _altContentWidth
                rectBalken1Hor1l.Height = _expandedHeight
                rectBalken1Hor2l.Height = _expandedHeight
                rectBalken1Hor1p.Height = _expandedHeight
                ' Rows from XAML, whatever their count, get the same height as the four rows from
                ' a first-layout tap.
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    rd.Height = New GridLength(_landscapeExpandedRowHeight)
                Next
                _weekOneLandscapeExpanded = True
            Else
                ContentPanel1.Height = _compactHeight
                ContentPanel1.Width = _altContentWidth
                rectBalken1Hor1l.Height = _compactHeight
                rectBalken1Hor2l.Height = _compactHeight
                rectBalken1Hor1p.Height = _compactHeight
                For Each rd As RowDefinition In ContentPanel1.RowDefinitions
                    rd.Height = New GridLength(_landscapeCompactRowHeight)
                Next
                _weekOneLandscapeExpanded = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as ToggleContentRowLayout, applied to _weekTwoContent. _weekTwoBarVertPrimary follows the first
    ''' layout; _weekTwoBarHor1Light, _weekTwoBarHor2Light and _weekTwoBarHor3Light follow the alternate one.
    ''' </summary>
    Private Sub ToggleMainRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        ' This toggle has its own two flags, so a tap here never changes ContentPanel1 or the
        ' other weeks' panels. All four panels share the size fields, so changing one of those
        ' fields resizes every panel on its next tap.
        If _layoutPhase = 0 Then
            _weekTwoContent.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            _weekTwoContent.RowDefinitions.Add(rowDef1)
            _weekTwoContent.RowDefinitions.Add(rowDef2)
            _weekTwoContent.RowDefinitions.Add(rowDef3)
            _weekTwoContent.RowDefinitions.Add(rowDef4)

            If _weekTwoPortraitExpanded = False Then
                ' _weekTwoContent takes the same _portraitExpandedHeight and _contentWidth as
                ' ContentPanel1, so both panels match in the first layout.
                _weekTwoContent.Height = _portraitExpandedHeight
                _weekTwoContent.Width = _contentWidth
                _weekTwoBarVertPrimary.Height = _portraitExpandedHeight
                For Each rd As RowDefinition In _weekTwoContent.RowDefinitions
                    rd.Height = New GridLength(_portraitExpandedRowHeight)
                Next
                _weekTwoPortraitExpanded = True
            Else
                _weekTwoContent.Height = _collapsedHeight
                _weekTwoContent.Width = _contentWidth
                _weekTwoBarVertPrimary.Height = _collapsedHeight
                For Each rd As RowDefinition In _weekTwoContent.RowDefinitions
                    ' This is the same fixed 168 as ContentPanel1's collapsed rows. Changing it
                    ' here alone would make this week's collapsed rows differ from the other three
                    ' panels.
                    rd.Height = New GridLength(168)
                Next
                _weekTwoPortraitExpanded = False
            End If
        Else
            ' _weekTwoLandscapeExpanded is separate from _weekTwoPortraitExpanded. Expanding in
            ' the first layout and then switching _layoutPhase leaves this flag as it was, so the
            ' next tap here expands or collapses on its own state.
            If _weekTwoLandscapeExpanded = False Then
                _weekTwoContent.Height = _expandedHeight
                _weekTwoContent.Width = _altContentWidth
                ' _weekTwoBarHor1Primary to _weekTwoBarHor3Primary and _weekTwoBarVertLight are
                ' not resized by this method.
                _weekTwoBarHor1Light.Height = _expandedHeight
                _weekTwoBarHor2Light.Height = _expandedHeight
                _weekTwoBarHor3Light.Height = _expandedHeight
                For Each rd As RowDefinition In _weekTwoContent.RowDefinitions
                    rd.Height = New GridLength(_landscapeExpandedRowHeight)
                Next
                _weekTwoLandscapeExpanded = True
            Else
                ' The width is set again on collapse, although it matches the expanded branch.
                ' That way a collapse right after a _layoutPhase change still applies
                ' _altContentWidth.
                _weekTwoContent.Height = _compactHeight
                _weekTwoContent.Width = _altContentWidth
                _weekTwoBarHor1Light.Height = _compactHeight
                _weekTwoBarHor2Light.Height = _compactHeight
                _weekTwoBarHor3Light.Height = _compactHeight
                For Each rd As RowDefinition In _weekTwoContent.RowDefinitions
                    rd.Height = New GridLength(_landscapeCompactRowHeight)
                Next
                _weekTwoLandscapeExpanded = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same toggle as ToggleContentRowLayout, applied to _weekThreeContent. _weekThreeBarVertPrimary follows the
    ''' first layout; _weekThreeBarHor1Light, _weekThreeBarHor2Light and _weekThreeBarHor3Light follow the
    ''' alternate one.
    ''' </summary>
    Private Sub ToggleListRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        ' Week three's toggle has the same steps as ToggleMainRowLayout. A sizing change in one of
        ' the four toggles has to be made in all four for the panels to stay alike.
        If _layoutPhase = 0 Then
            _weekThreeContent.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            _weekThreeContent.RowDefinitions.Add(rowDef1)
            _weekThreeContent.RowDefinitions.Add(rowDef2)
            _weekThreeContent.RowDefinitions.Add(rowDef3)
            _weekThreeContent.RowDefinitions.Add(rowDef4)

            If _weekThreePortraitExpanded = False Then
                _weekThreeContent.Height = _portraitExpandedHeight
                _weekThreeContent.Width = _contentWidth
                ' The vertical bar takes the panel's own height, so it spans all four rows only
                ' when the rows' total equals _portraitExpandedHeight.
                _weekThreeBarVertPrimary.Height = _portraitExpandedHeight
                For Each rd As RowDefinition In _weekThreeContent.RowDefinitions
                    rd.Height = New GridLength(_portraitExpandedRowHeight)
                Next
                _weekThreePortraitExpanded = True
            Else
                _weekThreeContent.Height = _collapsedHeight
                _weekThreeContent.Width = _contentWidth
                _weekThreeBarVertPrimary.Height = _collapsedHeight
                For Each rd As RowDefinition In _weekThreeContent.RowDefinitions
                    rd.Height = New GridLength(168)
                Next
                _weekThreePortraitExpanded = False
            End If
        Else
            If _weekThreeLandscapeExpanded = False Then
                _weekThreeContent.Height = _expandedHeight
                _weekThreeContent.Width = _altContentWidth
                _weekThreeBarHor1Light.Height = _expandedHeight
                _weekThreeBarHor2Light.Height = _expandedHeight
                _weekThreeBarHor3Light.Height = _expandedHeight
                For Each rd As RowDefinition In _weekThreeContent.RowDefinitions
                    rd.Height = New GridLength(_landscapeExpandedRowHeight)
                Next
                _weekThreeLandscapeExpanded = True
            Else
                _weekThreeContent.Height = _compactHeight
                _weekThreeContent.Width = _altContentWidth
                _weekThreeBarHor1Light.Height = _compactHeight
                _weekThreeBarHor2Light.Height = _compactHeight
                _weekThreeBarHor3Light.Height = _compactHeight
                For Each rd As RowDefinition In _weekThreeContent.RowDefinitions
                    rd.Height = New GridLength(_landscapeCompactRowHeight)
                Next
                _weekThreeLandscapeExpanded = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same toggle as ToggleContentRowLayout, applied to _weekFourContent. weekFourBarVertPrimary follows the first
    ''' layout; weekFourBarHor1Light, weekFourBarHor2Light and weekFourBarHor3Light follow the alternate one.
    ''' </summary>
    Private Sub ToggleTitleRowLayout(ByVal e As Object, ByVal o As System.Windows.Input.GestureEventArgs)
        ' Week four's toggle uses the weekFour bar fields declared without a leading underscore;
        ' InitializeComponent fills them like the others.
        If _layoutPhase = 0 Then
            _weekFourContent.RowDefinitions.Clear()
            Dim rowDef1 As RowDefinition
            Dim rowDef2 As RowDefinition
            Dim rowDef3 As RowDefinition
            Dim rowDef4 As RowDefinition
            rowDef1 = New RowDefinition()
            rowDef2 = New RowDefinition()
            rowDef3 = New RowDefinition()
            rowDef4 = New RowDefinition()
            _weekFourContent.RowDefinitions.Add(rowDef1)
            _weekFourContent.RowDefinitions.Add(rowDef2)
            _weekFourContent.RowDefinitions.Add(rowDef3)
            _weekFourContent.RowDefinitions.Add(rowDef4)

            If _weekFourPortraitExpanded = False Then
                _weekFourContent.Height = _portraitExpandedHeight
                _weekFourContent.Width = _contentWidth
                ' If FindName left weekFourBarVertPrimary as Nothing, this assignment throws
                ' NullReferenceException after the panel has already been resized. The flag below
                ' is then not flipped, so the next tap repeats the expand.
                weekFourBarVertPrimary.Height = _portraitExpandedHeight
                For Each rd As RowDefinition In _weekFourContent.RowDefinitions
                    rd.Height = New GridLength(_portraitExpandedRowHeight)
                Next
                _weekFourPortraitExpanded = True
            Else
                _weekFourContent.Height = _collapsedHeight
                _weekFourContent.Width = _contentWidth
                weekFourBarVertPrimary.Height = _collapsedHeight
                For Each rd As RowDefinition In _weekFourContent.RowDefinitions
                    ' The panel and bar collapse to _collapsedHeight, but the four rows get 168
                    ' each, the same literal used in the other three toggles.
                    rd.Height = New GridLength(168)
                Next
                _weekFourPortraitExpanded = False
            End If
        Else
            If _weekFourLandscapeExpanded = False Then
                _weekFourContent.Height = _expandedHeight
                _weekFourContent.Width = _altContentWidth
                ' Each of the three light bars needs a matching element in the markup. A Nothing
                ' field here stops the method before the rows and the flag are updated.
                weekFourBarHor1Light.Height = _expandedHeight
                weekFourBarHor2Light.Height = _expandedHeight
                weekFourBarHor3Light.Height = _expandedHeight
                For Each rd As RowDefinition In _weekFourContent.RowDefinitions
                    rd.Height = New GridLength(_landscapeExpandedRowHeight)
                Next
                _weekFourLandscapeExpanded = True
            Else
                _weekFourContent.Height = _compactHeight
                _weekFourContent.Width = _altContentWidth
                weekFourBarHor1Light.Height = _compactHeight
                weekFourBarHor2Light.Height = _compactHeight
                weekFourBarHor3Light.Height = _compactHeight
                For Each rd As RowDefinition In _weekFourContent.RowDefinitions
                    rd.Height = New GridLength(_landscapeCompactRowHeight)
                Next
                ' After this, the next alternate-layout tap expands again; the first-layout flag
                ' _weekFourPortraitExpanded is untouched.
                _weekFourLandscapeExpanded = False
            End If
        End If

    End Sub

End Class
