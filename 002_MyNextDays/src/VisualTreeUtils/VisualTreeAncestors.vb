' Walks up the visual tree from an element and collects its FrameworkElement ancestors, nearest
' first, leaving out the element itself.
Imports MyNextDays
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Media

Namespace Global.VisualTreeUtils
Friend Module VisualTreeAncestors
    Public Function GetAncestors(ByVal e As FrameworkElement) As IEnumerable(Of FrameworkElement)
        Dim parent As FrameworkElement, list As New List(Of FrameworkElement)
        parent = GetParentElement(e)

        While parent IsNot Nothing
            list.Add(parent)
            parent = GetParentElement(parent)
        End While

        Return list
    End Function

    Public Function GetParentElement(ByVal e As FrameworkElement) As FrameworkElement
        ' TryCast gives Nothing for a parent that is not a FrameworkElement, which ends the walk
        ' in GetAncestors.
        Return TryCast(VisualTreeHelper.GetParent(e), FrameworkElement)
    End Function
End Module
End Namespace
