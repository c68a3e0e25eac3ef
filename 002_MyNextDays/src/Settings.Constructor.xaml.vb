Imports System.Resources
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.Tasks
Imports System.Windows
Imports System.IO.IsolatedStorage
Imports Microsoft.Phone.BackgroundAudio
Imports Microsoft.Phone.Net.NetworkInformation
Imports System.Reflection
Imports Coding4Fun.Phone.Controls
Imports System.Windows.Controls.Primitives
Imports Microsoft.Phone.Controls
Imports Localization
Partial Public Class Settings
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' These defaults hold only until the culture switch in the constructor replaces them.
    ''' _saveButtonText and _helpHeader are overwritten again from the resource manager after the
    ''' switch, so their values here are never shown.
    ''' </summary>
    Private _deleteMessage As String = ResourceVault.ReadEmbeddedString(41130)
    ''' <summary>
    ''' VB runs these field initializers inside New, straight after MyBase.New returns and before
    ''' InitializeComponent, so each ReadEmbeddedString call here happens once per page instance.
    ''' _headerLabel ends up as the pivStringColors header, copied at the end of the constructor.
    ''' </summary>
    Private _headerLabel As String = ResourceVault.ReadEmbeddedString(41150)
    Private _startText As String = ResourceVault.ReadEmbeddedString(41180)
    Private _captionText As String = ResourceVault.ReadEmbeddedString(41192)
    Private _saveButtonText As String = ResourceVault.ReadEmbeddedString(41206)
    ''' <summary>
    ''' _colsNormText is shown through txtFormat, which receives it in the last block of the
    ''' constructor.
    ''' </summary>
    Private _colsNormText As String = ResourceVault.ReadEmbeddedString(41224)
    ''' <summary>
    ''' _nameText becomes the text of txtTitle. txtTitle is a TextBox, so this string is an editable
    ''' starting value rather than a fixed caption.
    ''' </summary>
    Private _nameText As String = ResourceVault.ReadEmbeddedString(41254)
    ''' <summary>
    ''' _colsZoomedText is shown in SetColumnsLabel, and _daysPerWeekText below it in
    ''' SetColumnsInfoText. Both copies happen only after the switch.
    ''' </summary>
    Private _colsZoomedText As String = ResourceVault.ReadEmbeddedString(41278)
    Private _daysPerWeekText As String = ResourceVault.ReadEmbeddedString(41330)
    Private _helpHeader As String = ResourceVault.ReadEmbeddedString(41376)

    ''' <summary>
    ''' InitializeComponent loads the markup and fills the control fields. The horizon boxes then
    ''' get their numbers, the culture switch sets labels and text fields, and the ResourceManager
    ''' supplies three more strings. Last, the save button is added and the text fields are copied
    ''' into their controls. Each step needs the one before it to have run, because later steps read
    ''' controls or fields that earlier steps fill.
    ''' </summary>
    Public Sub New()
        ' MyBase.New has to be the first statement of a VB constructor. The field initializers
        ' above run right after it, so their defaults are in place before InitializeComponent is
        ' called.
        MyBase.New()

        InitializeComponent()

        'Set Text for horizon textboxes
        TextBoxDays.Text = MainPage.HorizonForward.ToString
        ' Both values are read from MainPage once, at construction. Later changes there show up
        ' only when the page is created again.
        SetHorizonBackBox.Text = MainPage.HorizonBack.ToString

        ' Reset on every construction, so changes count only from when this page opens. It comes
        ' after the textboxes are filled, so any flag raised while filling them is cleared.
        DataChanged = False

        ' Every label is chosen by the culture stored on MainPage. Each branch sets the same
        ' controls and fields, so a new label has to be added to every branch, Case Else included.
        ' A culture value that matches no case falls to Case Else.
        Select Case MainPage.Kultur
            ' Select Case compares MainPage.Kultur with each Case value in turn and runs only the
            ' first branch whose value matches. Each Case value is read from ResourceVault at the
            ' moment it is compared, so every branch passed over costs one more lookup.
            Case ResourceVault.ReadEmbeddedString(41388)
                ' No branch sets the header of SetFontOptionsPivotItem. It takes _helpHeader after
                ' the switch, and pivStringColors also gets its header only after the switch.
                SetGeneralPivotItem.Header = ResourceVault.ReadEmbeddedString(41396)
                SetColorsPivotItem.Header = ResourceVault.ReadEmbeddedString(41410)
                ' These two fields are not shown here. They reach SetColumnsLabel and
                ' SetColumnsInfoText only in the copy block at the end of the constructor.
                _colsZoomedText = ResourceVault.ReadEmbeddedString(41426)
                _daysPerWeekText = ResourceVault.ReadEmbeddedString(41466)
                SetColorsLabel.Text = ResourceVault.ReadEmbeddedString(41512)
                txtStandard().Text = ResourceVault.ReadEmbeddedString(41564)
                txtAllday().Text = ResourceVault.ReadEmbeddedString(41584)
                txtCont().Text = ResourceVault.ReadEmbeddedString(41604)
                ' chkColAccount is a ToggleSwitch, so its caption goes on Header rather than on a
                ' Text property.
                chkColAccount().Header = ResourceVault.ReadEmbeddedString(41626)
                ' SetHorizonInfoText gets culture-specific text here. The horizon numbers in the
                ' two boxes were set before the switch and do not depend on the culture.
                SetHorizonInfoText.Text = ResourceVault.ReadEmbeddedString(41658)
                ' Of the six fields assigned here, only _headerLabel, _colsNormText and _nameText
                ' are later copied into controls by this constructor.
                _deleteMessage = ResourceVault.ReadEmbeddedString(41678)
                _captionText = ResourceVault.ReadEmbeddedString(41698)
                _headerLabel = ResourceVault.ReadEmbeddedString(41724)
                _startText = ResourceVault.ReadEmbeddedString(41752)
                _colsNormText = ResourceVault.ReadEmbeddedString(41774)
                _nameText = ResourceVault.ReadEmbeddedString(41840)
                pivDimensions().Header = ResourceVault.ReadEmbeddedString(41870)
                TextBlockPortRows().Text = ResourceVault.ReadEmbeddedString(41900)
                TextBlockLandRows().Text = ResourceVault.ReadEmbeddedString(41916)
                TextBlockPortCols().Text = ResourceVault.ReadEmbeddedString(41932)
                TextBlockLandCols().Text = ResourceVault.ReadEmbeddedString(41950)
                TextBlockPortNorm().Text = ResourceVault.ReadEmbeddedString(41968)
                TextBlockLandNorm.Text = ResourceVault.ReadEmbeddedString(41984)
                TextBlockPortZoomed().Text = ResourceVault.ReadEmbeddedString(42000)
                TextBlockLandZoomed().Text = ResourceVault.ReadEmbeddedString(42012)
                pivStartOptions().Header = ResourceVault.ReadEmbeddedString(42024)
                ' Only these three start-option radio buttons get text, in every branch.
                ' SetStartThisWeekRadio, SetStartWeekGraphRadio, SetStartDayGraphRadio and
                ' radStartAgenda keep the content from the markup.
                SetStartNormalRadio.Content = ResourceVault.ReadEmbeddedString(42038)
                SetStartMonthRadio.Content = ResourceVault.ReadEmbeddedString(42052)
                SetStartWeekRadio.Content = ResourceVault.ReadEmbeddedString(42082)
                ' TextBlockPort and TextBlockLand are set in this branch, in the fourth branch and
                ' in Case Else. The second and third branches leave them alone.
                TextBlockPort().Text = ResourceVault.ReadEmbeddedString(42112)
                TextBlockLand().Text = ResourceVault.ReadEmbeddedString(42136)
            ' This branch leaves TextBlockPort and TextBlockLand unset, so those two keep the text they
            ' already have from the page markup.
            Case ResourceVault.ReadEmbeddedString(42160)
                ' This branch sets the same targets in the same order as the first one, apart from
                ' the two it leaves out. A label added to the first branch belongs at the matching
                ' place here.
                SetGeneralPivotItem.Header = ResourceVault.ReadEmbeddedString(42168)
                SetColorsPivotItem.Header = ResourceVault.ReadEmbeddedString(42180)
                _colsZoomedText = ResourceVault.ReadEmbeddedString(42196)
                _daysPerWeekText = ResourceVault.ReadEmbeddedString(42246)
                SetColorsLabel.Text = ResourceVault.ReadEmbeddedString(42300)
                txtStandard().Text = ResourceVault.ReadEmbeddedString(42316)
                txtAllday().Text = ResourceVault.ReadEmbeddedString(42334)
                txtCont().Text = ResourceVault.ReadEmbeddedString(42368)
                chkColAccount().Header = ResourceVault.ReadEmbeddedString(42402)
                SetHorizonInfoText.Text = ResourceVault.ReadEmbeddedString(42440)
                _deleteMessage = ResourceVault.ReadEmbeddedString(42464)
                _captionText = ResourceVault.ReadEmbeddedString(42490)
                _headerLabel = ResourceVault.ReadEmbeddedString(42516)
                _startText = ResourceVault.ReadEmbeddedString(42548)
                _colsNormText = ResourceVault.ReadEmbeddedString(42574)
                _nameText = ResourceVault.ReadEmbeddedString(42606)
                pivDimensions().Header = ResourceVault.ReadEmbeddedString(42618)
                TextBlockPortRows().Text = ResourceVault.ReadEmbeddedString(42648)
                TextBlockLandRows().Text = ResourceVault.ReadEmbeddedString(42662)
                TextBlockPortCols().Text = ResourceVault.ReadEmbeddedString(42676)
                TextBlockLandCols().Text = ResourceVault.ReadEmbeddedString(42694)
                TextBlockPortNorm().Text = ResourceVault.ReadEmbeddedString(42712)
                TextBlockLandNorm.Text = ResourceVault.ReadEmbeddedString(42730)
                TextBlockPortZoomed().Text = ResourceVault.ReadEmbeddedString(42748)
                TextBlockLandZoomed().Text = ResourceVault.ReadEmbeddedString(42760)
                pivStartOptions().Header = ResourceVault.ReadEmbeddedString(42772)
                SetStartNormalRadio.Content = ResourceVault.ReadEmbeddedString(42788)
                SetStartMonthRadio.Content = ResourceVault.ReadEmbeddedString(42800)
                SetStartWeekRadio.Content = ResourceVault.ReadEmbeddedString(42830)
            ' Like the branch above, this one sets no text on TextBlockPort or TextBlockLand, so
            ' for this culture both show the text from the page markup.
            Case ResourceVault.ReadEmbeddedString(42868)
                SetGeneralPivotItem.Header = ResourceVault.ReadEmbeddedString(42876)
                SetColorsPivotItem.Header = ResourceVault.ReadEmbeddedString(42890)
                _colsZoomedText = ResourceVault.ReadEmbeddedString(42910)
                _daysPerWeekText = ResourceVault.ReadEmbeddedString(42962)
                SetColorsLabel.Text = ResourceVault.ReadEmbeddedString(43024)
                txtStandard().Text = ResourceVault.ReadEmbeddedString(43044)
                txtAllday().Text = ResourceVault.ReadEmbeddedString(43062)
                txtCont().Text = ResourceVault.ReadEmbeddedString(43096)
                chkColAccount().Header = ResourceVault.ReadEmbeddedString(43130)
                SetHorizonInfoText.Text = ResourceVault.ReadEmbeddedString(43170)
                _deleteMessage = ResourceVault.ReadEmbeddedString(43194)
                _captionText = ResourceVault.ReadEmbeddedString(43216)
                _headerLabel = ResourceVault.ReadEmbeddedString(43240)
                _startText = ResourceVault.ReadEmbeddedString(43276)
                _colsNormText = ResourceVault.ReadEmbeddedString(43302)
                _nameText = ResourceVault.ReadEmbeddedString(43338)
                pivDimensions().Header = ResourceVault.ReadEmbeddedString(43350)
                TextBlockPortRows().Text = ResourceVault.ReadEmbeddedString(43370)
                TextBlockLandRows().Text = ResourceVault.ReadEmbeddedString(43386)
                TextBlockPortCols().Text = ResourceVault.ReadEmbeddedString(43402)
                TextBlockLandCols().Text = ResourceVault.ReadEmbeddedString(43422)
                TextBlockPortNorm().Text = ResourceVault.ReadEmbeddedString(43442)
                TextBlockLandNorm.Text = ResourceVault.ReadEmbeddedString(43458)
                TextBlockPortZoomed().Text = ResourceVault.ReadEmbeddedString(43474)
                TextBlockLandZoomed().Text = ResourceVault.ReadEmbeddedString(43486)
                pivStartOptions().Header = ResourceVault.ReadEmbeddedString(43498)
                SetStartNormalRadio.Content = ResourceVault.ReadEmbeddedString(43512)
                SetStartMonthRadio.Content = ResourceVault.ReadEmbeddedString(43538)
                SetStartWeekRadio.Content = ResourceVault.ReadEmbeddedString(43558)
            ' This branch sets the full list of targets, the same list as the first branch and
            ' Case Else.
            Case ResourceVault.ReadEmbeddedString(43584)
                SetGeneralPivotItem.Header = ResourceVault.ReadEmbeddedString(43592)
                SetColorsPivotItem.Header = ResourceVault.ReadEmbeddedString(43600)
                _colsZoomedText = ResourceVault.ReadEmbeddedString(43608)
                _daysPerWeekText = ResourceVault.ReadEmbeddedString(43626)
                SetColorsLabel.Text = ResourceVault.ReadEmbeddedString(43644)
                txtStandard().Text = ResourceVault.ReadEmbeddedString(43660)
                txtAllday().Text = ResourceVault.ReadEmbeddedString(43668)
                txtCont().Text = ResourceVault.ReadEmbeddedString(43676)
                chkColAccount().Header = ResourceVault.ReadEmbeddedString(43684)
                SetHorizonInfoText.Text = ResourceVault.ReadEmbeddedString(43696)
                _deleteMessage = ResourceVault.ReadEmbeddedString(43704)
                _captionText = ResourceVault.ReadEmbeddedString(43714)
                _headerLabel = ResourceVault.ReadEmbeddedString(43724)
                _startText = ResourceVault.ReadEmbeddedString(43736)
                _colsNormText = ResourceVault.ReadEmbeddedString(43744)
                _nameText = ResourceVault.ReadEmbeddedString(43756)
                pivDimensions().Header = ResourceVault.ReadEmbeddedString(43764)
                TextBlockPortRows().Text = ResourceVault.ReadEmbeddedString(43770)
                TextBlockLandRows().Text = ResourceVault.ReadEmbeddedString(43776)
                TextBlockPortCols().Text = ResourceVault.ReadEmbeddedString(43782)
                TextBlockLandCols().Text = ResourceVault.ReadEmbeddedString(43788)
                TextBlockPortNorm().Text = ResourceVault.ReadEmbeddedString(43794)
                TextBlockLandNorm.Text = ResourceVault.ReadEmbeddedString(43802)
                TextBlockPortZoomed().Text = ResourceVault.ReadEmbeddedString(43810)
                TextBlockLandZoomed().Text = ResourceVault.ReadEmbeddedString(43818)
                pivStartOptions().Header = ResourceVault.ReadEmbeddedString(43826)
                SetStartNormalRadio.Content = ResourceVault.ReadEmbeddedString(43834)
                SetStartMonthRadio.Content = ResourceVault.ReadEmbeddedString(43842)
                SetStartWeekRadio.Content = ResourceVault.ReadEmbeddedString(43848)
                TextBlockPort().Text = ResourceVault.ReadEmbeddedString(43854)
                TextBlockLand().Text = ResourceVault.ReadEmbeddedString(43862)
            ' Case Else takes any value not matched above. It sets the full list, TextBlockPort
            ' and TextBlockLand included, so an unlisted culture still gets a complete set of
            ' labels.
            Case Else
                SetGeneralPivotItem.Header = ResourceVault.ReadEmbeddedString(43870)
                SetColorsPivotItem.Header = ResourceVault.ReadEmbeddedString(43882)
                _colsZoomedText = ResourceVault.ReadEmbeddedString(43898)
                _daysPerWeekText = ResourceVault.ReadEmbeddedString(43952)
                SetColorsLabel.Text = ResourceVault.ReadEmbeddedString(44000)
                txtStandard().Text = ResourceVault.ReadEmbeddedString(44036)
                txtAllday().Text = ResourceVault.ReadEmbeddedString(44056)
                txtCont().Text = ResourceVault.ReadEmbeddedString(44074)
                chkColAccount().Header = ResourceVault.ReadEmbeddedString(44104)
                SetHorizonInfoText.Text = ResourceVault.ReadEmbeddedString(44136)
                _deleteMessage = ResourceVault.ReadEmbeddedString(44156)
                _captionText = ResourceVault.ReadEmbeddedString(44174)
                _headerLabel = ResourceVault.ReadEmbeddedString(44188)
                _startText = ResourceVault.ReadEmbeddedString(44218)
                _colsNormText = ResourceVault.ReadEmbeddedString(44230)
                _nameText = ResourceVault.ReadEmbeddedString(44260)
                pivDimensions().Header = ResourceVault.ReadEmbeddedString(44284)
                TextBlockPortRows().Text = ResourceVault.ReadEmbeddedString(44308)
                TextBlockLandRows().Text = ResourceVault.ReadEmbeddedString(44320)
                TextBlockPortCols().Text = ResourceVault.ReadEmbeddedString(44332)
                TextBlockLandCols().Text = ResourceVault.ReadEmbeddedString(44350)
                TextBlockPortNorm().Text = ResourceVault.ReadEmbeddedString(44368)
                TextBlockLandNorm.Text = ResourceVault.ReadEmbeddedString(44384)
                TextBlockPortZoomed().Text = ResourceVault.ReadEmbeddedString(44400)
                TextBlockLandZoomed().Text = ResourceVault.ReadEmbeddedString(44412)
                pivStartOptions().Header = ResourceVault.ReadEmbeddedString(44424)
                SetStartNormalRadio.Content = ResourceVault.ReadEmbeddedString(44438)
                SetStartMonthRadio.Content = ResourceVault.ReadEmbeddedString(44452)
                SetStartWeekRadio.Content = ResourceVault.ReadEmbeddedString(44476)
                TextBlockPort().Text = ResourceVault.ReadEmbeddedString(44498)
                TextBlockLand().Text = ResourceVault.ReadEmbeddedString(44518)

        End Select

        'GET TRANSLATION ACCORDING TO LANGUAGE

        Dim ResManager As New ResourceManager(
            ResourceVault.ReadEmbeddedString(44540), Assembly.GetExecutingAssembly())

        ' ResourceManager looks strings up by the current UI culture, not by MainPage.Kultur.
        ' These three strings can therefore come out in a different language from the labels set
        ' in the switch. A missing key makes GetString return Nothing, which leaves the button
        ' text empty.
        _saveButtonText = ResManager.GetString(ResourceVault.ReadEmbeddedString(44590))
        ' When the current UI culture has no entry of its own, ResourceManager falls back through
        ' the parent cultures to the neutral resources.
        _helpHeader = ResManager.GetString(ResourceVault.ReadEmbeddedString(44612))
        ' txtTileColor is filled only here and never in the switch, so its text follows the UI
        ' culture alone.
        txtTileColor().Text = ResManager.GetString(ResourceVault.ReadEmbeddedString(44636))
        ' This must follow the line above, because the header copies _helpHeader as it is at this
        ' point.
        SetFontOptionsPivotItem.Header = _helpHeader


        ' ApplicationBarIconButton takes its icon as a relative Uri to a content file in the
        ' package.
        Dim addbarbutton As New ApplicationBarIconButton(New Uri(ResourceVault.ReadEmbeddedString(44664), UriKind.Relative))

        ' The string is copied and not bound, so a later assignment to _saveButtonText does not
        ' change the button's label.
        addbarbutton.Text = _saveButtonText

        ' Me.ApplicationBar must already exist from the page markup, or this line throws a
        ' NullReferenceException. Each page instance adds its own button, once, here.
        Me.ApplicationBar.Buttons.Add(addbarbutton)
        ' Clicking save runs OnBackNavigating, so any change to that handler also changes what the
        ' save button does.
        AddHandler addbarbutton.Click, AddressOf OnBackNavigating

        ' This runs after the switch so these controls take the culture-specific field values.
        ' Moved above it, they would show the field defaults.
        SetColumnsLabel.Text = _colsZoomedText
        ' _daysPerWeekText and _colsZoomedText come from the same branch, so this info text and
        ' SetColumnsLabel always match one culture.
        SetColumnsInfoText.Text = _daysPerWeekText
        ' pivStringColors takes its header here rather than inside the switch. Its value is the
        ' _headerLabel that the switch chose.
        pivStringColors().Header = _headerLabel
        ' txtFormat is a TextBlock and txtTitle is a TextBox. The first string is a fixed caption,
        ' while the second can be edited by the user.
        txtFormat().Text = _colsNormText
        txtTitle().Text = _nameText

    End Sub

End Class
