' Builds a fixed table of named colors, once per process, for use with WPF. Two parallel shared
' arrays, one of names and one of packed ARGB values, are merged in the shared constructor into
' ColorPresenter instances. Each instance carries the Color, its original name, a spaced display
' name and a ready-made brush. Callers read the finished table through the shared Colors property.
' All setters are protected, so outside code can only read the entries.
Imports System.Windows.Media
Imports System.Text

''' <summary>
''' Each instance wraps one entry of the shared color table. The public parameterless constructor
''' leaves all four properties at their defaults, because only this class or a derived one can set
''' them.
''' </summary>
Public Class ColorPresenter
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Must stay index-aligned with lValues. Entry i here names the packed value at entry i there,
    ''' and the shared constructor pairs them by position only.
    ''' </summary>
    Private Shared lNames() As String = {
    "AntiqueWhite",
    "Aquamarine",
    "Black",
    "BlanchedAlmond",
    "Blue",
    "BlueViolet",
    "Brown",
    "BurlyWood",
    "CadetBlue",
    "Chartreuse",
    "Chocolate",
    "Coral",
    "CornflowerBlue",
    "Cornsilk",
    "Crimson",
    "Cyan",
    "DarkBlue",
    "DarkCyan",
    "DarkGoldenrod",
    "DarkGray",
    "DarkGreen",
    "DarkKhaki",
    "DarkMagenta",
    "DarkOliveGreen",
    "DarkOrange",
    "DarkOrchid",
    "DarkRed",
    "DarkSalmon",
    "DarkSeaGreen",
    "DarkSlateBlue",
    "DarkSlateGray",
    "DarkTurquoise",
    "DarkViolet",
    "DeepPink",
    "DeepSkyBlue",
    "DimGray",
    "DodgerBlue",
    "Firebrick",
    "FloralWhite",
    "ForestGreen",
    "Fuchsia",
    "Gainsboro",
    "GhostWhite",
    "Gold",
    "Goldenrod",
    "Gray",
    "Green",
    "GreenYellow",
    "Honeydew",
    "HotPink",
    "IndianRed",
    "Indigo",
    "Ivory",
    "Khaki",
    "Lavender",
    "LavenderBlush",
    "LawnGreen",
    "LemonChiffon",
    "LightBlue",
    "LightCoral",
    "LightCyan",
    "LightGoldenrodYellow",
    "LightGray",
    "LightGreen",
    "LightPink",
    "LightSalmon",
    "LightSeaGreen",
    "LightSkyBlue",
    "LightSlateGray",
    "LightSteelBlue",
    "LightYellow",
    "Lime",
    "LimeGreen",
    "Linen",
    "Magenta",
    "Maroon",
    "MediumAquamarine",
    "MediumBlue",
    "MediumOrchid",
    "MediumPurple",
    "MediumSeaGreen",
    "MediumSlateBlue",
    "MediumSpringGreen",
    "MediumTurquoise",
    "MediumVioletRed",
    "MidnightBlue",
    "MintCream",
    "MistyRose",
    "Moccasin",
    "NavajoWhite",
    "Navy",
    "OldLace",
    "Olive",
    "OliveDrab",
    "Orange",
    "OrangeRed",
    "Orchid",
    "PaleGoldenrod",
    "PaleGreen",
    "PaleTurquoise",
    "PaleVioletRed",
    "PapayaWhip",
    "PeachPuff",
    "Peru",
    "Pink",
    "Plum",
    "PowderBlue",
    "Purple",
    "Red",
    "RosyBrown",
    "RoyalBlue",
    "SaddleBrown",
    "Salmon",
    "SandyBrown",
    "SeaGreen",
    "SeaShell",
    "Sienna",
    "Silver",
    "SkyBlue",
    "SlateBlue",
    "SlateGray",
    "SpringGreen",
    "SteelBlue",
    "Tan",
    "Teal",
    "Tomato",
    "Turquoise",
    "Violet",
    "Yellow",
    "YellowGreen"}

    ''' <summary>
    ''' Each value packs alpha, red, green and blue as one byte each, from the highest byte down.
    ''' The shared constructor loops over this array's length and indexes lNames with the same
    ''' counter, so this array must not be longer than lNames.
    ''' </summary>
    Private Shared lValues() As UInt32 = {
    &HFFFAEBD7UI,
    &HFF7FFFD4UI,
    &HFF000000UI,
    &HFFFFEBCDUI,
    &HFF0000FFUI,
    &HFF8A2BE2UI,
    &HFFA52A2AUI,
    &HFFDEB887UI,
    &HFF5F9EA0UI,
    &HFF7FFF00UI,
    &HFFD2691EUI,
    &HFFFF7F50UI,
    &HFF6495EDUI,
    &HFFFFF8DCUI,
    &HFFDC143CUI,
    &HFF00FFFFUI,
    &HFF00008BUI,
    &HFF008B8BUI,
    &HFFB8860BUI,
    &HFFA9A9A9UI,
    &HFF006400UI,
    &HFFBDB76BUI,
    &HFF8B008BUI,
    &HFF556B2FUI,
    &HFFFF8C00UI,
    &HFF9932CCUI,
    &HFF8B0000UI,
    &HFFE9967AUI,
    &HFF8FBC8FUI,
    &HFF483D8BUI,
    &HFF2F4F4FUI,
    &HFF00CED1UI,
    &HFF9400D3UI,
    &HFFFF1493UI,
    &HFF00BFFFUI,
    &HFF696969UI,
    &HFF1E90FFUI,
    &HFFB22222UI,
    &HFFFFFAF0UI,
    &HFF228B22UI,
    &HFFFF00FFUI,
    &HFFDCDCDCUI,
    &HFFF8F8FFUI,
    &HFFFFD700UI,
    &HFFDAA520UI,
    &HFF808080UI,
    &HFF008000UI,
    &HFFADFF2FUI,
    &HFFF0FFF0UI,
    &HFFFF69B4UI,
    &HFFCD5C5CUI,
    &HFF4B0082UI,
    &HFFFFFFF0UI,
    &HFFF0E68CUI,
    &HFFE6E6FAUI,
    &HFFFFF0F5UI,
    &HFF7CFC00UI,
    &HFFFFFACDUI,
    &HFFADD8E6UI,
    &HFFF08080UI,
    &HFFE0FFFFUI,
    &HFFFAFAD2UI,
    &HFFD3D3D3UI,
    &HFF90EE90UI,
    &HFFFFB6C1UI,
    &HFFFFA07AUI,
    &HFF20B2AAUI,
    &HFF87CEFAUI,
    &HFF778899UI,
    &HFFB0C4DEUI,
    &HFFFFFFE0UI,
    &HFF00FF00UI,
    &HFF32CD32UI,
    &HFFFAF0E6UI,
    &HFFFF00FFUI,
    &HFF800000UI,
    &HFF66CDAAUI,
    &HFF0000CDUI,
    &HFFBA55D3UI,
    &HFF9370DBUI,
    &HFF3CB371UI,
    &HFF7B68EEUI,
    &HFF00FA9AUI,
    &HFF48D1CCUI,
    &HFFC71585UI,
    &HFF191970UI,
    &HFFF5FFFAUI,
    &HFFFFE4E1UI,
    &HFFFFE4B5UI,
    &HFFFFDEADUI,
    &HFF000080UI,
    &HFFFDF5E6UI,
    &HFF808000UI,
    &HFF6B8E23UI,
    &HFFFFA500UI,
    &HFFFF4500UI,
    &HFFDA70D6UI,
    &HFFEEE8AAUI,
    &HFF98FB98UI,
    &HFFAFEEEEUI,
    &HFFDB7093UI,
    &HFFFFEFD5UI,
    &HFFFFDAB9UI,
    &HFFCD853FUI,
    &HFFFFC0CBUI,
    &HFFDDA0DDUI,
    &HFFB0E0E6UI,
    &HFF800080UI,
    &HFFFF0000UI,
    &HFFBC8F8FUI,
    &HFF4169E1UI,
    &HFF8B4513UI,
    &HFFFA8072UI,
    &HFFF4A460UI,
    &HFF2E8B57UI,
    &HFFFFF5EEUI,
    &HFFA0522DUI,
    &HFFC0C0C0UI,
    &HFF87CEEBUI,
    &HFF6A5ACDUI,
    &HFF708090UI,
    &HFF00FF7FUI,
    &HFF4682B4UI,
    &HFFD2B48CUI,
    &HFF008080UI,
    &HFFFF6347UI,
    &HFF40E0D0UI,
    &HFFEE82EEUI,
    &HFFFFFF00UI,
    &HFF9ACD32UI}

    ''' <summary>
    ''' Shared field initializers run before this body, so both arrays are already filled when the
    ''' loop reads them.
    ''' </summary>
    Shared Sub New()
        ReDim Colors(lValues.Length - 1)
        Dim a As Byte
        Dim r As Byte
        Dim g As Byte
        Dim b As Byte

        For i = 0 To lValues.Length - 1
            ' Masks out one byte and shifts it to the low end. For a value of &H11223344 this
            ' gives a=&H11, r=&H22, g=&H33 and b=&H44.
            a = (lValues(i) And &HFF000000) >> 24
            r = (lValues(i) And &HFF0000) >> 16
            g = (lValues(i) And &HFF00) >> 8
            b = (lValues(i) And &HFF) >> 0
            ' Puts a space before every character that is not lowercase, except the first one. So
            ' "DarkSlateBlue" becomes "Dark Slate Blue", while "Red" stays "Red".
            Dim s = New StringBuilder
            For Each c As Char In lNames(i)
                If s.Length = 0 OrElse Char.IsLower(c) Then
                    s.Append(c)
                Else
                    s.Append(" "c)
                    s.Append(c)
                End If
            Next
            ' Created here, so the protected setters are reachable. Outside this class the entry
            ' can no longer be changed.
            Dim t As New ColorPresenter
            t.Color = Color.FromArgb(a, r, g, b)
            t.Name = lNames(i)
            t.DisplayName = s.ToString
            ' One brush per entry is built from the finished Color. Every reader of the table then
            ' shares that same brush instead of making its own.
            t.Brush = New SolidColorBrush(t.Color)
            Colors(i) = t
        Next

    End Sub

    ''' <summary>
    ''' Filled once by the shared constructor, in the order of lNames. The getter returns the array
    ''' itself, so callers share the same instances and the same array.
    ''' </summary>
    Public Shared Property Colors() As ColorPresenter()
        Get
            Return m_Colors
        End Get
        Protected Set(ByVal value As ColorPresenter())
            m_Colors = value
        End Set
    End Property
    Private Shared m_Colors() As ColorPresenter

    Public Property Color() As Windows.Media.Color
        Get
            Return m_Color
        End Get
        Protected Set(ByVal value As Windows.Media.Color)
            m_Color = value
        End Set
    End Property
    Private m_Color As Color

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Protected Set(ByVal value As String)
            m_Name = value
        End Set
    End Property
    Private m_Name As String

    ''' <summary>
    ''' Holds the spaced form built in the shared constructor. Name keeps the unspaced original.
    ''' </summary>
    Public Property DisplayName() As String
        Get
            Return m_DisplayName
        End Get
        Protected Set(ByVal value As String)
            m_DisplayName = value
        End Set
    End Property
    Private m_DisplayName As String

    Public Property Brush() As Windows.Media.Brush
        Get
            Return m_Brush
        End Get
        Protected Set(ByVal value As Windows.Media.Brush)
            m_Brush = value
        End Set
    End Property
    Private m_Brush As Brush

    ''' <summary>
    ''' Returns the unspaced Name, so anything that renders the item through ToString shows
    ''' "DarkSlateBlue" rather than DisplayName.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
