''' <summary>
''' Holds a subject, start and end times, a TagNr string and a reference to a
''' Microsoft.Phone.UserData.Appointment, each behind a get/set property that reads and writes its
''' own private field with no checks, so nothing keeps EndTime after StartTime, any value may be
''' Nothing or repeated, and an unset DateTime reads back as the language default of midnight on 1
''' January of year 1.
''' </summary>
Public Class AppointmentCopy
    Private subjectBackingField As String
    Private startTimeBackingField As DateTime
    Private endTimeBackingField As DateTime
    Private tagNrBackingField As String
    Private apptBackingField As Microsoft.Phone.UserData.Appointment

    Public Property Appt() As Microsoft.Phone.UserData.Appointment
        Get
            Return Me.apptBackingField
        End Get
        Set(value As Microsoft.Phone.UserData.Appointment)
            Me.apptBackingField = Value
        End Set
    End Property

    Public Property TagNr() As String
        Get
            Return Me.tagNrBackingField
        End Get
        Set(value As String)
            Me.tagNrBackingField = Value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return Me.subjectBackingField
        End Get
        Set(value As String)
            Me.subjectBackingField = Value
        End Set
    End Property

    Public Property StartTime() As DateTime
        Get
            Return Me.startTimeBackingField
        End Get
        Set(value As DateTime)
            Me.startTimeBackingField = Value
        End Set
    End Property

    Public Property EndTime() As DateTime
        Get
            Return Me.endTimeBackingField
        End Get
        Set(value As DateTime)
            Me.endTimeBackingField = Value
        End Set
    End Property

End Class
