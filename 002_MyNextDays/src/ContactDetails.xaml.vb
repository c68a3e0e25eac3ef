' Shows the details of App.CurrentContact through data binding and tries to load the contact's
' picture into the Picture image.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports System.Windows.Media.Imaging

Partial Public Class ContactDetails
    Inherits PhoneApplicationPage

    ' Konstruktor
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)
        ' Bindings in the page's markup resolve against the current contact.
        Me.DataContext = App.CurrentContact

        ' Any failure in getting or decoding the picture is swallowed. Picture.Source is only set
        ' after SetSource succeeds, so a failure leaves the image unchanged while the bound
        ' details still show.
        Try
            Dim ScreenImage = New BitmapImage()
            ' The picture stream is closed once the image has read it.
            Using pictureStream As System.IO.Stream = App.CurrentContact.GetPicture
                ScreenImage.SetSource(pictureStream)
            End Using
            Picture.Source = ScreenImage
        Catch ex As Exception
        End Try

    End Sub


End Class
