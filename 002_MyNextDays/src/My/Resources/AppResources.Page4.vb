Namespace My.Resources

    ' The strings that the month page (Page4) reads by name, from the same resources as the other
    ' members of this class.
    Partial Public Class AppResources

        ''' <summary>
        ''' The key passed to GetString is the property name letter for letter, accented and
        ''' non-Latin characters included. Renaming the property or editing the string alone
        ''' therefore makes the lookup target a different key, which returns Nothing once no
        ''' resource of that name exists.
        ''' </summary>
        Public Shared ReadOnly Property DateNaveNave_Mirinilan_Çito() As String
            Get
                ' Nothing is cached here. Each read asks ResourceManager again with
                ' resourceCulture. When that culture is Nothing, the thread's current UI culture
                ' is used, and a key missing from a specific culture falls back to the neutral
                ' resources.
                Return ResourceManager.GetString("DateNaveNave_Mirinilan_Çito", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Every DateNaveNave_ key is looked up independently. No property in this group derives
        ''' its value from another one.
        ''' </summary>
        Public Shared ReadOnly Property DateNaveNave_Nazard_Luâ() As String
            Get
                Return ResourceManager.GetString("DateNaveNave_Nazard_Luâ", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' The key holds Cyrillic and other non-Latin letters, so it must be saved with the same
        ''' characters in the resource file, not a transliteration.
        ''' </summary>
        Public Shared ReadOnly Property DateNaveNave_Омɣдãñ_Ʒàɣ() As String
            Get
                Return ResourceManager.GetString("DateNaveNave_Омɣдãñ_Ʒàɣ", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Right-to-left characters in the key are compared as the same code points, whatever order
        ''' an editor displays them in.
        ''' </summary>
        Public Shared ReadOnly Property DateNaveNave_مردن_وكيل() As String
            Get
                Return ResourceManager.GetString("DateNaveNave_مردن_وكيل", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' The suffixed MenüEinstellungen_ properties that follow are separate keys. A missing
        ''' suffixed entry does not fall back to this base key's value.
        ''' </summary>
        Public Shared ReadOnly Property MenüEinstellungen() As String
            Get
                Return ResourceManager.GetString("MenüEinstellungen", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MenüEinstellungen_Dewisyow() As String
            Get
                Return ResourceManager.GetString("MenüEinstellungen_Dewisyow", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' The accented character in the key must match the resource entry exactly.
        ''' </summary>
        Public Shared ReadOnly Property MenüEinstellungen_OpciónBoton() As String
            Get
                Return ResourceManager.GetString("MenüEinstellungen_OpciónBoton", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MenüEinstellungen_Sîstem() As String
            Get
                Return ResourceManager.GetString("MenüEinstellungen_Sîstem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MenüEinstellungen_Имконõ() As String
            Get
                Return ResourceManager.GetString("MenüEinstellungen_Имконõ", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MenüEinstellungen_هەڵبژاردەکان() As String
            Get
                Return ResourceManager.GetString("MenüEinstellungen_هەڵبژاردەکان", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nächster and its suffixed variants each read their own entry. Changing the text of one
        ''' leaves the others unchanged.
        ''' </summary>
        Public Shared ReadOnly Property Nächster() As String
            Get
                Return ResourceManager.GetString("Nächster", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Nächster_Avansar() As String
            Get
                Return ResourceManager.GetString("Nächster_Avansar", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Nächster_Biçêwariyê() As String
            Get
                Return ResourceManager.GetString("Nächster_Biçêwariyê", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' The capitalisation in the key is part of what must match the resource entry.
        ''' </summary>
        Public Shared ReadOnly Property Nächster_NessaIH() As String
            Get
                Return ResourceManager.GetString("Nächster_NessaIH", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Nächster_Кёлõкваñ() As String
            Get
                Return ResourceManager.GetString("Nächster_Кёлõкваñ", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Nächster_دواتر() As String
            Get
                Return ResourceManager.GetString("Nächster_دواتر", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Privat is a different key from sPrivat, which the MainPage strings read, so the two can
        ''' hold different text.
        ''' </summary>
        Public Shared ReadOnly Property Privat() As String
            Get
                Return ResourceManager.GetString("Privat", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Speichern and each Speichern_ variant are read from separate entries, with no shared
        ''' fallback between them.
        ''' </summary>
        Public Shared ReadOnly Property Speichern() As String
            Get
                Return ResourceManager.GetString("Speichern", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Speichern_Gorra() As String
            Get
                Return ResourceManager.GetString("Speichern_Gorra", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Speichern_Servar() As String
            Get
                Return ResourceManager.GetString("Speichern_Servar", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Speichern_Teyîdeke() As String
            Get
                Return ResourceManager.GetString("Speichern_Teyîdeke", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' A mixed-script key like this one must be typed exactly as it is stored, since
        ''' similar-looking letters from different scripts are different characters.
        ''' </summary>
        Public Shared ReadOnly Property Speichern_Дõрбезваñеқ() As String
            Get
                Return ResourceManager.GetString("Speichern_Дõрбезваñеқ", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Speichern_پاشخەن() As String
            Get
                Return ResourceManager.GetString("Speichern_پاشخەن", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' TerminAufrufen and the properties with its prefix each return their own resource string,
        ''' which is Nothing if the entry is absent.
        ''' </summary>
        Public Shared ReadOnly Property TerminAufrufen() As String
            Get
                Return ResourceManager.GetString("TerminAufrufen", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TerminAufrufen_GalwMdhyow() As String
            Get
                Return ResourceManager.GetString("TerminAufrufen_GalwMdhyow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TerminAufrufen_TerminAwer() As String
            Get
                Return ResourceManager.GetString("TerminAufrufen_TerminAwer", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' The circumflex letter in the key is part of the name the resource entry must carry.
        ''' </summary>
        Public Shared ReadOnly Property TerminAufrufen_TêkiliWergir() As String
            Get
                Return ResourceManager.GetString("TerminAufrufen_TêkiliWergir", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TerminAufrufen_БɣÑоварèñ() As String
            Get
                Return ResourceManager.GetString("TerminAufrufen_БɣÑоварèñ", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TerminAufrufen_بانگکردنیڕووداو() As String
            Get
                Return ResourceManager.GetString("TerminAufrufen_بانگکردنیڕووداو", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Vorheriger and its variants follow the same per-key lookup. None falls back to the base
        ''' Vorheriger string.
        ''' </summary>
        Public Shared ReadOnly Property Vorheriger() As String
            Get
                Return ResourceManager.GetString("Vorheriger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Vorheriger_RHaghtu() As String
            Get
                Return ResourceManager.GetString("Vorheriger_RHaghtu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Vorheriger_Rétour() As String
            Get
                Return ResourceManager.GetString("Vorheriger_Rétour", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Vorheriger_Rêberî() As String
            Get
                Return ResourceManager.GetString("Vorheriger_Rêberî", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Characters from several scripts are mixed in this key, so the entry must reproduce each
        ''' code point exactly.
        ''' </summary>
        Public Shared ReadOnly Property Vorheriger_Ƥٻۼێ() As String
            Get
                Return ResourceManager.GetString("Vorheriger_Ƥٻۼێ", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Vorheriger_Мисоõ() As String
            Get
                Return ResourceManager.GetString("Vorheriger_Мисоõ", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Zurücksetzen is looked up like the rest: one GetString call per read, keyed by the exact
        ''' name including the umlaut.
        ''' </summary>
        Public Shared ReadOnly Property Zurücksetzen() As String
            Get
                Return ResourceManager.GetString("Zurücksetzen", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
