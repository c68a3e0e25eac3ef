Imports Microsoft.Devices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports System.Windows.Shapes
Imports Coding4Fun.Phone.Controls
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Runtime.CompilerServices
Imports System.Diagnostics
Imports System.Globalization
Imports System.Windows.Threading
Imports System.Windows.Resources
Partial Public Class MainPage
    Inherits PhoneApplicationPage

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub InitializeComponent()
        If _initialized Then
            Return
        End If
        _initialized = True
        System.Windows.Application.LoadComponent(Me, New Uri(Global.Localization.ResourceVault.ReadEmbeddedString(20258), UriKind.Relative))
        LayoutRoot = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20332)), Grid)
        TitlePanel = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20356)), StackPanel)
        InitMessage = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20380)), Image)
        ApplicationTitle = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20406)), TextBlock)
        PivotMain = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20442)), Pivot)
        lblAgenda = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20464)), PivotItem)
        StackApp = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20486)), StackPanel)
        MainGrid = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20506)), Grid)
        Col1 = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20526)), ColumnDefinition)
        Col2 = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20538)), ColumnDefinition)
        StartLabel = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20550)), TextBlock)
        startDate = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20574)), TextBlock)
        EndLabel = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20596)), TextBlock)
        endDate = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20616)), TextBlock)
        Rectangle1 = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20634)), Rectangle)
        ListBox1 = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20658)), ListBox)
        lblToday = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20678)), PivotItem)
        StackToday = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20698)), StackPanel)
        MainGridToday = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20722)), Grid)
        Col1Today = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20752)), ColumnDefinition)
        Col2Today = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20774)), ColumnDefinition)
        StartDateToday = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20796)), TextBlock)
        EndDateToday = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20828)), TextBlock)
        Rectangle1Today = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20856)), Rectangle)
        ListBox1Today = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20890)), ListBox)
        lblTomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20920)), PivotItem)
        StackTomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20946)), StackPanel)
        MainGridTomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(20976)), Grid)
        Col1Tomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21012)), ColumnDefinition)
        Col2Tomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21040)), ColumnDefinition)
        StartDateTomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21068)), TextBlock)
        EndDateTomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21106)), TextBlock)
        rectangle1Tomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21140)), Rectangle)
        listBox1Tomorrow = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21180)), ListBox)
        lblWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21216)), PivotItem)
        stackWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21234)), StackPanel)
        mainGridWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21256)), Grid)
        col1Week = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21284)), ColumnDefinition)
        col2Week = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21304)), ColumnDefinition)
        startDateWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21324)), TextBlock)
        endDateWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21354)), TextBlock)
        rectangle1Week = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21380)), Rectangle)
        listBox1Week = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21412)), ListBox)
        lblNextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21440)), PivotItem)
        stackNextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21466)), StackPanel)
        mainGridNextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21496)), Grid)
        col1NextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21532)), ColumnDefinition)
        col2NextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21560)), ColumnDefinition)
        startDateNextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21588)), TextBlock)
        endDateNextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21626)), TextBlock)
        rectangle1NextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21660)), Rectangle)
        listBox1NextWeek = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21700)), ListBox)
        appBarButton3 = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21736)), ApplicationBarIconButton)
        mnuAbout = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21766)), ApplicationBarMenuItem)
        mnuSettings = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21786)), ApplicationBarMenuItem)
        mnuMonth = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21812)), ApplicationBarMenuItem)
        mnuTagesansicht = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21832)), ApplicationBarMenuItem)
        mnuWochenansicht = CType(Me.FindName(Global.Localization.ResourceVault.ReadEmbeddedString(21866)), ApplicationBarMenuItem)
    End Sub

    ''' <summary>
    ''' These tile tests match a pinned tile when its navigation URI contains a fixed text. A URI
    ''' that contains several of these texts matches more than one test.
    ''' </summary>
    Private Shared Function IsTileMatchOne(ByVal x As ShellTile) As Boolean
        ' NavigationUri.ToString gives the tile's URI as text, and String.Contains compares
        ' ordinally and case-sensitively, so the stored text must appear exactly. Each test is
        ' Shared, takes a ShellTile and returns a Boolean, so it fits a predicate over a sequence
        ' of tiles.
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(21902))
    End Function

    ''' <summary>
    ''' Adapts the timer's event signature to OnTimerTick, which takes no arguments.
    ''' </summary>
    Private Sub HandleTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        OnTimerTick()
    End Sub

    ''' <summary>
    ''' This is the same test as IsTileMatchOne with a different text. The seven tests differ only
    ''' in which string they read.
    ''' </summary>
    Private Shared Function IsTileMatchTwo(ByVal x As ShellTile) As Boolean
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(21952))
    End Function

    Private Shared Function IsTileMatchThree(ByVal x As ShellTile) As Boolean
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(22002))
    End Function

    Private Shared Function IsTileMatchFour(ByVal x As ShellTile) As Boolean
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(22062))
    End Function

    Private Shared Function IsTileMatchFive(ByVal x As ShellTile) As Boolean
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(22122))
    End Function

    Private Shared Function IsTileMatchSix(ByVal x As ShellTile) As Boolean
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(22182))
    End Function

    ''' <summary>
    ''' Each of these tests throws if a tile's NavigationUri is Nothing, because ToString is called
    ''' on it directly.
    ''' </summary>
    Private Shared Function IsTileMatchSeven(ByVal x As ShellTile) As Boolean
        Return x.NavigationUri.ToString().Contains(Global.Localization.ResourceVault.ReadEmbeddedString(22242))
    End Function
End Class
''' <summary>
''' Turns a phone contact into its picture for image bindings. It works one way only.
''' </summary>
Public Class ContactPictureConverter
    Implements IValueConverter
    ''' <summary>
    ''' The value must be a Contact or Nothing. Any other type makes the cast throw instead of
    ''' returning Nothing.
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' CType here is a reference cast, so Nothing passes through unchanged and reaches the
        ' check below.
        Dim contact As Microsoft.Phone.UserData.Contact = CType(value, Microsoft.Phone.UserData.Contact)
        ' A missing contact and a contact with no stored picture both return Nothing, so the image
        ' stays empty rather than failing.
        If (contact Is Nothing) Then Return Nothing
        ' The picture stream is closed once it is decoded.
        Using str As Stream = contact.GetPicture()
            ' Returning from inside Using still disposes the stream, but only after DecodeJpeg has
            ' read it.
            If (str IsNot Nothing) Then Return Microsoft.Phone.PictureDecoder.DecodeJpeg(str)
        End Using
        Return Nothing
    End Function
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Any binding that uses this converter has to be one-way, because writing back always
        ' throws.
        Throw New NotImplementedException
    End Function
End Class
