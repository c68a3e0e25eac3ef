' Stores four string values as dependency properties on a DependencyObject, so the property system
' holds each value. Each CLR wrapper only forwards to GetValue or SetValue with its registered
' key.
Imports System.Windows

Public Class MultiLineItem
    Inherits DependencyObject

    ' Using a DependencyProperty as the backing store for Line1.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly Line1Property As DependencyProperty = _
        DependencyProperty.Register("Line1", GetType(String), GetType(MultiLineItem), Nothing)


    Public Property Line1() As String
        Get
            ' GetValue returns Object, and the implicit narrowing to String depends on Option
            ' Strict being off; with Nothing as metadata, an unset value reads back as Nothing.
            Return GetValue(Line1Property)
        End Get
        Set(ByVal value As String)
            ' Bindings and direct SetValue calls on Line1Property bypass this setter, so logic
            ' added here would not run for them.
            SetValue(Line1Property, value)
        End Set
    End Property

    ' Line2 DependencyProperty
    Public Shared ReadOnly Line2Property As DependencyProperty = _
        DependencyProperty.Register("Line2", GetType(String), GetType(MultiLineItem), Nothing)

    Public Property Line2() As String
        Get
            Return GetValue(Line2Property)
        End Get
        Set(ByVal value As String)
            SetValue(Line2Property, value)
        End Set
    End Property

    ' Line3 DependencyProperty
    Public Shared ReadOnly Line3Property As DependencyProperty = _
        DependencyProperty.Register("Line3", GetType(String), GetType(MultiLineItem), Nothing)

    Public Property Line3() As String
        Get
            Return GetValue(Line3Property)
        End Get
        Set(ByVal value As String)
            SetValue(Line3Property, value)
        End Set
    End Property

    ' Bild DependencyProperty
    Public Shared ReadOnly BildProperty As DependencyProperty = _
        DependencyProperty.Register("Bild", GetType(String), GetType(MultiLineItem), Nothing)

    ''' <summary>
    ''' Registered like the Line properties, with no default value and no change callback.
    ''' </summary>
    Public Property Bild() As String
        Get
            Return GetValue(BildProperty)
        End Get
        Set(ByVal value As String)
            SetValue(BildProperty, value)
        End Set
    End Property
End Class
