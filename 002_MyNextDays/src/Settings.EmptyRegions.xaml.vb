Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Tasks
Imports System.IO.IsolatedStorage
Imports System.Windows.Resources
Imports Microsoft.Phone.Scheduler


Partial Public Class Settings
    Inherits PhoneApplicationPage

#Region "Radio Buttons"
#End Region

#Region "Pivot items"
#End Region

#Region "Grids"
#End Region

#Region "Start/end TextBlocks"
#End Region

#Region "Start/end TextBoxes"
#End Region

#Region "Days and font size TextBlocks"
#End Region

#Region "Days and font size TextBoxes"
#End Region

#Region "Toggles"
#End Region

End Class
