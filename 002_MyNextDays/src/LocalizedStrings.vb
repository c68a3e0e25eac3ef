''' <summary>
''' Provides access to string resources.
''' </summary>
Public Class LocalizedStrings
    ''' <summary>
    ''' Shared, so every LocalizedStrings instance returns the same resources object.
    ''' </summary>
    Private Shared m_localizedResources As New My.Resources.AppResources()

    Public ReadOnly Property Localizedresources() As My.Resources.AppResources
        Get
            Return m_localizedResources
        End Get
    End Property
End Class
