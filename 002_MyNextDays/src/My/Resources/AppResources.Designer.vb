Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class AppResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(Localization.ResourceVault.ReadEmbeddedString(4570), GetType(AppResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property Agenda() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4620), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppRahmenFill() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4636), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppTitle() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4666), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNextMonth() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4686), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNextWeek() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4714), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnThisMonth() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4740), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnThisWeek() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4768), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BuyButton() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4794), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DayFontSize() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4816), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayDaysPerWeek() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4842), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property endDisplay() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4882), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property menuDayView() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4906), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MonthFontSize() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4932), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property radAlldayKachel() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4962), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property radBackNormal() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(4996), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property radBackNormalKachel() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5026), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property radMonatsKachel() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5068), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property radNormalKachel() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5102), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property radWochenKachel() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5136), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectDate() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5170), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartDayGraphisch() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5194), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property startDisplay() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5232), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMonth() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5260), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartWeek() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5284), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartWeekGraphisch() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5306), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strDisplay() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5346), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strFontsizeIncrease() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5370), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strFontsizeReduce() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5412), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strForward() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5450), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strGanztag() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5474), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strGoback() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5498), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strGoToDate() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5520), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strKacheln() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5546), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strNoAppointments() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5570), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strTapHere() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5608), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strThemeColor() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5632), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strTileColor() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5662), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strtoday() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5690), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property strUpdated() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5710), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWeek() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5734), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Today() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5754), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Trial() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5768), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TrialInformation() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5782), resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WeekView() As String
            Get
                Return ResourceManager.GetString(Localization.ResourceVault.ReadEmbeddedString(5818), resourceCulture)
            End Get
        End Property
    End Class
End Namespace
