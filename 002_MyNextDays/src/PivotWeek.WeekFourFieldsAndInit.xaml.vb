Imports System.Windows.Controls

Partial Public Class PivotWeek
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    ''' <summary>
    ''' These fields stay Nothing until InitializeComponent assigns them; WithEvents rewires any
    ''' Handles clause on each assignment.
    ''' </summary>
    Friend WithEvents weekFourDay6Title As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' InitializeComponent fills this field and weekFourDay6Title through FindName with CType. An
    ''' element of another type under that name throws InvalidCastException instead of leaving
    ''' Nothing.
    ''' </summary>
    Friend WithEvents weekFourDay6List As System.Windows.Controls.ListBox
    Friend WithEvents weekFourDay7Title As System.Windows.Controls.TextBlock
    Friend WithEvents weekFourDay7List As System.Windows.Controls.ListBox
    Friend WithEvents weekFourHeader As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' If a name is absent from the loaded markup, FindName returns Nothing and the field stays
    ''' Nothing instead of failing.
    ''' </summary>
    Friend WithEvents weekFourBarVertPrimary As System.Windows.Shapes.Rectangle
    ''' <summary>
    ''' Of the bars in this group, ToggleTitleRowLayout resizes only weekFourBarVertPrimary and the
    ''' three Light horizontal bars. The three Primary horizontal bars and weekFourBarVertLight keep
    ''' their markup height.
    ''' </summary>
    Friend WithEvents weekFourBarHor1Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents weekFourBarHor2Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents weekFourBarHor3Primary As System.Windows.Shapes.Rectangle
    Friend WithEvents weekFourBarVertLight As System.Windows.Shapes.Rectangle
    ''' <summary>
    ''' A Nothing value in any of these three makes ToggleTitleRowLayout throw in its
    ''' alternate-layout branch.
    ''' </summary>
    Friend WithEvents weekFourBarHor1Light As System.Windows.Shapes.Rectangle
    Friend WithEvents weekFourBarHor2Light As System.Windows.Shapes.Rectangle
    Friend WithEvents weekFourBarHor3Light As System.Windows.Shapes.Rectangle

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _isInitialized Then
            Return
        End If
        _isInitialized = True
        System.Windows.Application.LoadComponent(Me, New System.Uri(Localization.ResourceVault.ReadEmbeddedString(38046), System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38122)), System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38146)), System.Windows.Controls.StackPanel)
        Me.ApplicationTitle = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38170)), System.Windows.Controls.TextBlock)
        Me.WeekPivot = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38206)), Microsoft.Phone.Controls.Pivot)
        Me.MyPivotItem1 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38228)), Microsoft.Phone.Controls.PivotItem)
        Me.Main1 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38256)), System.Windows.Controls.Grid)
        Me.ContentPanel1 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38270)), System.Windows.Controls.Grid)
        Me.TagesTitel01 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38300)), System.Windows.Controls.TextBlock)
        Me.ListBox01 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38328)), System.Windows.Controls.ListBox)
        Me.TagesTitel02 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38350)), System.Windows.Controls.TextBlock)
        Me.ListBox02 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38378)), System.Windows.Controls.ListBox)
        Me.TagesTitel03 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38400)), System.Windows.Controls.TextBlock)
        Me.ListBox03 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38428)), System.Windows.Controls.ListBox)
        Me.TagesTitel04 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38450)), System.Windows.Controls.TextBlock)
        Me.ListBox04 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38478)), System.Windows.Controls.ListBox)
        Me.TagesTitel05 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38500)), System.Windows.Controls.TextBlock)
        Me.ListBox05 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38528)), System.Windows.Controls.ListBox)
        Me.TagesTitel06 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38550)), System.Windows.Controls.TextBlock)
        Me.ListBox06 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38578)), System.Windows.Controls.ListBox)
        Me.TagesTitel07 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38600)), System.Windows.Controls.TextBlock)
        Me.ListBox07 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38628)), System.Windows.Controls.ListBox)
        Me.GridTitel91 = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38650)), System.Windows.Controls.TextBlock)
        Me.rectBalken1Vertp = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38676)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Hor1p = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38712)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Hor2p = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38748)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Hor3p = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38784)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Vertl = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38820)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Hor1l = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38856)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Hor2l = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38892)), System.Windows.Shapes.Rectangle)
        Me.rectBalken1Hor3l = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38928)), System.Windows.Shapes.Rectangle)
        Me._weekTwoItem = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38964)), Microsoft.Phone.Controls.PivotItem)
        Me._weekTwoContent = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(38992)), System.Windows.Controls.Grid)
        Me._weekTwoDay1Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39022)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay1List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39050)), System.Windows.Controls.ListBox)
        Me._weekTwoDay2Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39072)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay2List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39100)), System.Windows.Controls.ListBox)
        Me._weekTwoDay3Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39122)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay3List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39150)), System.Windows.Controls.ListBox)
        Me._weekTwoDay4Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39172)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay4List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39200)), System.Windows.Controls.ListBox)
        Me._weekTwoDay5Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39222)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay5List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39250)), System.Windows.Controls.ListBox)
        Me._weekTwoDay6Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39272)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay6List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39300)), System.Windows.Controls.ListBox)
        Me._weekTwoDay7Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39322)), System.Windows.Controls.TextBlock)
        Me._weekTwoDay7List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39350)), System.Windows.Controls.ListBox)
        Me._weekTwoHeader = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39372)), System.Windows.Controls.TextBlock)
        Me._weekTwoBarVertPrimary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39398)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarHor1Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39434)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarHor2Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39470)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarHor3Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39506)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarVertLight = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39542)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarHor1Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39578)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarHor2Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39614)), System.Windows.Shapes.Rectangle)
        Me._weekTwoBarHor3Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39650)), System.Windows.Shapes.Rectangle)
        Me._weekThreeItem = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39686)), Microsoft.Phone.Controls.PivotItem)
        Me._weekThreeContent = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39714)), System.Windows.Controls.Grid)
        Me._weekThreeDay1Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39744)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay1List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39772)), System.Windows.Controls.ListBox)
        Me._weekThreeDay2Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39794)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay2List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39822)), System.Windows.Controls.ListBox)
        Me._weekThreeDay3Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39844)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay3List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39872)), System.Windows.Controls.ListBox)
        Me._weekThreeDay4Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39894)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay4List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39922)), System.Windows.Controls.ListBox)
        Me._weekThreeDay5Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39944)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay5List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39972)), System.Windows.Controls.ListBox)
        Me._weekThreeDay6Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(39994)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay6List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40022)), System.Windows.Controls.ListBox)
        Me._weekThreeDay7Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40044)), System.Windows.Controls.TextBlock)
        Me._weekThreeDay7List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40072)), System.Windows.Controls.ListBox)
        Me._weekThreeHeader = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40094)), System.Windows.Controls.TextBlock)
        Me._weekThreeBarVertPrimary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40120)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarHor1Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40156)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarHor2Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40192)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarHor3Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40228)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarVertLight = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40264)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarHor1Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40300)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarHor2Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40336)), System.Windows.Shapes.Rectangle)
        Me._weekThreeBarHor3Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40372)), System.Windows.Shapes.Rectangle)
        Me._weekFourItem = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40408)), Microsoft.Phone.Controls.PivotItem)
        Me._weekFourContent = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40436)), System.Windows.Controls.Grid)
        Me._weekFourDay1Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40466)), System.Windows.Controls.TextBlock)
        Me._weekFourDay1List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40494)), System.Windows.Controls.ListBox)
        Me._weekFourDay2Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40516)), System.Windows.Controls.TextBlock)
        Me._weekFourDay2List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40544)), System.Windows.Controls.ListBox)
        Me._weekFourDay3Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40566)), System.Windows.Controls.TextBlock)
        Me._weekFourDay3List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40594)), System.Windows.Controls.ListBox)
        Me._weekFourDay4Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40616)), System.Windows.Controls.TextBlock)
        Me._weekFourDay4List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40644)), System.Windows.Controls.ListBox)
        Me._weekFourDay5Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40666)), System.Windows.Controls.TextBlock)
        Me._weekFourDay5List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40694)), System.Windows.Controls.ListBox)
        Me.weekFourDay6Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40716)), System.Windows.Controls.TextBlock)
        Me.weekFourDay6List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40744)), System.Windows.Controls.ListBox)
        Me.weekFourDay7Title = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40766)), System.Windows.Controls.TextBlock)
        Me.weekFourDay7List = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40794)), System.Windows.Controls.ListBox)
        Me.weekFourHeader = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40816)), System.Windows.Controls.TextBlock)
        Me.weekFourBarVertPrimary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40842)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarHor1Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40878)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarHor2Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40914)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarHor3Primary = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40950)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarVertLight = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(40986)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarHor1Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(41022)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarHor2Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(41058)), System.Windows.Shapes.Rectangle)
        Me.weekFourBarHor3Light = CType(Me.FindName(Localization.ResourceVault.ReadEmbeddedString(41094)), System.Windows.Shapes.Rectangle)
    End Sub

End Class
