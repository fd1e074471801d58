' Provides user-scoped, per-user overridable text settings for the thermal-bridge catalog, variant
' and equivalence-proof parts of the program: labels, messages and list entries. Every property is
' a thin wrapper around the ApplicationSettingsBase indexer and reads or writes the entry whose
' key equals its own name, so storage, defaulting and persistence all come from the base class.
' Each default value is built from eight pipe-terminated fields: the first is German text, the
' second is an English translation for a few entries and otherwise the digit 2, and the remaining
' fields carry the digits 3 to 8 in order. One default also carries a trailing line break after
' its last pipe. Values assigned at run time stay in memory until the base class's Save writes
' them to the user's configuration, after which they override these defaults.
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        ''' <summary>
        ''' UserScopedSetting lets each user hold and save a personal value, and DefaultSettingValue
        ''' is the text the base class returns whenever no saved value exists. The two literals are
        ''' joined with &amp; at compile time into one constant, so the stored text reads "thermal
        ''' bridge" without a break. Once a user has saved a value, editing this default has no
        ''' effect for that user until Reset or a cleared configuration falls back to it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Wärmebrücken (Katalog) wird gedruckt.|Overview of the thermal b"& _ 
            "ridge (psi-values) will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_16() As String
            Get
                ' The base indexer returns Object, and CType turns it into String. The key literal
                ' must match the property name exactly, because the base class registers each
                ' setting under its property name and throws SettingsPropertyNotFoundException for
                ' an unknown key. Renaming the property means changing both string literals to the
                ' same new name.
                Return CType(Me("Meldung_Drucken_16"),String)
            End Get
            Set
                ' Assigning through the base indexer raises SettingChanging first, and a handler
                ' can cancel the change there. PropertyChanged is raised after the value is
                ' stored. The new value lives only in memory until Save is called on the settings
                ' object.
                Me("Meldung_Drucken_16") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Worked split of this default on "|": "Katalogsuche", "Catalog search", "3", "4", "5",
        ''' "6", "7", "8", and a ninth empty element caused by the trailing pipe. The German text is
        ''' at index 0 and the English text at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Katalogsuche|Catalog search|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Katalog_Suche() As String
            Get
                Return CType(Me("Beschriftung_Katalog_Suche"),String)
            End Get
            Set
                Me("Beschriftung_Katalog_Suche") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same layout as the entry above: German at index 0, English at index 1, and the digits 3
        ''' to 8 after that. A replacement default should keep all eight pipe-terminated fields so
        ''' that every field index stays where it is.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Auswahl|Selection|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Auswahl() As String
            Get
                Return CType(Me("Beschriftung_Auswahl"),String)
            End Get
            Set
                Me("Beschriftung_Auswahl") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The English field here is a single word, "Construction", while the German field names
        ''' the layer build-up. The two fields are independent strings, and nothing in this class
        ''' checks that they match.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Konstruktionsaufbau|Construction|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Konstruktionsaufbau() As String
            Get
                Return CType(Me("Beschriftung_Konstruktionsaufbau"),String)
            End Get
            Set
                Me("Beschriftung_Konstruktionsaufbau") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Another entry with both German and English text filled in. Its second field,
        ''' "Temperature Response", contains a space, which is harmless because only the pipe
        ''' separates fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Temperaturverlauf|Temperature Response|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Temperaturverlauf() As String
            Get
                Return CType(Me("Beschriftung_Temperaturverlauf"),String)
            End Get
            Set
                Me("Beschriftung_Temperaturverlauf") = value
            End Set
        End Property
        
        ''' <summary>
        ''' In this entry German "Wärmebrückenzuschlag" is paired with English "Thermal bridge
        ''' factor". The property name spells the umlauts as "ae" and "ue", as identifiers do
        ''' throughout this class, while the default text keeps the real umlauts.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrückenzuschlag|Thermal bridge factor|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebrueckenfaktor() As String
            Get
                Return CType(Me("Beschriftung_Waermebrueckenfaktor"),String)
            End Get
            Set
                Me("Beschriftung_Waermebrueckenfaktor") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike every other default in this class, this one appends ChrW(13) and ChrW(10) after
        ''' the final pipe. Splitting on "|" therefore gives a ninth element holding that carriage
        ''' return and line feed instead of an empty string. Code that trims or compares the last
        ''' element has to allow for it. The second field is the digit 2, so no English text is
        ''' provided.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie eine Bezeichnung ein."& _ 
            "|2|3|4|5|6|7|8|"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10))>  _
        Public Property Meldung_Bezeichnung() As String
            Get
                Return CType(Me("Meldung_Bezeichnung"),String)
            End Get
            Set
                Me("Meldung_Bezeichnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This entry has the same kind of German prompt as Meldung_Bezeichnung but no trailing
        ''' line break, so its ninth split element is empty. The second field is again the digit 2.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie eine Bauteillänge ein."& _ 
            "|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Bauteillaenge() As String
            Get
                Return CType(Me("Meldung_Bauteillaenge"),String)
            End Get
            Set
                Me("Meldung_Bauteillaenge") = value
            End Set
        End Property
        
        ''' <summary>
        ''' One of the entries that still carries English text, "Preview", in the second field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorschau|Preview|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Vorschau() As String
            Get
                Return CType(Me("Beschriftung_Vorschau"),String)
            End Get
            Set
                Me("Beschriftung_Vorschau") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is the last default in the class with an English second field. Every default from
        ''' Meldung_Datensatz_unvollstaendig_5 to the end has the digit 2 there instead.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Varianten|Variants|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Varianten() As String
            Get
                Return CType(Me("Beschriftung_Varianten"),String)
            End Get
            Set
                Me("Beschriftung_Varianten") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field, "Es wurden nur", is not a complete sentence. It reads as the opening of
        ''' a text that continues in the _6 and _7 entries, so changing one of these three defaults
        ''' can change the sense of the others.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Es wurden nur|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_5() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_5"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_5") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field is the single word "von", the middle fragment between the _5 and _7
        ''' texts. Surrounding spaces are not part of any of these three fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("von|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_6() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_6"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_6") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is the longest default in the class, built from four literals joined at compile
        ''' time. The piece boundary inside "Bearbeite" and "n" disappears, so the stored text
        ''' contains "(Bearbeiten / Aktualisieren)" as written. The first field starts with
        ''' "Bilddateien", continuing the _5 and _6 fragments.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bilddateien gespeichert. Die Datenda"& _ 
            "tei ist nicht vollständig gespeichert worden. Es wird eine Überprüfung der Wärme"& _ 
            "brücken durchgeführt. Bitte erneuern Sie die markierten Wärmebrücken. (Bearbeite"& _ 
            "n / Aktualisieren)|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_7() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_7"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_7") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The split between "Sch" and "reibrechte" is joined at compile time, so the first field
        ''' reads "Schreibrechte" in one word. The parentheses are plain text inside the first field
        ''' and do not affect splitting.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Temporäre Auslagerungspfad (Volle Sch"& _ 
            "reibrechte)|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Temp_Datei() As String
            Get
                Return CType(Me("Beschriftung_Temp_Datei"),String)
            End Get
            Set
                Me("Beschriftung_Temp_Datei") = value
            End Set
        End Property
        
        ''' <summary>
        ''' A plain reference-value label. It is stored under its own key, separate from
        ''' Beschriftung_Psi_Referenzwert below, so each can be changed without touching the other.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Referenzwert|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Referenzwert() As String
            Get
                Return CType(Me("Beschriftung_Referenzwert"),String)
            End Get
            Set
                Me("Beschriftung_Referenzwert") = value
            End Set
        End Property
        
        ''' <summary>
        ''' A single-word label whose second field is the digit 2, like every entry from here on.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kategorie|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Kategorie() As String
            Get
                Return CType(Me("Beschriftung_Kategorie"),String)
            End Get
            Set
                Me("Beschriftung_Kategorie") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field contains a hyphen, "Psi-Referenzwert". Only "|" acts as a separator, so
        ''' hyphens and spaces may appear freely in any field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Psi-Referenzwert|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Psi_Referenzwert() As String
            Get
                Return CType(Me("Beschriftung_Psi_Referenzwert"),String)
            End Get
            Set
                Me("Beschriftung_Psi_Referenzwert") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This entry holds only the label text for thickness. No unit is part of the stored
        ''' string.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dicke|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Dicke() As String
            Get
                Return CType(Me("Beschriftung_Dicke"),String)
            End Get
            Set
                Me("Beschriftung_Dicke") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The two literals are joined at compile time, so "folgenden" and "Variante" are separated
        ''' by the single space at the end of the first piece. The whole sentence, including its
        ''' final period, sits in the first field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dieses Bauteil soll in der folgenden "& _ 
            "Variante berücksichtigt werden.|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ueberschrift_Varianten() As String
            Get
                Return CType(Me("Beschriftung_Ueberschrift_Varianten"),String)
            End Get
            Set
                Me("Beschriftung_Ueberschrift_Varianten") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Label for the main variant, next to the generic Beschriftung_Variante below. The two are
        ''' separate keys with separate defaults.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Hauptvariante|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Hauptvariante() As String
            Get
                Return CType(Me("Beschriftung_Hauptvariante"),String)
            End Get
            Set
                Me("Beschriftung_Hauptvariante") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Singular variant label. It is distinct from Beschriftung_Varianten, the plural entry
        ''' near the top of the class that also carries English text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Variante|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Variante() As String
            Get
                Return CType(Me("Beschriftung_Variante"),String)
            End Get
            Set
                Me("Beschriftung_Variante") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Two-word label, "Anzahl Varianten". As with every entry here, the getter returns the
        ''' whole pipe-delimited default until a user value is saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Anzahl Varianten|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Anzahl_Varianten() As String
            Get
                Return CType(Me("Beschriftung_Anzahl_Varianten"),String)
            End Get
            Set
                Me("Beschriftung_Anzahl_Varianten") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Label for how variants are displayed, stored as one German word in the first field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Variantendarstellung|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Variantendarstellung() As String
            Get
                Return CType(Me("Beschriftung_Variantendarstellung"),String)
            End Get
            Set
                Me("Beschriftung_Variantendarstellung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Single-word catalog label. Beschriftung_Katalog_Suche near the top of the class is a
        ''' separate key with its own English text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Katalog|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Katalog() As String
            Get
                Return CType(Me("Beschriftung_Katalog"),String)
            End Get
            Set
                Me("Beschriftung_Katalog") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Label for loss, stored as one German word in the first field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Verlust|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Verlust() As String
            Get
                Return CType(Me("Beschriftung_Verlust"),String)
            End Get
            Set
                Me("Beschriftung_Verlust") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Paired with Beschriftung_AUS below. Both first fields are upper-case words, and the two
        ''' entries can be edited independently of each other.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AN|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_AN() As String
            Get
                Return CType(Me("Beschriftung_AN"),String)
            End Get
            Set
                Me("Beschriftung_AN") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Counterpart of Beschriftung_AN. Its first field is "AUS".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AUS|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_AUS() As String
            Get
                Return CType(Me("Beschriftung_AUS"),String)
            End Get
            Set
                Me("Beschriftung_AUS") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property name mentions Psi calculations, but the default text is only "Übersicht der
        ''' Varianten". The getter returns the text, not anything derived from the name.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Varianten|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Varianten_Psi_Berechnungen() As String
            Get
                Return CType(Me("Beschriftung_Varianten_Psi_Berechnungen"),String)
            End Get
            Set
                Me("Beschriftung_Varianten_Psi_Berechnungen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Two-letter upper-case label "HT". This class attaches no meaning to it beyond the stored
        ''' text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HT|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_HT() As String
            Get
                Return CType(Me("Beschriftung_HT"),String)
            End Get
            Set
                Me("Beschriftung_HT") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Start of the Gleichwertigkeit_Bereich_ series, whose suffixes run from 0 to 6 without
        ''' gaps. Entry 0 holds "Alle Bereiche" and entries 1 to 6 hold single areas. Adding an area
        ''' means a new property with the next suffix and a key literal that matches it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Alle Bereiche|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_0() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_0"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_0") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Area 1 of the series, "Gründung". The umlaut in the default must survive the source
        ''' file's encoding.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gründung|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_1() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_1"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_1") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Area 2 of the series, "Innenwand".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Innenwand|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_2() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_2"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Area 3 of the series, "Decken".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Decken|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_3() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_3"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_3") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Area 4 of the series. Its first field, "Fenster und Tür", contains spaces and an umlaut,
        ''' which is fine because only "|" splits fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fenster und Tür|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_4() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_4"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_4") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Area 5 of the series, "Dach".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dach|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_5() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_5"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_5") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Area 6 is the last entry of the Gleichwertigkeit_Bereich_ series, so the series holds
        ''' seven keys in all.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gewerbe|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_Bereich_6() As String
            Get
                Return CType(Me("Gleichwertigkeit_Bereich_6"),String)
            End Get
            Set
                Me("Gleichwertigkeit_Bereich_6") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The literal pieces "Waermebrück" and "enzuschlags" are joined at compile time into one
        ''' word. This default writes "ae" where Beschriftung_Ausdruck_Was_5 writes "ä", and the
        ''' stored text is used exactly as written.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Korrektur des pauschalen Waermebrück"& _ 
            "enzuschlags|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Korrektur_des_pauschalen_Waermebrueckenzuschlags() As String
            Get
                Return CType(Me("Beschriftung_Korrektur_des_pauschalen_Waermebrueckenzuschlags"),String)
            End Get
            Set
                Me("Beschriftung_Korrektur_des_pauschalen_Waermebrueckenzuschlags") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The split between "|7" and "|8|" falls in the middle of the field list. After joining,
        ''' the default still has exactly eight pipe-terminated fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gleichwertigkeitsnachweis|2|3|4|5|6|7"& _ 
            "|8|")>  _
        Public Property Berechnungsart_8() As String
            Get
                Return CType(Me("Berechnungsart_8"),String)
            End Get
            Set
                Me("Berechnungsart_8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Baustoff|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Baustoff() As String
            Get
                Return CType(Me("Beschriftung_Baustoff"),String)
            End Get
            Set
                Me("Beschriftung_Baustoff") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field ends in three dots, "erfolgte über...". Dots are ordinary characters
        ''' here, so the split stays on pipes only.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gleichwertigkeit erfolgte über...|2|3|"& _ 
            "4|5|6|7|8|")>  _
        Public Property Beschriftung_Gleichwertigkeit_erfolgte() As String
            Get
                Return CType(Me("Beschriftung_Gleichwertigkeit_erfolgte"),String)
            End Get
            Set
                Me("Beschriftung_Gleichwertigkeit_erfolgte") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Start of the Gleichwertigkeit_ series, with suffixes 0 to 3. Entries 0 and 1 both begin
        ''' with "Konstruktives Grundprinzip", and entry 1 adds "+ gleiche R-Werte". A caller that
        ''' compares only the beginning of the text could not tell them apart.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Konstruktives Grundprinzip|2|3|4|5|6|"& _ 
            "7|8|")>  _
        Public Property Gleichwertigkeit_0() As String
            Get
                Return CType(Me("Gleichwertigkeit_0"),String)
            End Get
            Set
                Me("Gleichwertigkeit_0") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Entry 1 of the series. The "+" is plain text inside the first field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Konstruktives Grundprinzip + gleiche "& _ 
            "R-Werte|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_1() As String
            Get
                Return CType(Me("Gleichwertigkeit_1"),String)
            End Get
            Set
                Me("Gleichwertigkeit_1") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field contains the Greek letter ψ, so the source file has to be saved in an
        ''' encoding that keeps it. Otherwise the compiled default would hold a different character.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Eigene ψ-Wert-Berechnung|2|3|4|5|6|7|"& _ 
            "8|")>  _
        Public Property Gleichwertigkeit_2() As String
            Get
                Return CType(Me("Gleichwertigkeit_2"),String)
            End Get
            Set
                Me("Gleichwertigkeit_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Entry 3 is the last of the Gleichwertigkeit_ series and also contains ψ. The series
        ''' therefore has four keys, 0 to 3.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ψ-Wert aus Katalog oder Veröffentlichu"& _ 
            "ng|2|3|4|5|6|7|8|")>  _
        Public Property Gleichwertigkeit_3() As String
            Get
                Return CType(Me("Gleichwertigkeit_3"),String)
            End Get
            Set
                Me("Gleichwertigkeit_3") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field refers to Beiblatt 2, Anhang A. It pairs with
        ''' Beschriftung_Ausdruck_Was_5, which refers to Anhang C, and the two differ in the annex
        ''' letter and in the wording of the text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Nachweis Gleichwertigkeit (Beiblatt 2 "& _ 
            "- Anhang A)|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Was_4() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Was_4"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Was_4") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Counterpart of Beschriftung_Ausdruck_Was_4 for Anhang C. The parentheses and hyphen are
        ''' part of the first field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Korrektur des pauschalen Wärmebrücken"& _ 
            "zuschlags (Beiblatt 2 - Anhang C)|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausdruck_Was_5() As String
            Get
                Return CType(Me("Beschriftung_Ausdruck_Was_5"),String)
            End Get
            Set
                Me("Beschriftung_Ausdruck_Was_5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Art der Berechnung|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Art_Berechnung() As String
            Get
                Return CType(Me("Beschriftung_Art_Berechnung"),String)
            End Get
            Set
                Me("Beschriftung_Art_Berechnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Print message for the Anhang A overview. It differs from Meldung_Drucken_18 only in the
        ''' letter inside "(Anh. A)", so an edit to one usually needs the same edit in the other.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Gleichwürdigkeitsnachwei"& _ 
            "se (Anh. A) wird gedruckt.|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_17() As String
            Get
                Return CType(Me("Meldung_Drucken_17"),String)
            End Get
            Set
                Me("Meldung_Drucken_17") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Anhang C counterpart of Meldung_Drucken_17. Both defaults share the same joined-literal
        ''' layout.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Gleichwürdigkeitsnachwei"& _ 
            "se (Anh. C) wird gedruckt.|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_18() As String
            Get
                Return CType(Me("Meldung_Drucken_18"),String)
            End Get
            Set
                Me("Meldung_Drucken_18") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Overview heading for Anhang A. It pairs with Beschriftung_Uebersicht_GWN_Anh_C, and the
        ''' two differ only in the final letter of the first field.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gleichwertigkeitsnachweis Anh. A|2|3|4"& _ 
            "|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht_GWN_Anh_A() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht_GWN_Anh_A"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht_GWN_Anh_A") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Anhang C heading. The split between "|4" and "|5|6|7|8|" still leaves eight
        ''' pipe-terminated fields after joining.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gleichwertigkeitsnachweis Anh. C|2|3|4"& _ 
            "|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht_GWN_Anh_C() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht_GWN_Anh_C"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht_GWN_Anh_C") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Here the literal break falls just before the final pipe. The joined constant still ends
        ''' in "8|", so the ninth split element stays empty.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Auswahl der Wärmebrücken|2|3|4|5|6|7|8"& _ 
            "|")>  _
        Public Property Beschriftung_Auswahl_der_Waermebruecken() As String
            Get
                Return CType(Me("Beschriftung_Auswahl_der_Waermebruecken"),String)
            End Get
            Set
                Me("Beschriftung_Auswahl_der_Waermebruecken") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Abschnitt|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Abschnitt() As String
            Get
                Return CType(Me("Beschriftung_Abschnitt"),String)
            End Get
            Set
                Me("Beschriftung_Abschnitt") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field names the standard "DIN 4108 Beiblatt 2". The digits in it belong to the
        ''' text and are not field separators.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DIN 4108 Beiblatt 2|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Beiblatt_2() As String
            Get
                Return CType(Me("Beschriftung_Beiblatt_2"),String)
            End Get
            Set
                Me("Beschriftung_Beiblatt_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The default text says "Formblatt", even though the property name says "Formular".
        ''' Callers get the text, not the name.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausgabe KfW Formblatt|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ausgabe_KfW_Formular() As String
            Get
                Return CType(Me("Beschriftung_Ausgabe_KfW_Formular"),String)
            End Get
            Set
                Me("Beschriftung_Ausgabe_KfW_Formular") = value
            End Set
        End Property
        
        ''' <summary>
        ''' First of four entries, A to D, whose first fields differ only in the final letter. An
        ''' edit to the common wording has to be repeated in all four to keep them consistent.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausgabe KfW Formblatt A|2|3|4|5|6|7|8|"& _ 
            "")>  _
        Public Property Beschriftung_Ausgabe_KfW_Formblatt_A() As String
            Get
                Return CType(Me("Beschriftung_Ausgabe_KfW_Formblatt_A"),String)
            End Get
            Set
                Me("Beschriftung_Ausgabe_KfW_Formblatt_A") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Entry B of the Formblatt series, with the same layout as A.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausgabe KfW Formblatt B|2|3|4|5|6|7|8|"& _ 
            "")>  _
        Public Property Beschriftung_Ausgabe_KfW_Formblatt_B() As String
            Get
                Return CType(Me("Beschriftung_Ausgabe_KfW_Formblatt_B"),String)
            End Get
            Set
                Me("Beschriftung_Ausgabe_KfW_Formblatt_B") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Entry C of the Formblatt series.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausgabe KfW Formblatt C|2|3|4|5|6|7|8|"& _ 
            "")>  _
        Public Property Beschriftung_Ausgabe_KfW_Formblatt_C() As String
            Get
                Return CType(Me("Beschriftung_Ausgabe_KfW_Formblatt_C"),String)
            End Get
            Set
                Me("Beschriftung_Ausgabe_KfW_Formblatt_C") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Entry D is the last of the Formblatt series.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ausgabe KfW Formblatt D|2|3|4|5|6|7|8|"& _ 
            "")>  _
        Public Property Beschriftung_Ausgabe_KfW_Formblatt_D() As String
            Get
                Return CType(Me("Beschriftung_Ausgabe_KfW_Formblatt_D"),String)
            End Get
            Set
                Me("Beschriftung_Ausgabe_KfW_Formblatt_D") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The first field spells the word with "ae" instead of "ä". The getter returns it exactly
        ''' as stored.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sachverstaendiger|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Sachverstaendiger() As String
            Get
                Return CType(Me("Beschriftung_Sachverstaendiger"),String)
            End Get
            Set
                Me("Beschriftung_Sachverstaendiger") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The last setting in the class. Its getter and setter follow the same key-equals-name
        ''' rule as every other property here.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus|2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_KfW_Effizienhaus() As String
            Get
                ' If Nothing was assigned through the setter, CType returns Nothing rather than
                ' the default, because the default applies only when no value exists.
                Return CType(Me("Beschriftung_KfW_Effizienhaus"),String)
            End Get
            Set
                Me("Beschriftung_KfW_Effizienhaus") = value
            End Set
        End Property
    End Class
End Namespace
