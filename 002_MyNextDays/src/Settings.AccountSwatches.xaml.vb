' Builds the settings page's list of account colour swatches and records calendar on/off switches
' in shared MainPage state. generate_AccountRct clears the panel returned by AccColorPanel() and,
' when MainPage.AccountsFarbe is on, appends one vertical StackPanel per account for accounts 1
' through 10. Each StackPanel holds a 42x42 Rectangle filled with MainPage.AccountColor(n) above a
' TextBlock showing MainPage.AccountName(n). Every rectangle's Tap is routed to OnSwatchTapped.
' toggle_Button_Click copies a ToggleSwitch's state into MainPage.Kalender at the index parsed
' from the switch's Name. Both methods read and write MainPage's shared members directly, so what
' they show or store depends on what MainPage holds when they run.
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Tasks
Imports Microsoft.Phone.Scheduler
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.IO.IsolatedStorage
Imports Microsoft.Phone.Notification
Imports Microsoft.Phone.Marketplace
Imports Coding4Fun.Phone.Controls

Partial Public Class Settings
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Assigned only in the first account's block, from an embedded resource string. The later
    ''' blocks never touch it, so it changes only when at least one account is built. Otherwise it
    ''' keeps its previous value, which is Nothing on a fresh page.
    ''' </summary>
    Private _swatchName As String

    ''' <summary>
    ''' Rebuilds the whole swatch list on every call instead of updating it in place. Because the
    ''' panel is cleared first, repeated calls never stack duplicate entries. Each call creates new
    ''' rectangles, so handlers attach to fresh objects and not to ones from an earlier build.
    ''' </summary>
    Sub generate_AccountRct()
        ' This call sits outside every Try, so if AccColorPanel() does not return a Panel, the
        ' InvalidCastException leaves the method. The clear runs even when the colour option is
        ' off, so turning that option off empties the list.
        DirectCast(AccColorPanel(), Panel).Children.Clear()
        ' With the option on, accounts are added up to numAccounts, and the ten blocks below set
        ' the ceiling. For example, numAccounts = 3 passes the >0, >1 and >2 tests and builds
        ' accounts 1, 2 and 3. A value of 12 still builds only 1 through 10, and zero or a
        ' negative value builds nothing and leaves the panel empty.
        If (MainPage.AccountsFarbe = True) Then
            ' Each account sits in its own Try with an empty Catch. An exception while building
            ' one account, for example from reading AccountName or AccountColor at that index,
            ' drops only that account. The remaining blocks still run and may add later accounts.
            Try
                ' Indices are 1-based. Block k is guarded by numAccounts > k-1 and reads index k,
                ' so this first block needs at least one account and uses index 1.
                If (MainPage.numAccounts > 0) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    ' The StackPanel and its Rectangle each get a name read from the embedded
                    ' resource table. Every block uses its own resource numbers, so each account's
                    ' elements are named separately.
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44750)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        ' The name comes straight from MainPage at build time. If the name is
                        ' changed in MainPage later, the list shows the new name only after this
                        ' method runs again.
                        .Text = MainPage.AccountName(1)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    ' The rectangle has no left margin, while the text below it is indented 28
                    ' pixels. The swatch therefore sits at the left edge with the name offset
                    ' beneath it.
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        ' Fill takes the stored value for this account as it is. If that MainPage
                        ' entry is reassigned later, the swatch keeps the old value until the list
                        ' is rebuilt.
                        .Fill = MainPage.AccountColor(1)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(44768)
                    End With
                    Me._swatchName = Localization.ResourceVault.ReadEmbeddedString(44786)
                    ' OnSwatchTapped receives this rectangle as its sender. The rectangle's Name,
                    ' read from a resource number distinct to this block, is what sets one
                    ' account's swatch apart from another's.
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    ' The rectangle is added before the TextBlock. In the vertical stack this
                    ' places the swatch above the account name.
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    ' The StackPanel is attached to the page only as the block's last step. If
                    ' anything earlier in the block throws, no half-built entry for this account
                    ' appears on screen.
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                ' Same construction as the first block, but for account 2 and with its own
                ' resource names. _swatchName is not reassigned here or in any later block.
                If (MainPage.numAccounts > 1) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44802)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(2)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(2)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(44820)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If MainPage.numAccounts > 2 Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44838)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(3)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(3)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(44856)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If (MainPage.numAccounts > 3) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44874)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(4)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(4)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(44892)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If (MainPage.numAccounts > 4) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44910)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(5)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(5)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(44928)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If (MainPage.numAccounts > 5) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44946)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(6)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(6)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(44964)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If (MainPage.numAccounts > 6) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(44982)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(7)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(7)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(45000)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If (MainPage.numAccounts > 7) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(45018)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(8)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(8)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(45036)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                If (MainPage.numAccounts > 8) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(45054)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        .Text = MainPage.AccountName(9)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(9)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(45072)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
            Try
                ' Last block, covering account 10. Any accounts past the tenth are never shown,
                ' whatever numAccounts says.
                If (MainPage.numAccounts > 9) Then
                    Dim stackPan As New StackPanel
                    stackPan.Orientation = System.Windows.Controls.Orientation.Vertical
                    stackPan.Name = Localization.ResourceVault.ReadEmbeddedString(45090)
                    Dim textBlockName As New TextBlock
                    With textBlockName
                        ' Index 10 is read only when numAccounts is at least 10. If the name store
                        ' is shorter than that, the read throws, and the Catch drops just this
                        ' entry.
                        .Text = MainPage.AccountName(10)
                        .Margin = New Thickness(28, 24, 0, 0)
                        .FontSize = 40
                    End With
                    Dim rect As New Rectangle
                    With rect
                        .Height = 42
                        .Width = 42
                        .Margin = New Thickness(0, 28, 0, 0)
                        .Fill = MainPage.AccountColor(10)
                        .HorizontalAlignment = Windows.HorizontalAlignment.Left
                        .Name = Localization.ResourceVault.ReadEmbeddedString(45110)
                    End With
                    AddHandler rect.Tap, AddressOf Me.OnSwatchTapped
                    stackPan.Children.Add(rect)
                    stackPan.Children.Add(textBlockName)
                    DirectCast(AccColorPanel(), Panel).Children.Add(stackPan)
                End If
            Catch : End Try
        End If
    End Sub

    ''' <summary>
    ''' Handler shared by the calendar toggle switches. Each switch's Name carries the calendar
    ''' index as a number, which lets one handler serve every switch.
    ''' </summary>
    Sub toggle_Button_Click(sender As Object, e As EventArgs)
        ' The sender must be a ToggleSwitch. Any other control wired to this handler raises
        ' InvalidCastException, and nothing here catches it.
        Dim toggleButton As ToggleSwitch = DirectCast(sender, ToggleSwitch)
        ' The switch's Name is parsed as an integer. A Name that is not purely numeric raises
        ' FormatException before MainPage.Kalender is touched. The parsed index is kept in the
        ' page field _calendarIndex, so it still holds the last toggled index after the handler
        ' returns.
        Me._calendarIndex = (Integer.Parse(toggleButton.Name))
        ' IsChecked is a nullable Boolean. If it is Nothing, comparing it with False gives
        ' Nothing, which If treats as not true, so that state takes the Else branch and stores
        ' True. A checked switch stores True and an unchecked one stores False.
        If (toggleButton.IsChecked = False) Then
            MainPage.Kalender(Me._calendarIndex) = False
        Else
            MainPage.Kalender(Me._calendarIndex) = True
        End If
    End Sub

End Class
