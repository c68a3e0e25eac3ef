' Stand-in for the app's embedded string table, which is not part of this source: every read stops here.
Namespace Global.Localization
    Public Class ResourceVault
        ''' <summary>
        ''' Always throws: the hidden string with this number is neither decoded nor replaced.
        ''' </summary>
        Public Shared Function ReadEmbeddedString(ByVal id As Integer) As String
            Throw New NotSupportedException("The string table is not part of this source (string " & id & ").")
        End Function
    End Class
End Namespace
