Partial Public Class App
    Inherits System.Windows.Application

    Private _contentLoaded As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        System.Windows.Application.LoadComponent(Me,New System.Uri("/MyNextDays;component/App.xaml",System.UriKind.Relative))
    End Sub
End Class
