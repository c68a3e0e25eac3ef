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
        Me.DataContext = App.CurrentContact

        ' Any failure loading the photo is ignored, so the bound details still show and the image
        ' keeps its previous source.
        Try
            Dim ScreenImage = New BitmapImage()
            ScreenImage.SetSource(App.CurrentContact.GetPicture)
            Picture.Source = ScreenImage
        Catch ex As Exception
        End Try

    End Sub


End Class
