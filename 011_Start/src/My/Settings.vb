' Declares the typed user-scoped settings of this class: one Integer for the chosen language and
' string properties for captions, messages and texts, which after Sprache follow in ordinal name
' order. Every property reads and writes the settings indexer under a key equal to its own name,
' so the key, the property and the SettingsProperty in Me.Properties share one name, which is how
' the SettingsSaving handler in the other part of this class reaches each value. A value never
' saved comes from its DefaultSettingValue attribute, and a value set here stays in memory until
' the settings are saved.
Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The settings the program reads that the other settings files lack: the language (1 German, 2 English,
    ''' 3 Polish), and captions and messages, each in the format of the settings beside it ("German|English|3|..|8|"),
    ''' its words made from its name.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' User scope is what lets the program change and save the language; the default string "1"
        ''' is converted to Integer while no saved value exists, so a first start reads Sprache as
        ''' 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Sprache() As Integer
            Get
                ' With Option Strict On, the Object from the indexer needs an explicit CType; a
                ' stored value that cannot become an Integer throws InvalidCastException here
                ' rather than falling back to the default.
                Return CType(Me("Sprache"),Integer)
            End Get
            Set
                ' The setter stores any Integer without checking it and writes nothing to disk; a
                ' changed language lasts past a restart only after the settings are saved.
                Me("Sprache") = value
            End Set
        End Property

        ''' <summary>
        ''' Like every string default here, this one has the layout German|English|3|4|5|6|7|8|:
        ''' String.Split on '|' gives nine parts, the ninth empty because of the trailing separator,
        ''' with index 0 'Berechnungsart 0' and index 1 'Calculation type 0'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 0|Calculation type 0|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_0() As String
            Get
                ' The key has to equal the property name exactly: the indexer looks the name up
                ' among the settings properties and throws SettingsPropertyNotFoundException for
                ' an unknown one, so renaming only one side fails at run time, not at compile
                ' time.
                Return CType(Me("Berechnungsart_0"),String)
            End Get
            Set
                ' Assigning through the indexer raises SettingChanging before the value is stored,
                ' so a handler there can cancel the change and leave the old text in place.
                Me("Berechnungsart_0") = value
            End Set
        End Property

        ''' <summary>
        ''' The seven calculation-type captions 0 to 6 differ only in the digit, which appears in
        ''' both the German and the English text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 1|Calculation type 1|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_1() As String
            Get
                ' If the stored value is Nothing, this CType returns Nothing rather than an empty
                ' string.
                Return CType(Me("Berechnungsart_1"),String)
            End Get
            Set
                ' The setter accepts Nothing as well as any string, and does not check the '|'
                ' layout of what it stores.
                Me("Berechnungsart_1") = value
            End Set
        End Property

        ''' <summary>
        ''' Numbering starts at 0, so this third calculation type carries the digit 2.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 2|Calculation type 2|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_2() As String
            Get
                Return CType(Me("Berechnungsart_2"),String)
            End Get
            Set
                Me("Berechnungsart_2") = value
            End Set
        End Property

        ''' <summary>
        ''' Same layout as the other calculation types; the digit in the text belongs to the default
        ''' only and can differ in a value the user has saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 3|Calculation type 3|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_3() As String
            Get
                Return CType(Me("Berechnungsart_3"),String)
            End Get
            Set
                Me("Berechnungsart_3") = value
            End Set
        End Property

        ''' <summary>
        ''' A '|' inside a German or English text would add a field and push every later part one
        ''' place on, the English text for example into the third field, so texts must not contain
        ''' it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 4|Calculation type 4|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_4() As String
            Get
                Return CType(Me("Berechnungsart_4"),String)
            End Get
            Set
                Me("Berechnungsart_4") = value
            End Set
        End Property

        ''' <summary>
        ''' The default is used only while no user value has been saved; once one has been, changing
        ''' this attribute no longer alters what that user gets.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 5|Calculation type 5|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_5() As String
            Get
                Return CType(Me("Berechnungsart_5"),String)
            End Get
            Set
                Me("Berechnungsart_5") = value
            End Set
        End Property

        ''' <summary>
        ''' Highest calculation type given here; another type needs its own property, attributes and
        ''' key, since these captions are fixed members and are not looked up by number.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart 6|Calculation type 6|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_6() As String
            Get
                Return CType(Me("Berechnungsart_6"),String)
            End Get
            Set
                Me("Berechnungsart_6") = value
            End Set
        End Property

        ''' <summary>
        ''' The captions prefixed Beschriftung_ start here and run in ordinal name order, which is
        ''' why MDI_schliessen sorts before Manuell: uppercase letters come before lowercase ones.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Allgemeines|General|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Allgemeines() As String
            Get
                Return CType(Me("Beschriftung_Allgemeines"),String)
            End Get
            Set
                Me("Beschriftung_Allgemeines") = value
            End Set
        End Property

        ''' <summary>
        ''' A one-word caption; unlike the Berechnungsart_ texts, its default holds no number.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Art|Type|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Art() As String
            Get
                Return CType(Me("Beschriftung_Art"),String)
            End Get
            Set
                Me("Beschriftung_Art") = value
            End Set
        End Property

        ''' <summary>
        ''' One German compound becomes two English words; nothing here limits the length of either
        ''' text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bauelemente|Building elements|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bauelemente() As String
            Get
                ' The getter returns whatever text is stored, including one with fewer than eight
                ' fields; the number of parts is not checked here.
                Return CType(Me("Beschriftung_Bauelemente"),String)
            End Get
            Set
                Me("Beschriftung_Bauelemente") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beenden|Exit|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Beenden() As String
            Get
                Return CType(Me("Beschriftung_Beenden"),String)
            End Get
            Set
                Me("Beschriftung_Beenden") = value
            End Set
        End Property

        ''' <summary>
        ''' This is the plural caption; the single calculation types are the Berechnungsart_
        ''' properties above.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungen|Calculations|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Berechnungen() As String
            Get
                Return CType(Me("Beschriftung_Berechnungen"),String)
            End Get
            Set
                Me("Beschriftung_Berechnungen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bericht|Report|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bericht() As String
            Get
                Return CType(Me("Beschriftung_Bericht"),String)
            End Get
            Set
                Me("Beschriftung_Bericht") = value
            End Set
        End Property

        ''' <summary>
        ''' First of three data captions; the key has a capital L in Laden while the German default
        ''' says 'laden', since the key's casing matters only for the lookup, not for the text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Daten laden|Load data|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Daten_Laden() As String
            Get
                Return CType(Me("Beschriftung_Daten_Laden"),String)
            End Get
            Set
                Me("Beschriftung_Daten_Laden") = value
            End Set
        End Property

        ''' <summary>
        ''' Default 'Daten speichern'/'Save data'; the longer Daten_Speichern_unter below is a
        ''' separate setting and is not derived from this one.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Daten speichern|Save data|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Daten_Speichern() As String
            Get
                Return CType(Me("Beschriftung_Daten_Speichern"),String)
            End Get
            Set
                Me("Beschriftung_Daten_Speichern") = value
            End Set
        End Property

        ''' <summary>
        ''' The key goes one word past Daten_Speichern; the lookup compares the whole name, so
        ''' neither key can stand in for the other.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Daten speichern unter|Save data as|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Daten_Speichern_unter() As String
            Get
                Return CType(Me("Beschriftung_Daten_Speichern_unter"),String)
            End Get
            Set
                Me("Beschriftung_Daten_Speichern_unter") = value
            End Set
        End Property

        ''' <summary>
        ''' First of the three language-name captions Deutsch, Englisch and Polnisch, which match
        ''' the three Sprache values; each language name is itself translated, 'Deutsch' in the
        ''' German field and 'German' in the English one.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Deutsch|German|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Deutsch() As String
            Get
                Return CType(Me("Beschriftung_Deutsch"),String)
            End Get
            Set
                Me("Beschriftung_Deutsch") = value
            End Set
        End Property

        ''' <summary>
        ''' Dokumentenfehler, Fehler and Fehlernummer are three separate captions; the full error
        ''' sentence is Meldung_Fehler further down.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dokumentenfehler|Document error|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Dokumentenfehler() As String
            Get
                Return CType(Me("Beschriftung_Dokumentenfehler"),String)
            End Get
            Set
                Me("Beschriftung_Dokumentenfehler") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Drucken|Print|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Drucken() As String
            Get
                Return CType(Me("Beschriftung_Drucken"),String)
            End Get
            Set
                Me("Beschriftung_Drucken") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Englisch|English|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Englisch() As String
            Get
                Return CType(Me("Beschriftung_Englisch"),String)
            End Get
            Set
                Me("Beschriftung_Englisch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fehler|Error|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Fehler() As String
            Get
                Return CType(Me("Beschriftung_Fehler"),String)
            End Get
            Set
                Me("Beschriftung_Fehler") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fehlernummer|Error number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Fehlernummer() As String
            Get
                Return CType(Me("Beschriftung_Fehlernummer"),String)
            End Get
            Set
                Me("Beschriftung_Fehlernummer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Firmendaten|Company data|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Firmendaten() As String
            Get
                Return CType(Me("Beschriftung_Firmendaten"),String)
            End Get
            Set
                Me("Beschriftung_Firmendaten") = value
            End Set
        End Property

        ''' <summary>
        ''' Handbuch gives 'Manual' in English while Manuell gives 'Manual entry', so the two
        ''' English captions stay apart although both German words start alike.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Handbuch|Manual|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Handbuch() As String
            Get
                Return CType(Me("Beschriftung_Handbuch"),String)
            End Get
            Set
                Me("Beschriftung_Handbuch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Hilfe|Help|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Hilfe() As String
            Get
                Return CType(Me("Beschriftung_Hilfe"),String)
            End Get
            Set
                Me("Beschriftung_Hilfe") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Importieren|Import|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Importieren() As String
            Get
                Return CType(Me("Beschriftung_Importieren"),String)
            End Get
            Set
                Me("Beschriftung_Importieren") = value
            End Set
        End Property

        ''' <summary>
        ''' 'Info', like 'Name', 'Position' and 'Software', is the same word in German and English,
        ''' yet the value still holds two separate fields, so editing one leaves the other
        ''' unchanged.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Info|Info|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Info() As String
            Get
                Return CType(Me("Beschriftung_Info"),String)
            End Get
            Set
                Me("Beschriftung_Info") = value
            End Set
        End Property

        ''' <summary>
        ''' The key writes 'ae' where the German text has 'ä'; keys here keep to plain letters,
        ''' while the texts carry umlauts and 'ß' unchanged.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Länge|Length|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Laenge() As String
            Get
                Return CType(Me("Beschriftung_Laenge"),String)
            End Get
            Set
                Me("Beschriftung_Laenge") = value
            End Set
        End Property

        ''' <summary>
        ''' Default 'Lizenzdatei einlesen'/'Read licence file', with the spelling 'licence'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lizenzdatei einlesen|Read licence file|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Lizenzdatei_einlesen() As String
            Get
                Return CType(Me("Beschriftung_Lizenzdatei_einlesen"),String)
            End Get
            Set
                Me("Beschriftung_Lizenzdatei_einlesen") = value
            End Set
        End Property

        ''' <summary>
        ''' The words of the default, 'Alle Fenster schließen'/'Close all windows', are not taken
        ''' from the key; only the key has to stay as it is for the lookup.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Alle Fenster schließen|Close all windows|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_MDI_schliessen() As String
            Get
                Return CType(Me("Beschriftung_MDI_schliessen"),String)
            End Get
            Set
                Me("Beschriftung_MDI_schliessen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Manuell|Manual entry|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Manuell() As String
            Get
                Return CType(Me("Beschriftung_Manuell"),String)
            End Get
            Set
                Me("Beschriftung_Manuell") = value
            End Set
        End Property

        ''' <summary>
        ''' Key and text coincide here, but only the key is bound to the property name; the text can
        ''' be changed freely.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Name|Name|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Name() As String
            Get
                Return CType(Me("Beschriftung_Name"),String)
            End Get
            Set
                Me("Beschriftung_Name") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Neu|New|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Neu() As String
            Get
                Return CType(Me("Beschriftung_Neu"),String)
            End Get
            Set
                Me("Beschriftung_Neu") = value
            End Set
        End Property

        ''' <summary>
        ''' Third language-name caption; its defaults are 'Polnisch' and 'Polish'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Polnisch|Polish|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Polnisch() As String
            Get
                Return CType(Me("Beschriftung_Polnisch"),String)
            End Get
            Set
                Me("Beschriftung_Polnisch") = value
            End Set
        End Property

        ''' <summary>
        ''' 'Position' is also the start of Positionsbezeichnung, but the two are independent
        ''' settings with their own keys.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Position|Position|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Position() As String
            Get
                Return CType(Me("Beschriftung_Position"),String)
            End Get
            Set
                Me("Beschriftung_Position") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Positionsbezeichnung|Position designation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Positionsbezeichnung() As String
            Get
                Return CType(Me("Beschriftung_Positionsbezeichnung"),String)
            End Get
            Set
                Me("Beschriftung_Positionsbezeichnung") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Projektdaten|Project data|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Projektdaten() As String
            Get
                Return CType(Me("Beschriftung_Projektdaten"),String)
            End Get
            Set
                Me("Beschriftung_Projektdaten") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Randbedingungen|Boundary conditions|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Randbedingungen() As String
            Get
                Return CType(Me("Beschriftung_Randbedingungen"),String)
            End Get
            Set
                Me("Beschriftung_Randbedingungen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Software|Software|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Software() As String
            Get
                Return CType(Me("Beschriftung_Software"),String)
            End Get
            Set
                Me("Beschriftung_Software") = value
            End Set
        End Property

        ''' <summary>
        ''' Caption for the language choice itself; it is text only and separate from the Integer
        ''' Sprache at the top, which holds the choice.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sprache|Language|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Sprache() As String
            Get
                Return CType(Me("Beschriftung_Sprache"),String)
            End Get
            Set
                Me("Beschriftung_Sprache") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Textzeile|Text line|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Textzeile() As String
            Get
                Return CType(Me("Beschriftung_Textzeile"),String)
            End Get
            Set
                Me("Beschriftung_Textzeile") = value
            End Set
        End Property

        ''' <summary>
        ''' Key and text differ here: the key is Uebersicht_WB while the default reads 'Übersicht
        ''' Wärmebrücken'/'Thermal bridges overview'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht Wärmebrücken|Thermal bridges overview|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht_WB() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht_WB"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht_WB") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Versionsinfo|Version info|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Versionsinfo() As String
            Get
                Return CType(Me("Beschriftung_Versionsinfo"),String)
            End Get
            Set
                Me("Beschriftung_Versionsinfo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorbemerkung|Preliminary remark|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Vorbemerkung() As String
            Get
                Return CType(Me("Beschriftung_Vorbemerkung"),String)
            End Get
            Set
                Me("Beschriftung_Vorbemerkung") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wert|Value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Wert() As String
            Get
                Return CType(Me("Beschriftung_Wert"),String)
            End Get
            Set
                Me("Beschriftung_Wert") = value
            End Set
        End Property

        ''' <summary>
        ''' Message settings, prefixed Meldung_, start here; unlike most captions they hold whole
        ''' sentences ending in a full stop in both languages.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Der Datensatz ist unvollständig.|The data record is incomplete.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig") = value
            End Set
        End Property

        ''' <summary>
        ''' The general error sentence; the short error captions are Beschriftung_Fehler and its
        ''' neighbours above.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Es ist ein Fehler aufgetreten.|An error has occurred.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Fehler() As String
            Get
                Return CType(Me("Meldung_Fehler"),String)
            End Get
            Set
                Me("Meldung_Fehler") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Das Handbuch wurde nicht gefunden.|The manual was not found.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Handbuch() As String
            Get
                Return CType(Me("Meldung_Handbuch"),String)
            End Get
            Set
                Me("Meldung_Handbuch") = value
            End Set
        End Property

        ''' <summary>
        ''' Not a whole sentence: 'Es wurden' and 'In total' only read correctly with more text
        ''' placed after them, and Meldung_Pruefung_2 goes on with 'thermal bridges were checked.'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Es wurden|In total|3|4|5|6|7|8|")>  _
        Public Property Meldung_Pruefung_1() As String
            Get
                Return CType(Me("Meldung_Pruefung_1"),String)
            End Get
            Set
                Me("Meldung_Pruefung_1") = value
            End Set
        End Property

        ''' <summary>
        ''' Starts in lower case in English and ends with a full stop, so it reads as the end of a
        ''' sentence rather than a sentence of its own.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücken geprüft.|thermal bridges were checked.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Pruefung_2() As String
            Get
                Return CType(Me("Meldung_Pruefung_2"),String)
            End Get
            Set
                Me("Meldung_Pruefung_2") = value
            End Set
        End Property

        ''' <summary>
        ''' A complete sentence, unlike Meldung_Pruefung_1 and _2.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Es wurden keine Fehler gefunden.|No errors were found.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Pruefung_3() As String
            Get
                Return CType(Me("Meldung_Pruefung_3"),String)
            End Get
            Set
                Me("Meldung_Pruefung_3") = value
            End Set
        End Property

        ''' <summary>
        ''' Ends in a colon, so it reads as a lead-in to text that follows it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fehlende Dateien:|Missing files:|3|4|5|6|7|8|")>  _
        Public Property Meldung_Pruefung_4() As String
            Get
                Return CType(Me("Meldung_Pruefung_4"),String)
            End Get
            Set
                Me("Meldung_Pruefung_4") = value
            End Set
        End Property

        ''' <summary>
        ''' The default is only a full stop, so the German and English fields are both '.'; split on
        ''' '|' it still gives nine parts.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(".|.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Pruefung_5() As String
            Get
                Return CType(Me("Meldung_Pruefung_5"),String)
            End Get
            Set
                Me("Meldung_Pruefung_5") = value
            End Set
        End Property

        ''' <summary>
        ''' A complete request sentence, the last of the six Meldung_Pruefung_ texts.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte prüfen Sie die Wärmebrücken.|Please check the thermal bridges.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Pruefung_6() As String
            Get
                Return CType(Me("Meldung_Pruefung_6"),String)
            End Get
            Set
                Me("Meldung_Pruefung_6") = value
            End Set
        End Property

        ''' <summary>
        ''' Text settings, prefixed Text_, follow the messages; the key has '_' where the German
        ''' default 'Psi-Wert' has a hyphen, since a hyphen cannot appear in a property name.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Psi-Wert|Psi value|3|4|5|6|7|8|")>  _
        Public Property Text_Psi_Wert() As String
            Get
                ' An empty stored string comes back as an empty string, and splitting it on '|'
                ' then gives a single empty part.
                Return CType(Me("Text_Psi_Wert"),String)
            End Get
            Set
                Me("Text_Psi_Wert") = value
            End Set
        End Property

        ''' <summary>
        ''' Last setting declared; its German text has 'ä' and 'ü' where the key writes 'ae' and
        ''' 'ue'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücke|Thermal bridge|3|4|5|6|7|8|")>  _
        Public Property Text_Waermebruecke() As String
            Get
                ' The key is the literal property name once more; a rename must change both this
                ' getter key and the setter key below.
                Return CType(Me("Text_Waermebruecke"),String)
            End Get
            Set
                ' Stores the text only in memory; it is written out when the settings are saved,
                ' and saving raises SettingsSaving first.
                Me("Text_Waermebruecke") = value
            End Set
        End Property

    End Class

End Namespace
