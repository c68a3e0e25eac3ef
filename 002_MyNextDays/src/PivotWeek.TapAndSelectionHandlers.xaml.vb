' Event handlers for the week pivot page, kept in one part of the partial PivotWeek class. Four
' gesture handlers react to taps by calling a layout toggle with no sender or event arguments.
' Twenty-eight selection handlers share one body. Each resets MainPage.mySelectedItemIndex to -1,
' takes the selected ListBoxItem, reads the Microsoft.Phone.UserData.Appointment held in its Tag,
' stores it in MainPage.ListApp and then navigates to a relative Uri. They differ only in the id
' passed to Localization.ResourceVault.ReadEmbeddedString for that Uri text, and the appointment
' travels through the Shared field rather than the Uri, set before Navigate is called.
Imports System.Windows.Controls
Imports Microsoft.Phone.Controls


Partial Public Class PivotWeek
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Forwards the tap to ToggleContentRowLayout with Nothing for both arguments, so that method
    ''' has to work without a sender or event data; the gesture details in e are ignored.
    ''' </summary>
    Private Sub OnToolbarTap01(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
        ToggleContentRowLayout(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Handles SelectionChanged for an appointment list. Every item in the list is expected to be a
    ''' ListBoxItem whose Tag holds an Appointment; an item of any other type makes the CType calls
    ''' below throw InvalidCastException.
    ''' </summary>
    Private Sub OpenAppointmentFromList01(sender As Object, e As SelectionChangedEventArgs)
        ' The reset comes before the selection check, so even an event raised by clearing the
        ' selection leaves MainPage.mySelectedItemIndex at -1.
        MainPage.mySelectedItemIndex = -1
        ' The list is taken from sender rather than a named control, so the same body works for
        ' whichever ListBox raised the event.
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        ' SelectionChanged also fires when the selection becomes empty, for example when
        ' SelectedIndex is set to -1 or the selected item is removed; without this return, CType
        ' would yield Nothing and reading its Tag would throw NullReferenceException.
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        ' Tag is typed Object, so the appointment is recovered by a cast; a Tag holding Nothing
        ' gives Nothing here, and that Nothing is what ends up in MainPage.ListApp.
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        ' The appointment is handed over through a Shared field of MainPage, replacing whatever an
        ' earlier selection stored there.
        MainPage.ListApp = myapp
        ' The target text comes from ReadEmbeddedString with id 36590 and is parsed as relative,
        ' so that text must be a relative Uri or the Uri constructor throws UriFormatException.
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36590), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Same steps as OpenAppointmentFromList01; only the resource id, 36642, differs, so any change
    ''' to the hand-over logic has to be repeated in every one of these handlers.
    ''' </summary>
    Private Sub OpenAppointmentFromList02(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36642), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' The guard, both casts and the write to MainPage.ListApp behave exactly as in the first
    ''' handler; 36694 selects the destination text.
    ''' </summary>
    Private Sub OpenAppointmentFromList03(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36694), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Selection handler whose destination text comes from resource 36746; the appointment is
    ''' stored before navigation starts.
    ''' </summary>
    Private Sub OpenAppointmentFromList04(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36746), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Uses resource id 36798 for its relative Uri; an empty selection returns early after the
    ''' index reset.
    ''' </summary>
    Private Sub OpenAppointmentFromList05(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36798), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Reads SelectedItem instead of e.AddedItems, which for a single-selection list is the item
    ''' just picked; destination text comes from id 36850.
    ''' </summary>
    Private Sub OpenAppointmentFromList06(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36850), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Resource id 36902 supplies the navigation target; the Tag of the picked item must hold an
    ''' Appointment.
    ''' </summary>
    Private Sub OpenAppointmentFromList07(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36902), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Stores the picked appointment in MainPage.ListApp, then navigates using the text of resource
    ''' 36954.
    ''' </summary>
    Private Sub OpenAppointmentFromList08(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(36954), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Forwards the tap to ToggleMainRowLayout with Nothing for sender and arguments, so the toggle
    ''' cannot rely on either.
    ''' </summary>
    Private Sub OnToolbarTap02(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
        ToggleMainRowLayout(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same body as the other list handlers; 37006 is the id of its destination text.
    ''' </summary>
    Private Sub OpenAppointmentFromList09(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37006), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Destination text comes from resource 37058; MainPage.mySelectedItemIndex is reset to -1 on
    ''' every call, whether or not anything is selected.
    ''' </summary>
    Private Sub OpenAppointmentFromList10(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37058), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Uses id 37110 for the relative Uri; an item whose type is not ListBoxItem makes the first
    ''' CType throw.
    ''' </summary>
    Private Sub OpenAppointmentFromList11(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37110), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Navigates with the text of resource 37162 once the picked appointment is stored.
    ''' </summary>
    Private Sub OpenAppointmentFromList12(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37162), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Resource 37214 supplies the target; like every handler here it writes the Shared
    ''' MainPage.ListApp, so the last selection handled wins.
    ''' </summary>
    Private Sub OpenAppointmentFromList13(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37214), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Destination text comes from id 37266; the early return covers the event raised when the
    ''' selection is cleared.
    ''' </summary>
    Private Sub OpenAppointmentFromList14(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37266), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Forwards the tap to ToggleListRowLayout, passing Nothing for both parameters.
    ''' </summary>
    Private Sub OnToolbarTap03(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
        ToggleListRowLayout(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same steps as the first list handler, with 37318 as the resource id for the relative Uri.
    ''' </summary>
    Private Sub OpenAppointmentFromList15(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37318), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Uses resource 37370 for its destination; the Appointment is read from the Tag of the picked
    ''' ListBoxItem.
    ''' </summary>
    Private Sub OpenAppointmentFromList16(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37370), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Navigation target text comes from id 37422 and must form a relative Uri.
    ''' </summary>
    Private Sub OpenAppointmentFromList17(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37422), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Resource 37474 gives the destination; the appointment is stored in MainPage.ListApp before
    ''' Navigate runs.
    ''' </summary>
    Private Sub OpenAppointmentFromList18(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37474), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Destination text comes from id 37526; an empty selection stops after the index reset.
    ''' </summary>
    Private Sub OpenAppointmentFromList19(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37526), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Uses resource id 37578 for its relative Uri.
    ''' </summary>
    Private Sub OpenAppointmentFromList20(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37578), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Destination text comes from resource 37630; the body matches the other list handlers line
    ''' for line.
    ''' </summary>
    Private Sub OpenAppointmentFromList21(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37630), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Forwards the tap to ToggleTitleRowLayout with Nothing for sender and event arguments.
    ''' </summary>
    Private Sub OnToolbarTap04(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)
        ToggleTitleRowLayout(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Uses id 37682 for its destination; the same item shape, a ListBoxItem with an Appointment in
    ''' Tag, is required.
    ''' </summary>
    Private Sub OpenAppointmentFromList22(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37682), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Resource 37734 supplies the relative Uri text.
    ''' </summary>
    Private Sub OpenAppointmentFromList23(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37734), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Destination text comes from id 37786; the index reset happens before anything else.
    ''' </summary>
    Private Sub OpenAppointmentFromList24(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37786), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Uses resource 37838 to build the navigation target.
    ''' </summary>
    Private Sub OpenAppointmentFromList25(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37838), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Resource id 37890 gives the destination text for this list.
    ''' </summary>
    Private Sub OpenAppointmentFromList26(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37890), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Destination comes from id 37942; the appointment hand-over is the same as in the other
    ''' handlers.
    ''' </summary>
    Private Sub OpenAppointmentFromList27(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37942), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Last list handler; its destination text comes from resource 37994, and like the others it
    ''' stores the appointment in MainPage.ListApp before navigating.
    ''' </summary>
    Private Sub OpenAppointmentFromList28(sender As Object, e As SelectionChangedEventArgs)
        MainPage.mySelectedItemIndex = -1
        Dim myListBox As ListBox = TryCast(sender, ListBox)
        If myListBox.SelectedItem Is Nothing Then
            Return
        End If
        Dim SelectedListBoxItem As ListBoxItem = CType(myListBox.SelectedItem, ListBoxItem)
        Dim myapp = CType(SelectedListBoxItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = myapp
        NavigationService.Navigate(New Uri(Localization.ResourceVault.ReadEmbeddedString(37994), UriKind.Relative))
    End Sub

End Class
