''' <summary>
''' An appointment's text on the day and week timelines (Page1, Page5). Being a content control,
''' it takes the content alignments, font size, foreground, size, margin and Tap that the pages set.
''' </summary>
Public Class DynamicTextBlock
    Inherits System.Windows.Controls.ContentControl

    Private ReadOnly shownText As New System.Windows.Controls.TextBlock

    Public Sub New()
        Content = shownText
    End Sub

    Public Property Text() As String
        Get
            Return shownText.Text
        End Get
        Set(value As String)
            shownText.Text = value
        End Set
    End Property

    Public Property TextWrapping() As System.Windows.TextWrapping
        Get
            Return shownText.TextWrapping
        End Get
        Set(value As System.Windows.TextWrapping)
            shownText.TextWrapping = value
        End Set
    End Property
End Class
