' Stores user-scoped string settings on the settings class. Each property reads and writes the
' ApplicationSettingsBase indexer under a key spelled exactly like the property name. Every
' default is a pipe-separated string: field 0 holds a German text, field 1 an English text, and
' fields 2 to 7 hold the digits 3 to 8, with each field ending in a pipe. No property here chooses
' a field, so a caller that wants one language has to split the whole string itself. The setters
' change the value in memory only, and the base class writes it out when Save is called.
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' UserScopedSetting gives each user a separate value that Save writes to that user's
        ''' configuration. Until such a value exists, the DefaultSettingValue string is what the
        ''' getter returns. DebuggerNonUserCode makes the debugger step over these accessors instead
        ''' of stopping inside them.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie einen Namen ein.|Please enter a name|3|4|5|6|7|8|")>  _
        Public Property Meldung_fehlender_Name() As String
            Get
                ' The quoted key must match a declared setting name exactly, or the base indexer
                ' throws SettingsPropertyNotFoundException. The returned Object is cast to String,
                ' so a value set to Nothing comes back as Nothing. For example, splitting the
                ' default on '|' yields nine parts: index 0 is 'Bitte geben Sie einen Namen ein.',
                ' index 1 is 'Please enter a name', indexes 2 to 7 are '3' to '8', and index 8 is
                ' empty because of the trailing pipe.
                Return CType(Me("Meldung_fehlender_Name"),String)
            End Get
            Set
                ' Assigning through the indexer first raises the base class's SettingChanging
                ' event. If a handler sets Cancel, the old value stays; otherwise the value is
                ' stored and PropertyChanged follows. Nothing is written to disk at this point.
                Me("Meldung_fehlender_Name") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Texte erstellen' and field 1 is 'Produce text', so a caller taking index 1
        ''' after a split gets the English label.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Texte erstellen|Produce text|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Texte_erstellen() As String
            Get
                ' The getter does no splitting or language choice and returns the stored string
                ' whole, pipes included.
                Return CType(Me("Beschriftung_Texte_erstellen"),String)
            End Get
            Set
                Me("Beschriftung_Texte_erstellen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' VB strings are Unicode, so the umlaut in 'Wirkungslänge' reads back unchanged, while the
        ''' key and property name keep to the ASCII spelling 'ae'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wirkungslänge|Effective length|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Wirkungslaenge() As String
            Get
                ' If the property is renamed without also changing the quoted key, this getter
                ' throws at run time rather than at compile time.
                Return CType(Me("Beschriftung_Wirkungslaenge"),String)
            End Get
            Set
                Me("Beschriftung_Wirkungslaenge") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Spaces and word length play no part in the layout, because only the pipe separates
        ''' fields; this default still has eight fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Temperaturkorrekturfaktor|Temperature correction factor|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Temperaturkorrekturfaktor() As String
            Get
                Return CType(Me("Beschriftung_Temperaturkorrekturfaktor"),String)
            End Get
            Set
                Me("Beschriftung_Temperaturkorrekturfaktor") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like every default here, this one has eight pipes, and a split therefore yields nine
        ''' parts, the last of them empty.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Langbezeichnung|Long description|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Langbezeichnung() As String
            Get
                Return CType(Me("Beschriftung_Langbezeichnung"),String)
            End Get
            Set
                Me("Beschriftung_Langbezeichnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Once a user value has been saved, changing this attribute's default no longer affects
        ''' that user, because a stored value takes precedence over the default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausrichtung|Orientation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausrichtung() As String
            Get
                Return CType(Me("Beschriftung_Ausrichtung"),String)
            End Get
            Set
                ' The change stays in memory until Save runs on the settings object, and a Reload
                ' before then discards it.
                Me("Beschriftung_Ausrichtung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Calling Reset on the settings object brings this back to 'Abbrechen|Cancel|3|4|5|6|7|8|'
        ''' for the current user.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Abbrechen|Cancel|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Abbrechen() As String
            Get
                Return CType(Me("Beschriftung_Abbrechen"),String)
            End Get
            Set
                Me("Beschriftung_Abbrechen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' 'Vorbemerkung drucken' contains a space, but a split on the pipe alone keeps it as one
        ''' field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorbemerkung drucken|Print comments|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Vorbemerkung_drucken() As String
            Get
                Return CType(Me("Beschriftung_Vorbemerkung_drucken"),String)
            End Get
            Set
                Me("Beschriftung_Vorbemerkung_drucken") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 1 is the single word 'Directories', so the English text is shorter than the German
        ''' one; the field count does not depend on text length.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arbeitsverzeichnisse|Directories|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Arbeitsverzeichnisse() As String
            Get
                Return CType(Me("Beschriftung_Arbeitsverzeichnisse"),String)
            End Get
            Set
                Me("Beschriftung_Arbeitsverzeichnisse") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The two variants further down, with '(Import)' and '(Druck)' in their texts, are
        ''' separate keys with their own defaults, so changing this one leaves them untouched.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bildqualität|Image quality|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bildqualitaet() As String
            Get
                Return CType(Me("Beschriftung_Bildqualitaet"),String)
            End Get
            Set
                Me("Beschriftung_Bildqualitaet") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The slashes in 'Firma/Büro' and 'Company/organisation' are plain text, not separators,
        ''' so each field survives a split on '|' intact.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Firma/Büro|Company/organisation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Firma_Buero() As String
            Get
                Return CType(Me("Beschriftung_Firma_Buero"),String)
            End Get
            Set
                Me("Beschriftung_Firma_Buero") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Aussteller' and field 1 is 'Exhibitor'; the digit fields that follow are the
        ''' same as in every other default in this class.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Aussteller|Exhibitor|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Aussteller() As String
            Get
                Return CType(Me("Beschriftung_Aussteller"),String)
            End Get
            Set
                Me("Beschriftung_Aussteller") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 contains 'ß', while the key uses 'ss'; only the key has to match the property
        ''' name, and the text may hold any character except the pipe.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Straße|Street|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Strasse() As String
            Get
                Return CType(Me("Beschriftung_Strasse"),String)
            End Get
            Set
                Me("Beschriftung_Strasse") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is the abbreviation 'PLZ' and field 1 is 'Postcode'; the getter returns both
        ''' exactly as stored, with no case or length changes.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PLZ|Postcode|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_PLZ() As String
            Get
                Return CType(Me("Beschriftung_PLZ"),String)
            End Get
            Set
                Me("Beschriftung_PLZ") = value
            End Set
        End Property
        
        ''' <summary>
        ''' 'Town/city' places a slash inside field 1, and as with the other slashes this does not
        ''' add a field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ort|Town/city|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ort() As String
            Get
                Return CType(Me("Beschriftung_Ort"),String)
            End Get
            Set
                Me("Beschriftung_Ort") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Telefon' and field 1 is 'Telephone'; both sit in front of the six digit
        ''' fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Telefon|Telephone|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Telefon() As String
            Get
                Return CType(Me("Beschriftung_Telefon"),String)
            End Get
            Set
                Me("Beschriftung_Telefon") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Fields 0 and 1 are both 'Fax', so a caller gets the same text whichever of the two it
        ''' reads.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fax|Fax|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Fax() As String
            Get
                Return CType(Me("Beschriftung_Fax"),String)
            End Get
            Set
                Me("Beschriftung_Fax") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The hyphen in 'E-Mail' and 'E-mail' is ordinary text; the two fields differ only in the
        ''' case of the M.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("E-Mail|E-mail|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_EMail() As String
            Get
                Return CType(Me("Beschriftung_EMail"),String)
            End Get
            Set
                Me("Beschriftung_EMail") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 starts in lower case and field 1 in upper case; the getter returns both cases as
        ''' stored.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("dena Ausstellernummer|DENA exhibitor number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_dena() As String
            Get
                Return CType(Me("Beschriftung_dena"),String)
            End Get
            Set
                Me("Beschriftung_dena") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This default follows the same pattern as the one before it: a number label in each
        ''' language, then the six digit fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bafa Ausstellernummer|BAFA exhibitor number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bafa() As String
            Get
                Return CType(Me("Beschriftung_Bafa"),String)
            End Get
            Set
                Me("Beschriftung_Bafa") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 1 is 'Company/organisation row', which reuses the slash text from the earlier
        ''' setting but is stored under its own key.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bürozeile|Company/organisation row|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Buerozeile() As String
            Get
                Return CType(Me("Beschriftung_Buerozeile"),String)
            End Get
            Set
                Me("Beschriftung_Buerozeile") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Projekt' and field 1 is 'Project'; this key is separate from the
        ''' 'Projektbeschreibung', 'Projektnummer' and 'Projektdatei' keys below.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Projekt|Project|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Projekt() As String
            Get
                ' The returned value may be the saved user value or the attribute default, and the
                ' caller cannot tell which from the string alone.
                Return CType(Me("Beschriftung_Projekt"),String)
            End Get
            Set
                Me("Beschriftung_Projekt") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Laden' and field 1 is 'Load'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Laden|Load|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Laden() As String
            Get
                Return CType(Me("Beschriftung_Laden"),String)
            End Get
            Set
                Me("Beschriftung_Laden") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Speichern' and field 1 is 'Save'; the four save settings with a format in
        ''' brackets further down are distinct keys.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Speichern|Save|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Speichern() As String
            Get
                Return CType(Me("Beschriftung_Speichern"),String)
            End Get
            Set
                Me("Beschriftung_Speichern") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets in 'Bildqualität (Import)' are part of the text, and the key spells the
        ''' umlaut as 'ae' plus the suffix '_Import'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bildqualität (Import)|Image quality (import)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bildqualitaet_Import() As String
            Get
                Return CType(Me("Beschriftung_Bildqualitaet_Import"),String)
            End Get
            Set
                Me("Beschriftung_Bildqualitaet_Import") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is the print counterpart of the previous setting; only the word inside the brackets
        ''' differs between the two defaults.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bildqualität (Druck)|Image quality (print)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bildqualitaet_Druck() As String
            Get
                Return CType(Me("Beschriftung_Bildqualitaet_Druck"),String)
            End Get
            Set
                Me("Beschriftung_Bildqualitaet_Druck") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The key is spelled 'Eingangen' and must stay that way in both accessors to match the
        ''' property, or the indexer lookup fails.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Die Eingaben sind nicht vollständig|The inputs are not complete|3|4|5|6|7|8|")>  _
        Public Property Meldung_Eingangen_nicht_vollstaendig() As String
            Get
                Return CType(Me("Meldung_Eingangen_nicht_vollstaendig"),String)
            End Get
            Set
                ' Setting a value without any pipe is allowed, but a split on '|' then returns a
                ' single element, and reading index 1 of it would be out of range.
                Me("Meldung_Eingangen_nicht_vollstaendig") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Achtung' and field 1 is 'Attention'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Achtung|Attention|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Achtung() As String
            Get
                Return CType(Me("Beschriftung_Achtung"),String)
            End Get
            Set
                Me("Beschriftung_Achtung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Projektbeschreibung' and field 1 is 'Project description'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Projektbeschreibung|Project description|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Projektbeschreibung() As String
            Get
                Return CType(Me("Beschriftung_Projektbeschreibung"),String)
            End Get
            Set
                Me("Beschriftung_Projektbeschreibung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Bauherr' and field 1 is 'Contractor'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bauherr|Contractor|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bauherr() As String
            Get
                Return CType(Me("Beschriftung_Bauherr"),String)
            End Get
            Set
                Me("Beschriftung_Bauherr") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Architekt' and field 1 is 'Architect'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Architekt|Architect|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Architekt() As String
            Get
                Return CType(Me("Beschriftung_Architekt"),String)
            End Get
            Set
                Me("Beschriftung_Architekt") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Fachplaner' and field 1 is 'Planner'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fachplaner|Planner|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Fachplaner() As String
            Get
                Return CType(Me("Beschriftung_Fachplaner"),String)
            End Get
            Set
                Me("Beschriftung_Fachplaner") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Bauvorhaben' and field 1 is 'Project information'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bauvorhaben|Project information|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bauvorhaben() As String
            Get
                Return CType(Me("Beschriftung_Bauvorhaben"),String)
            End Get
            Set
                Me("Beschriftung_Bauvorhaben") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Erstellt am' and field 1 is 'Produced on'. The text holds no date itself,
        ''' only the words in front of one.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Erstellt am|Produced on|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Datum_Erstellt() As String
            Get
                Return CType(Me("Beschriftung_Datum_Erstellt"),String)
            End Get
            Set
                Me("Beschriftung_Datum_Erstellt") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The wording matches the previous setting, with 'Bearbeitet am' and 'Edited on' in place
        ''' of the creation words.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bearbeitet am|Edited on|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Datum_Bearbeitet() As String
            Get
                Return CType(Me("Beschriftung_Datum_Bearbeitet"),String)
            End Get
            Set
                Me("Beschriftung_Datum_Bearbeitet") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Ausstelldatum' and field 1 is 'Exhibition date'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausstelldatum|Exhibition date|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausstelldatum() As String
            Get
                Return CType(Me("Beschriftung_Ausstelldatum"),String)
            End Get
            Set
                Me("Beschriftung_Ausstelldatum") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The default's field 0 is 'Bearbeitet', not the property's own name; the getter returns
        ''' the stored text regardless of the name.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bearbeitet|Edit|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bearbeiter() As String
            Get
                Return CType(Me("Beschriftung_Bearbeiter"),String)
            End Get
            Set
                Me("Beschriftung_Bearbeiter") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Gemarkung' and field 1 is 'Marking'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gemarkung|Marking|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Gemarkung() As String
            Get
                Return CType(Me("Beschriftung_Gemarkung"),String)
            End Get
            Set
                Me("Beschriftung_Gemarkung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 1 here, 'Project number', is the same as field 1 of the Projektnummer setting
        ''' below, yet the two are stored and changed independently.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Flurstück|Project number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Flurstueck() As String
            Get
                Return CType(Me("Beschriftung_Flurstueck"),String)
            End Get
            Set
                Me("Beschriftung_Flurstueck") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 contains 'ä', while the key writes it as 'ae'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gebäudeteil|Building component|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Gebaeudeteil() As String
            Get
                Return CType(Me("Beschriftung_Gebaeudeteil"),String)
            End Get
            Set
                Me("Beschriftung_Gebaeudeteil") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Was_1, Was_2 and Was_3 are three separate keys, and the digit in each name is part of
        ''' the key string.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Psi-Wert|Psi-value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Was_1() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Was_1"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Was_1") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'f-RSI Wert' and field 1 is 'fRsi value'; the two fields need not be spelled
        ''' alike.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("f-RSI Wert|fRsi value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Was_2() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Was_2"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Was_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The '&amp;' here lies inside the quotes, so it is literal text, not VB concatenation.
        ''' The XML settings writer escapes it when saving, and it reads back as '&amp;'. This
        ''' default combines the texts of the two previous ones.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Psi-Wert & f-RSI Wert|Psi-value & fRsi value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Was_3() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Was_3"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Was_3") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The three Wie defaults build on one another: each adds one more part, joined with '
        ''' &amp; ', to the text before it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Datenblatt|Data sheet|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Wie_1() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Wie_1"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Wie_1") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Datenblatt &amp; Eingabedaten' and field 1 is 'Data sheet &amp; Input data';
        ''' the ampersands are part of the text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Datenblatt & Eingabedaten|Data sheet & Input data|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Wie_2() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Wie_2"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Wie_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The '&amp;' outside the quotes joins two constant literals at compile time, which an
        ''' attribute argument allows because the result is still a constant. Because the break
        ''' falls mid-word, the stored field 1 reads 'Calculation summary' without a gap.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Datenblatt & Eingabedaten & Berechnungsprotokoll|Data sheet & Input data & Calculat"& _ 
            "ion summary|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Wie_3() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Wie_3"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Wie_3") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Ausdruck (Was)' and field 1 is 'Print (value)', the same text stem as the
        ''' numbered Was_1 to Was_3 settings above.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausdruck (Was)|Print (value)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Was() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Was"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Was") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Ausdruck (Wie)' and field 1 is 'Print (content)', the same text stem as the
        ''' numbered Wie_1 to Wie_3 settings above.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausdruck (Wie)|Print (content)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Wie() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Wie"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Wie") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Umfassungsfläche' and field 1 is 'Area'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Umfassungsfläche|Area|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Umfassungsflaeche() As String
            Get
                Return CType(Me("Beschriftung_Umfassungsflaeche"),String)
            End Get
            Set
                Me("Beschriftung_Umfassungsflaeche") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Projektnummer' and field 1 is 'Project number'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Projektnummer|Project number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Projektnummer() As String
            Get
                Return CType(Me("Beschriftung_Projektnummer"),String)
            End Get
            Set
                Me("Beschriftung_Projektnummer") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The constant is split just before the closing '?' of the English question, so field 1
        ''' ends in '?' with nothing between it and 'file'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wollen Sie die vorhandenen Daten speichern?|Would you like to save the current file"& _ 
            "?|3|4|5|6|7|8|")>  _
        Public Property Meldung_Daten_Speichern() As String
            Get
                Return CType(Me("Meldung_Daten_Speichern"),String)
            End Get
            Set
                Me("Meldung_Daten_Speichern") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Appending the empty literal '""' leaves the constant unchanged, so the default still
        ''' ends with '8|'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Die Datei konnte nicht gefunden werden.|The file could not be found|3|4|5|6|7|8|"& _ 
            "")>  _
        Public Property Meldung_Datensatz_nicht_gefunden() As String
            Get
                Return CType(Me("Meldung_Datensatz_nicht_gefunden"),String)
            End Get
            Set
                Me("Meldung_Datensatz_nicht_gefunden") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The break falls inside 'deleted', and the compile-time join restores the whole word in
        ''' field 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Können alle bisherigen Eingaben gelöscht werden?|Should all previous inputs be del"& _ 
            "eted?|3|4|5|6|7|8|")>  _
        Public Property Meldung_alle_Eingaben_loeschen() As String
            Get
                Return CType(Me("Meldung_alle_Eingaben_loeschen"),String)
            End Get
            Set
                Me("Meldung_alle_Eingaben_loeschen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Projektdatei' and field 1 is 'Project file'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Projektdatei|Project file|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Projektdatei() As String
            Get
                Return CType(Me("Beschriftung_Projektdatei"),String)
            End Get
            Set
                Me("Beschriftung_Projektdatei") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Datei speichern' and field 1 is 'Save file'; this key differs from the plain
        ''' 'Beschriftung_Speichern' key above.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Datei speichern|Save file|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Datei_speichern() As String
            Get
                Return CType(Me("Beschriftung_Datei_speichern"),String)
            End Get
            Set
                Me("Beschriftung_Datei_speichern") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The German message ends with a full stop and the English one does not; both are returned
        ''' exactly as stored.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wählen Sie eine Datei aus.|Select a file|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datei_auswaehlen() As String
            Get
                Return CType(Me("Meldung_Datei_auswaehlen"),String)
            End Get
            Set
                Me("Meldung_Datei_auswaehlen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' DOC, DOCX, RTF and PDF each have their own key. In their defaults the format is upper
        ''' case in field 0 and lower case in field 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Speichern (DOC)|Save (doc)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Speichern_DOC() As String
            Get
                Return CType(Me("Beschriftung_Speichern_DOC"),String)
            End Get
            Set
                Me("Beschriftung_Speichern_DOC") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Speichern (DOCX)' and field 1 is 'Save (docx)'; the key ends in '_DOCX', not
        ''' '_DOC'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Speichern (DOCX)|Save (docx)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Speichern_DOCX() As String
            Get
                Return CType(Me("Beschriftung_Speichern_DOCX"),String)
            End Get
            Set
                Me("Beschriftung_Speichern_DOCX") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Speichern (RTF)' and field 1 is 'Save (rtf)'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Speichern (RTF)|Save (rtf)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Speichern_RTF() As String
            Get
                Return CType(Me("Beschriftung_Speichern_RTF"),String)
            End Get
            Set
                Me("Beschriftung_Speichern_RTF") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Speichern (PDF)' and field 1 is 'Save (pdf)'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Speichern (PDF)|Save (pdf)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Speichern_PDF() As String
            Get
                Return CType(Me("Beschriftung_Speichern_PDF"),String)
            End Get
            Set
                Me("Beschriftung_Speichern_PDF") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Fields 0 and 1 are both 'Undo', so either language index returns the same word.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Undo|Undo|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Undo() As String
            Get
                Return CType(Me("Beschriftung_Undo"),String)
            End Get
            Set
                Me("Beschriftung_Undo") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Fields 0 and 1 are both 'Redo', as with the Undo setting before it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Redo|Redo|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Redo() As String
            Get
                Return CType(Me("Beschriftung_Redo"),String)
            End Get
            Set
                Me("Beschriftung_Redo") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Field 0 is 'Ausschneiden' and field 1 is 'Trim'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausschneiden|Trim|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausschneiden() As String
            Get
                ' The getter follows the same pattern as every other getter in this class: look up
                ' by the exact key, then cast to String.
                Return CType(Me("Beschriftung_Ausschneiden"),String)
            End Get
            Set
                ' The assignment raises SettingChanging and then PropertyChanged, just like every
                ' other setter here, and it is saved only when Save runs.
                Me("Beschriftung_Ausschneiden") = value
            End Set
        End Property
        
    End Class
End Namespace
