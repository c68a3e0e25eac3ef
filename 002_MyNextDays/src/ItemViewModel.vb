' Holds three text lines for one list entry and reports each change through PropertyChanged, so a
' bound view can refresh. Each setter compares the new value with the stored one and, only when
' they differ, stores it and raises the event with the property's name as a string.
Imports System.ComponentModel

Public Class ItemViewModel
    Implements INotifyPropertyChanged

    #Region "Declarations"
    Private _lineOne As String
    Private _lineTwo As String
    Private _lineThree As String
    #End Region

    #Region "properties"
    Public Property LineOne As String
        Get
            Return Me._lineOne

        End Get
        Set(value As String)
            ' Equals is called on the incoming value, so it must not be Nothing. The first
            ' assignment always notifies: with _lineOne still Nothing, "A".Equals(Nothing) is
            ' False, while assigning "A" a second time is skipped.
            If Not value.Equals(Me._lineOne) Then
                Me._lineOne = value
                Me.NotifyPropertyChanged("LineOne")
            End If
        End Set
    End Property

    Public Property LineTwo As String
        Get
            Return Me._lineTwo

        End Get
        Set(value As String)
            If Not value.Equals(Me._lineTwo) Then
                Me._lineTwo = value
                Me.NotifyPropertyChanged("LineTwo")
            End If
        End Set
    End Property

    Public Property LineThree As String
        Get
            Return Me._lineThree

        End Get
        Set(value As String)
            If Not value.Equals(Me._lineThree) Then
                Me._lineThree = value
                Me.NotifyPropertyChanged("LineThree")
            End If
        End Set
    End Property
    #End Region

    #Region "INotifyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    #End Region
End Class
