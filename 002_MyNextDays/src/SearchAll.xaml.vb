' Finds appointments in MainPage.myList in two ways: by picking one suggestion in the autocomplete
' box, or by typing subject and location terms and pressing the application-bar button. Both ways
' store the chosen appointment in MainPage.ListApp and then open the details page. The shared
' field result carries a picked suggestion from the selection handler to the lost-focus handler,
' which parses the entry and navigates. Typed-search hits become list items tagged with their
' appointment, and they are cleared whenever either search term changes.
Imports System
Imports System.Globalization
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Scheduler
Imports Microsoft.Phone.Shell
Imports Microsoft.Devices
Imports Microsoft.Phone.UserData

Partial Public Class Page3
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Holds the last picked suggestion until acBox_LostFocus takes it. Being Shared, it outlives
    ''' any one instance of the page.
    ''' </summary>
    Public Shared result As Object
    ''' <summary>
    ''' Localized caption for the search button, set by the Select Case before the button is built.
    ''' </summary>
    Dim Submit As String
    Dim AppName As String
    Dim firstLoad As Boolean = False

    Public Sub New()

        InitializeComponent()

        ' Suggestions come from MainPage.Termine. acBox_LostFocus expects each entry to end in
        ' " ( n)", n being its position in MainPage.myList.
        acBox.ItemsSource = MainPage.Termine

        ' Labels follow MainPage.Kultur, and any culture other than the four listed gets the
        ' English texts.
        Select Case MainPage.Kultur
            Case "de-DE"
                PageTitle.Text = "Suche"
                lblSearchOne.Text = "Betreff: "
                lblSearchTwo.Text = "Ort: "
                Submit = "Alle suchen"
            Case "nl-NL"
                PageTitle.Text = "Zoeken"
                lblSearchOne.Text = "Onderwerp: "
                lblSearchTwo.Text = "Locatie: "
                Submit = "Zoek alle"
            Case "fr-FR"
                PageTitle.Text = "Rechercher"
                lblSearchOne.Text = "Objet: "
                lblSearchTwo.Text = "Emplacement: "
                Submit = "Chercher tout"
            Case "es-ES"
                PageTitle.Text = "Búsqueda"
                lblSearchOne.Text = "Asunto: "
                lblSearchTwo.Text = "Ubicación: "
                Submit = "Buscar todo"
            Case Else
                PageTitle.Text = "Search"
                lblSearchOne.Text = "Subject: "
                lblSearchTwo.Text = "Location: "
                Submit = "Search all"
        End Select

        ' The button is built in code so it can take the localized caption. Its Click handler is
        ' attached here because the method has no Handles clause.
        Dim button As New ApplicationBarIconButton(New Uri("/Images/check-apply.png", UriKind.Relative))
        button.Text = Submit
        ApplicationBar.Buttons.Add(button)
        AddHandler button.Click, AddressOf ApplicationBarOkButton_Click

    End Sub

    ''' <summary>
    ''' Only records the pick; acBox_LostFocus later reads result and does the navigation.
    ''' </summary>
    Private Sub AutocompleteBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Dim box As AutoCompleteBox = DirectCast(sender, AutoCompleteBox)
        result = box.SelectedItem

    End Sub
    
    Private Sub acBox_DropDownClosed(sender As Object, e As RoutedPropertyChangedEventArgs(Of Boolean)) Handles acBox.DropDownClosed

    End Sub
    
    ''' <summary>
    ''' Emptying the text on focus starts each query fresh instead of filtering on the previous
    ''' entry.
    ''' </summary>
    Private Sub acBox_GotFocus(sender As Object, e As RoutedEventArgs) Handles acBox.GotFocus

        acBox.Text = Nothing

    End Sub

    Private Sub acBox_LostFocus(sender As Object, e As RoutedEventArgs) Handles acBox.LostFocus

        Dim val As Integer = 0
        ' result is Shared, so it is cleared once taken; a suggestion picked on an earlier visit
        ' to this page does not trigger this lookup again.
        If Not String.IsNullOrEmpty(result) Then
            MainPage.Suchterm = result.ToString
            result = Nothing
            ' An entry reads "Subject, date ( n)": the number stands between " ( " and ")", and
            ' the subject ends before the ", " of the date.
            Dim lastIndex As Integer = MainPage.Suchterm.LastIndexOf(" ( ")
            ' Example: for "Dentist, Mon ( 7)" (length 17), " ( " starts at 12, so Substring(15,
            ' 17-12-4=1) gives "7". The next line searches backwards from 12, finds ", " at 7 and
            ' keeps "Dentist".
            val = CInt(MainPage.Suchterm.Substring(lastIndex + 3, MainPage.Suchterm.Length - lastIndex - 4))
            MainPage.Suchterm = MainPage.Suchterm.Substring(0, MainPage.Suchterm.LastIndexOf(", ", lastIndex))
            ' The list index is n minus one. A number beyond myList makes the indexer throw, and
            ' the Catch then leaves the user on this page.
            Try
                MainPage.mySelectedItemIndex = val - 1
                MainPage.ListApp = MainPage.myList(val - 1) 'selection
                NavigationService.Navigate(New Uri("/AppointmentDetails.xaml", UriKind.Relative))
            Catch
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Runs on every visit, resetting the box. Contains mode offers an entry when the typed text
    ''' appears anywhere in it, once at least two characters are typed.
    ''' </summary>
    Protected Overrides Sub OnNavigatedTo(e As NavigationEventArgs)

        MyBase.OnNavigatedTo(e)

        acBox.Text = String.Empty
        acBox.FilterMode = AutoCompleteFilterMode.Contains
        acBox.MinimumPrefixLength = 2
        acBox.BorderThickness = New Thickness(1)
        acBox.VerticalContentAlignment = VerticalAlignment.Bottom
        acBox.Focus()

    End Sub

    ''' <summary>
    ''' Goes back only when the navigation history has a page to return to.
    ''' </summary>
    Private Sub ApplicationBarBackButton_Click(sender As Object, e As EventArgs)

        If NavigationService.CanGoBack Then
            NavigationService.GoBack()
        End If

    End Sub

    Private Sub ApplicationBarOkButton_Click(sender As Object, e As EventArgs)

        Dim Subject As String = String.Empty
        Dim Location As String = String.Empty

        ' Old hits are cleared before anything else, so even a search that returns early leaves an
        ' empty list.
        Me.ListBox1.Items.Clear()
        Me.ListBox1.Focus()

        If Not String.Equals(TextBoxSearch1.Text, String.Empty) Then
            Subject = TextBoxSearch1.Text
        End If

        If Not String.Equals(TextBoxSearch2.Text, String.Empty) Then
            Location = TextBoxSearch2.Text
        End If

        ' A location typed alone is searched as the subject, so the single-term branch below
        ' handles it. When both terms are empty, nothing is searched.
        If Subject = String.Empty AndAlso Location <> String.Empty Then
            Subject = Location
            Location = String.Empty
        End If

        If Subject = String.Empty And Location = String.Empty Then
            Return
        End If

        ' Subject and details of each appointment are joined and searched case-insensitively under
        ' the current culture. With two terms, both must appear in that joined text. For example,
        ' subject "Team meeting" and details "Room 4" match both "meet" and "room 4". Appointments
        ' without a subject are skipped.
        For Each item In MainPage.myList

            If Not item.Subject Is Nothing Then
                Try
                    Dim tempString As String
                    If item.Details = Nothing Then
                        tempString = item.Subject
                    Else
                        tempString = item.Subject & item.Details
                    End If

                    If tempString.IndexOf(Subject, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        ' When both terms match, the title uses the accent brush. When there is
                        ' one term, the title uses the subtle brush further down.
                        If Not String.Equals(Location, String.Empty) Then
                            If tempString.IndexOf(Location, StringComparison.CurrentCultureIgnoreCase) >= 0 Then

                                Dim boxItem As New ListBoxItem
                                Dim spanel As New StackPanel
                                Dim titel As New TextBlock With {
                                    .Text = item.Subject,
                                    .TextWrapping = TextWrapping.Wrap,
                                    .Foreground = CType(Application.Current.Resources("PhoneAccentBrush"), Brush),
                                    .FontSize = Application.Current.Resources("PhoneFontSizeLarge"),
                                    .FontFamily = Application.Current.Resources("PhoneFontFamilySemiBold"),
                                    .LineHeight = 30
                                    }
                                ' Only the start time is shown, in the current culture's short
                                ' time pattern "t", indented 30 pixels under the title.
                                Dim time As New TextBlock With {
                                    .Text = item.StartTime.ToString("t", CultureInfo.CurrentCulture),
                                    .TextWrapping = TextWrapping.Wrap,
                                    .Style = CType(Application.Current.Resources("PhoneTextSubtleStyle"), Style)
                                    }
                                time.Margin = New Thickness(30, 0, 0, 0)

                                spanel.Children.Add(titel)
                                spanel.Children.Add(time)
                                boxItem.Content = spanel

                                ' The Tag keeps the appointment itself, so
                                ' ListBox1_SelectionChanged can pass it on without searching
                                ' myList again.
                                boxItem.Tag = item

                                Me.ListBox1.Items.Add(boxItem)

                            End If
                        Else
                            Dim boxItem As New ListBoxItem
                            Dim spanel As New StackPanel
                            Dim titel As New TextBlock With {
                                .Text = item.Subject,
                                .TextWrapping = TextWrapping.Wrap,
                                .Foreground = CType(Application.Current.Resources("PhoneSubtleBrush"), Brush),
                                .FontSize = Application.Current.Resources("PhoneFontSizeLarge"),
                                .FontFamily = Application.Current.Resources("PhoneFontFamilySemiBold"),
                                .LineHeight = 30
                            }
                            Dim time As New TextBlock With {
                                .Text = item.StartTime.ToString("t", CultureInfo.CurrentCulture),
                                .TextWrapping = TextWrapping.Wrap,
                                .Style = CType(Application.Current.Resources("PhoneTextSubtleStyle"), Style)
                            }
                            time.Margin = New Thickness(30, 0, 0, 0)

                            spanel.Children.Add(titel)
                            spanel.Children.Add(time)
                            boxItem.Content = spanel

                            boxItem.Tag = item

                            Me.ListBox1.Items.Add(boxItem)

                        End If

                    End If

                Catch ex As Exception
                End Try
            End If
            Try
            Catch
            End Try
        Next

    End Sub

    ''' <summary>
    ''' The index is set to -1 because a position in the filtered results does not match a position
    ''' in myList. SelectedItem becomes Nothing when Items.Clear removes the selected entry, and the
    ''' handler then returns early.
    ''' </summary>
    Private Sub ListBox1_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ListBox1.SelectionChanged

        MainPage.mySelectedItemIndex = -1

        Dim senderList As ListBox = TryCast(sender, ListBox)

        If senderList.SelectedItem Is Nothing Then Return

        Dim sendItem As ListBoxItem = DirectCast(senderList.SelectedItem, ListBoxItem)

        Dim selectedApp As Appointment = DirectCast(sendItem.Tag, Appointment)

        MainPage.ListApp = selectedApp
        MainPage.mySelectedItemIndex = -1
        NavigationService.Navigate(New Uri("/AppointmentDetails.xaml", UriKind.Relative))

    End Sub

    ''' <summary>
    ''' Any edit to a term clears the old hits until the button is pressed again;
    ''' TextBoxSearch2_TextChanged does the same for the location.
    ''' </summary>
    Private Sub TextBoxSearch1_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles TextBoxSearch1.TextChanged

        Me.ListBox1.Items.Clear()

    End Sub

    Private Sub TextBoxSearch2_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles TextBoxSearch2.TextChanged

        Me.ListBox1.Items.Clear()

    End Sub

End Class
