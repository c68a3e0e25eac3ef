' Handles week navigation on the pivot page by reading and writing MainPage's shared DirektWeek
' and lastItem fields, which record the chosen week and the last visible pivot item.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media.Animation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports System.IO.IsolatedStorage
Imports System.Windows.Resources
Imports System.Xml.Schema
Imports Microsoft.VisualBasic


Partial Public Class PivotWeek
    Inherits PhoneApplicationPage


    Private Sub OnResetWeekClick(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        MainPage.DirektWeek = 0
    End Sub


    ''' <summary>
    ''' Maps the four week pivot items to indexes 0 to 3; any other item name leaves lastItem
    ''' unchanged.
    ''' </summary>
    Private Sub OnPivotSelectionChanged2(ByVal sender As System.Object, ByVal e As Microsoft.Phone.Controls.PivotItemEventArgs)
        Select Case CType(e.Item, FrameworkElement).Name
            Case "pWeek1"
                MainPage.lastItem = 0
            Case "pWeek2"
                MainPage.lastItem = 1
            Case "pWeek3"
                MainPage.lastItem = 2
            Case "pWeek4"
                MainPage.lastItem = 3
        End Select
    End Sub


    ''' <summary>
    ''' Only acts when DirektWeek is positive, then selects the item before it, wrapping within four
    ''' items: DirektWeek 5 gives 1 and selects 0, while 4 gives 0 and selects 3.
    ''' </summary>
    Private Sub OnPreviousTabClick(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If MainPage.DirektWeek > 0 Then
            Dim s As Integer = MainPage.DirektWeek Mod 4
            If s = 0 Then
                s = 3
            Else
                s -= 1
            End If
            WeekPivot.SelectedIndex = s
        End If
    End Sub
End Class
