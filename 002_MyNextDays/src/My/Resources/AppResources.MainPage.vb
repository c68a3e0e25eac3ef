Namespace My.Resources

    ' The strings that the agenda lists of MainPage read by name, from the same resources as the
    ' other members of this class.
    Partial Public Class AppResources

        Public Shared ReadOnly Property sBis() As String
            Get
                Return ResourceManager.GetString("sBis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property sGanztägig() As String
            Get
                Return ResourceManager.GetString("sGanztägig", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property sPrivat() As String
            Get
                Return ResourceManager.GetString("sPrivat", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property sTageslänge() As String
            Get
                Return ResourceManager.GetString("sTageslänge", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
