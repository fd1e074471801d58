' Stores user-scoped text settings. Each default is one pipe-separated string: German text, then
' English text, then the literal fields 3 to 8, each closed by '|'. Every property reads and
' writes through the ApplicationSettingsBase indexer with a key equal to its own name. The value
' comes from the per-user store once one exists and from the DefaultSettingValueAttribute text
' otherwise. Captions use the Beschriftung_ prefix, status and prompt texts use Meldung_, and one
' entry is named Berechnungsart_7. No property reads another, and none needs calls in any order.
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' UserScopedSetting lets the value be changed at runtime and kept per user once the
        ''' settings instance is saved. DebuggerNonUserCode makes the debugger step over the
        ''' accessors. DefaultSettingValue supplies the text returned while no user value is stored.
        ''' The same three attributes sit on every property in the class.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kopieren|Copy|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Kopieren() As String
            Get
                ' The indexer returns Object, so CType turns it back into String. The key must
                ' name a declared setting; otherwise the indexer throws
                ' SettingsPropertyNotFoundException. Splitting this default on '|' gives nine
                ' entries: 0 is 'Kopieren', 1 is 'Copy', 2 to 7 are '3' to '8', and 8 is the empty
                ' string after the trailing pipe. With RemoveEmptyEntries the count drops to
                ' eight.
                Return CType(Me("Beschriftung_Kopieren"),String)
            End Get
            Set
                ' Assigning through the indexer raises SettingChanging, which a handler can
                ' cancel, and then PropertyChanged. It changes only the in-memory value; the text
                ' reaches the user's configuration only when Save is called on the settings
                ' instance. The setter takes any string as given. A value without '|' splits into
                ' a single entry and has no English field at index 1.
                Me("Beschriftung_Kopieren") = value
            End Set
        End Property

        ''' <summary>
        ''' The key and property name spell the umlaut as 'ue', while the German field keeps
        ''' 'Einfügen'. Only the key has to match the property name, so the stored text may contain
        ''' any characters. An extra '|' inside a field, however, would move every later field one
        ''' position along.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Einfügen|Insert|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Einfuegen() As String
            Get
                Return CType(Me("Beschriftung_Einfuegen"),String)
            End Get
            Set
                Me("Beschriftung_Einfuegen") = value
            End Set
        End Property

        ''' <summary>
        ''' Both language fields read 'Format', so index 0 and index 1 give the same caption after a
        ''' split. The numeric tail is the same as in all the other entries.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Format|Format|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Format() As String
            Get
                Return CType(Me("Beschriftung_Format"),String)
            End Get
            Set
                Me("Beschriftung_Format") = value
            End Set
        End Property

        ''' <summary>
        ''' Once a user value for this key has been saved, the getter returns that stored text.
        ''' Editing the DefaultSettingValueAttribute then no longer changes what that user sees,
        ''' until Reset restores the defaults.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Zeichen|Symbol|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Zeichen() As String
            Get
                Return CType(Me("Beschriftung_Zeichen"),String)
            End Get
            Set
                Me("Beschriftung_Zeichen") = value
            End Set
        End Property

        ''' <summary>
        ''' Fields are told apart only by position. The German text stands before the first '|' and
        ''' the English text before the second, so swapping them would swap the two languages for
        ''' every reader of the setting.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Absatz|Indentation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Absatz() As String
            Get
                Return CType(Me("Beschriftung_Absatz"),String)
            End Get
            Set
                Me("Beschriftung_Absatz") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bild|Image|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bild() As String
            Get
                Return CType(Me("Beschriftung_Bild"),String)
            End Get
            Set
                Me("Beschriftung_Bild") = value
            End Set
        End Property

        ''' <summary>
        ''' 'Page break' contains a space, which stays inside field 1 because only '|' separates
        ''' fields. A split gives 'Seitenumbruch' and 'Page break' as two entries, not three.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Seitenumbruch|Page break|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Seitenumbruch() As String
            Get
                Return CType(Me("Beschriftung_Seitenumbruch"),String)
            End Get
            Set
                Me("Beschriftung_Seitenumbruch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Tabelle|Table|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Tabelle() As String
            Get
                Return CType(Me("Beschriftung_Tabelle"),String)
            End Get
            Set
                Me("Beschriftung_Tabelle") = value
            End Set
        End Property

        ''' <summary>
        ''' The left and right column captions are separate keys, each with its own user-scoped
        ''' value. A user change to one leaves the other at its default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Spalte Links|Left column|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Spalte_Links() As String
            Get
                Return CType(Me("Beschriftung_Spalte_Links"),String)
            End Get
            Set
                Me("Beschriftung_Spalte_Links") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Spalte Rechts|Right column|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Spalte_Rechts() As String
            Get
                ' If Nothing was assigned through the setter, CType returns Nothing rather than an
                ' empty string. Calling Split on the result would then throw a
                ' NullReferenceException.
                Return CType(Me("Beschriftung_Spalte_Rechts"),String)
            End Get
            Set
                Me("Beschriftung_Spalte_Rechts") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Unterhalb|Below|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Unterhalb() As String
            Get
                Return CType(Me("Beschriftung_Unterhalb"),String)
            End Get
            Set
                Me("Beschriftung_Unterhalb") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Oberhalb|Above|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Oberhalb() As String
            Get
                Return CType(Me("Beschriftung_Oberhalb"),String)
            End Get
            Set
                Me("Beschriftung_Oberhalb") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Entfernen|Remove|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Entfernen() As String
            Get
                Return CType(Me("Beschriftung_Entfernen"),String)
            End Get
            Set
                Me("Beschriftung_Entfernen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Spalte|Column|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Spalte() As String
            Get
                Return CType(Me("Beschriftung_Spalte"),String)
            End Get
            Set
                Me("Beschriftung_Spalte") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Zeile|Row|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Zeile() As String
            Get
                ' Each read goes through the settings base class rather than a field declared
                ' here. The getter therefore returns whatever value the base currently holds,
                ' including one set earlier in the session but not yet saved.
                Return CType(Me("Beschriftung_Zeile"),String)
            End Get
            Set
                Me("Beschriftung_Zeile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Teilen|Separate|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Teilen() As String
            Get
                Return CType(Me("Beschriftung_Teilen"),String)
            End Get
            Set
                Me("Beschriftung_Teilen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Selektieren|Select|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Selektieren() As String
            Get
                Return CType(Me("Beschriftung_Selektieren"),String)
            End Get
            Set
                Me("Beschriftung_Selektieren") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Zelle|Cell|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Zelle() As String
            Get
                Return CType(Me("Beschriftung_Zelle"),String)
            End Get
            Set
                Me("Beschriftung_Zelle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Tabellenlinien|Table line|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Tabellenlinien() As String
            Get
                Return CType(Me("Beschriftung_Tabellenlinien"),String)
            End Get
            Set
                Me("Beschriftung_Tabellenlinien") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Einstellungen|Settings|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Einstellungen() As String
            Get
                Return CType(Me("Beschriftung_Einstellungen"),String)
            End Get
            Set
                Me("Beschriftung_Einstellungen") = value
            End Set
        End Property

        ''' <summary>
        ''' 'Variable' is identical in both language fields. Beschriftung_Ergebnis below uses the
        ''' same nine-field layout with different words in each language.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Variable|Variable|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Variable() As String
            Get
                Return CType(Me("Beschriftung_Variable"),String)
            End Get
            Set
                Me("Beschriftung_Variable") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ergebnis|Result|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ergebnis() As String
            Get
                Return CType(Me("Beschriftung_Ergebnis"),String)
            End Get
            Set
                Me("Beschriftung_Ergebnis") = value
            End Set
        End Property

        ''' <summary>
        ''' The default spans two source lines joined with '&amp; _'. Attribute arguments must be
        ''' constants, so the compiler folds them into one string: 'Please enter a description o'
        ''' and 'f the variable' become '...description of the variable' with no gap. The German
        ''' field ends with a full stop and the English one does not; both are returned as written.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie eine Bezeichnung für die Variable ein.|Please enter a description o"& _ 
            "f the variable|3|4|5|6|7|8|")>  _
        Public Property Meldung_fehlende_Variable() As String
            Get
                Return CType(Me("Meldung_fehlende_Variable"),String)
            End Get
            Set
                Me("Meldung_fehlende_Variable") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Berechnungen|Calculation overview|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht_Berechnungen() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht_Berechnungen"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht_Berechnungen") = value
            End Set
        End Property

        ''' <summary>
        ''' Beschriftung_Style_1 holds the 'without header' entry, so the numbered captions are
        ''' offset by one: Beschriftung_Style_2 returns 'Style 1' and Beschriftung_Style_3 returns
        ''' 'Style 2'. A further style caption would need its number and its text chosen with this
        ''' offset in mind.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ohne Kopfzeile|without header|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Style_1() As String
            Get
                Return CType(Me("Beschriftung_Style_1"),String)
            End Get
            Set
                Me("Beschriftung_Style_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Style 1|Style 1|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Style_2() As String
            Get
                Return CType(Me("Beschriftung_Style_2"),String)
            End Get
            Set
                Me("Beschriftung_Style_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Style 2|Style 2|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Style_3() As String
            Get
                Return CType(Me("Beschriftung_Style_3"),String)
            End Get
            Set
                Me("Beschriftung_Style_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorlage ändern|Edit template|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Vorlage_aendern() As String
            Get
                Return CType(Me("Beschriftung_Vorlage_aendern"),String)
            End Get
            Set
                Me("Beschriftung_Vorlage_aendern") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kopf und Fußzeile|Header and footer|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Kopf_Fusszeile() As String
            Get
                Return CType(Me("Beschriftung_Kopf_Fusszeile"),String)
            End Get
            Set
                Me("Beschriftung_Kopf_Fusszeile") = value
            End Set
        End Property

        ''' <summary>
        ''' Prompt texts use the same layout as the captions. The two literals join into one
        ''' constant, so 'Should a PDF w' plus 'ith the selected settings' reads 'Should a PDF with
        ''' the selected settings'. Neither question contains '|', so a split still yields nine
        ''' entries.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Soll eine PDF Datei mit den gewählten Einstellungen erstellt werden?|Should a PDF w"& _ 
            "ith the selected settings be produced?|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_1() As String
            Get
                Return CType(Me("Meldung_Drucken_1"),String)
            End Get
            Set
                Me("Meldung_Drucken_1") = value
            End Set
        End Property

        ''' <summary>
        ''' The numeric suffixes on the Meldung_Drucken keys only keep the keys distinct. Nothing in
        ''' these properties ties one message to another or sets an order for reading them.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PDF Datei wird erstellt.|Generating PDF|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_2() As String
            Get
                Return CType(Me("Meldung_Drucken_2"),String)
            End Get
            Set
                Me("Meldung_Drucken_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Deckblatt wird gedruckt.|Cover page will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_3() As String
            Get
                Return CType(Me("Meldung_Drucken_3"),String)
            End Get
            Set
                Me("Meldung_Drucken_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht|Overview|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DIN Normen|DIN standards|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_DIN_Normen() As String
            Get
                Return CType(Me("Beschriftung_DIN_Normen"),String)
            End Get
            Set
                Me("Beschriftung_DIN_Normen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorbemerkung wird gedruckt.|Comments will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_4() As String
            Get
                Return CType(Me("Meldung_Drucken_4"),String)
            End Get
            Set
                Me("Meldung_Drucken_4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Projetdaten werden gedruckt.|Project data will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_5() As String
            Get
                Return CType(Me("Meldung_Drucken_5"),String)
            End Get
            Set
                Me("Meldung_Drucken_5") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungen werden gedruckt.|Calculations will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_6() As String
            Get
                Return CType(Me("Meldung_Drucken_6"),String)
            End Get
            Set
                Me("Meldung_Drucken_6") = value
            End Set
        End Property

        ''' <summary>
        ''' The English half joins 'Overview of the thermal bridge ' and '(psi-values) will be
        ''' printed'. The separating space sits at the end of the first literal. Dropping it while
        ''' re-wrapping the line would produce 'bridge(psi-values)'.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Wärmebrücken (Psi-Wert) wird gedruckt.|Overview of the thermal bridge "& _ 
            "(psi-values) will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_7() As String
            Get
                Return CType(Me("Meldung_Drucken_7"),String)
            End Get
            Set
                Me("Meldung_Drucken_7") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Deckblatt|Cover page|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Deckblatt() As String
            Get
                Return CType(Me("Beschriftung_Deckblatt"),String)
            End Get
            Set
                Me("Beschriftung_Deckblatt") = value
            End Set
        End Property

        ''' <summary>
        ''' This text and Meldung_Drucken_9 are not complete sentences alone. 'Wärmebrücke Nr.' ends
        ''' after the abbreviation, and 'wird gedruckt.' starts in lower case.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücke Nr.|Thermal bridge nr.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_8() As String
            Get
                Return CType(Me("Meldung_Drucken_8"),String)
            End Get
            Set
                Me("Meldung_Drucken_8") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("wird gedruckt.|will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_9() As String
            Get
                Return CType(Me("Meldung_Drucken_9"),String)
            End Get
            Set
                Me("Meldung_Drucken_9") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PDF Dokument wird gedruckt.|PDF document will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_10() As String
            Get
                Return CType(Me("Meldung_Drucken_10"),String)
            End Get
            Set
                Me("Meldung_Drucken_10") = value
            End Set
        End Property

        ''' <summary>
        ''' The line break splits an English word: 'fRs' at the end of the first literal and 'i
        ''' values' at the start of the second combine to 'fRsi values'. The German field writes
        ''' 'f-Wert' instead, so the two language fields are not spelled alike.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht der Wärmebrücken (f-Wert) wird gedruckt.|Overview of thermal bridges (fRs"& _ 
            "i values) will be printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_11() As String
            Get
                Return CType(Me("Meldung_Drucken_11"),String)
            End Get
            Set
                Me("Meldung_Drucken_11") = value
            End Set
        End Property

        ''' <summary>
        ''' Here the break falls inside the numeric tail. '...will be printed|3|4|5|' joined with
        ''' '6|7|8|' ends in the same '|3|4|5|6|7|8|' as every single-line default, so the field
        ''' count stays at nine.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Aufstellung der DIN Normen wird gedruckt.|List of standards will be printed|3|4|5|"& _ 
            "6|7|8|")>  _
        Public Property Meldung_Drucken_12() As String
            Get
                Return CType(Me("Meldung_Drucken_12"),String)
            End Get
            Set
                Me("Meldung_Drucken_12") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bericht wird gedruckt.|Printing report|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_13() As String
            Get
                Return CType(Me("Meldung_Drucken_13"),String)
            End Get
            Set
                Me("Meldung_Drucken_13") = value
            End Set
        End Property

        ''' <summary>
        ''' The English text is split as 'created a' plus 'nd printed', which joins to 'created and
        ''' printed'. Any re-wrap has to keep the characters on both sides of the '&amp; _' exactly
        ''' as they are.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Inhaltsverzeichnis wird erstellt und gedruckt.|Content directory will be created a"& _ 
            "nd printed|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_14() As String
            Get
                Return CType(Me("Meldung_Drucken_14"),String)
            End Get
            Set
                Me("Meldung_Drucken_14") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Seiten werden zusammengestellt.|Assembling pages|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_15() As String
            Get
                Return CType(Me("Meldung_Drucken_15"),String)
            End Get
            Set
                Me("Meldung_Drucken_15") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht Psi-Wert Berechnungen|Overview of psi-value calculation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht_Psi_Berechnungen() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht_Psi_Berechnungen"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht_Psi_Berechnungen") = value
            End Set
        End Property

        ''' <summary>
        ''' The German field writes 'f-RSI' with a hyphen and capitals, while the English field
        ''' writes 'fRsi'. Each field is returned exactly as typed, with no change to case or
        ''' spelling.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Übersicht f-RSI Berechnungen|Overview of fRsi-value calculation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Uebersicht_f_Berechnungen() As String
            Get
                Return CType(Me("Beschriftung_Uebersicht_f_Berechnungen"),String)
            End Get
            Set
                Me("Beschriftung_Uebersicht_f_Berechnungen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücke Detail|Thermal bridge detail|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebruecke_Detail() As String
            Get
                Return CType(Me("Beschriftung_Waermebruecke_Detail"),String)
            End Get
            Set
                Me("Beschriftung_Waermebruecke_Detail") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PDF Dokument|PDF document|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_PDF_Dokument() As String
            Get
                Return CType(Me("Beschriftung_PDF_Dokument"),String)
            End Get
            Set
                Me("Beschriftung_PDF_Dokument") = value
            End Set
        End Property

        ''' <summary>
        ''' The colon in 'Anhang: Bericht' and 'Attachment: report' has no special meaning to the
        ''' settings layer. Only '|' divides the string into fields.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Anhang: Bericht|Attachment: report|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Anhang_Bericht() As String
            Get
                Return CType(Me("Beschriftung_Anhang_Bericht"),String)
            End Get
            Set
                Me("Beschriftung_Anhang_Bericht") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Inhaltsverzeichnis|Content directory|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Inhaltsverzeichnis() As String
            Get
                Return CType(Me("Beschriftung_Inhaltsverzeichnis"),String)
            End Get
            Set
                Me("Beschriftung_Inhaltsverzeichnis") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Zusammenstellung|Compilation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Zusammenstellung() As String
            Get
                Return CType(Me("Beschriftung_Zusammenstellung"),String)
            End Get
            Set
                Me("Beschriftung_Zusammenstellung") = value
            End Set
        End Property

        ''' <summary>
        ''' The German message ends with a full stop and 'Save file' does not. Whoever picks a field
        ''' gets its punctuation as stored, and the Meldung_ prefix does not change how the value is
        ''' stored or read.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Datei speichern.|Save file|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datei_speichern() As String
            Get
                Return CType(Me("Meldung_Datei_speichern"),String)
            End Get
            Set
                Me("Meldung_Datei_speichern") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Datei|File|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Datei() As String
            Get
                Return CType(Me("Beschriftung_Datei"),String)
            End Get
            Set
                Me("Beschriftung_Datei") = value
            End Set
        End Property

        ''' <summary>
        ''' None of the three separator entries holds the ',' or '.' character itself, only words.
        ''' Beschriftung_Komma and Beschriftung_Punkt are ordinary captions with the same nine-field
        ''' layout as the rest.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Decimaltrennzeichen|Decimal Separator|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Decimaltrennzeichen() As String
            Get
                Return CType(Me("Beschriftung_Decimaltrennzeichen"),String)
            End Get
            Set
                Me("Beschriftung_Decimaltrennzeichen") = value
            End Set
        End Property

        ''' <summary>
        ''' 'Komma' fills both language fields, so index 0 and index 1 give the same German word.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Komma|Komma|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Komma() As String
            Get
                Return CType(Me("Beschriftung_Komma"),String)
            End Get
            Set
                Me("Beschriftung_Komma") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Punkt|Point|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Punkt() As String
            Get
                Return CType(Me("Beschriftung_Punkt"),String)
            End Get
            Set
                Me("Beschriftung_Punkt") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Katalogsuche|Catalog search|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Katalogsuche() As String
            Get
                Return CType(Me("Beschriftung_Katalogsuche"),String)
            End Get
            Set
                Me("Beschriftung_Katalogsuche") = value
            End Set
        End Property

        ''' <summary>
        ''' Berechnungsart_7 uses neither the Beschriftung_ nor the Meldung_ prefix, but has the
        ''' same attributes, indexer access and nine-field default. Its key is the literal
        ''' 'Berechnungsart_7'. Renaming the property without changing both key strings would make
        ''' the getter and setter throw.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Foto Anhang|Image attachment|3|4|5|6|7|8|")>  _
        Public Property Berechnungsart_7() As String
            Get
                Return CType(Me("Berechnungsart_7"),String)
            End Get
            Set
                Me("Berechnungsart_7") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Katalogdetail|Catalog detail|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Katalogdetail() As String
            Get
                Return CType(Me("Beschriftung_Katalogdetail"),String)
            End Get
            Set
                Me("Beschriftung_Katalogdetail") = value
            End Set
        End Property

        ''' <summary>
        ''' The English field 'density' starts in lower case, as 'without header' does. The getter
        ''' returns the text unchanged, with no capitalisation applied.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rohdichte|density|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Rohdichte() As String
            Get
                Return CType(Me("Beschriftung_Rohdichte"),String)
            End Get
            Set
                Me("Beschriftung_Rohdichte") = value
            End Set
        End Property

        ''' <summary>
        ''' Like 'Variable', 'Format' and 'Komma', 'Lambda' fills both language fields with the same
        ''' word, so the caption reads the same at index 0 and index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lambda|Lambda|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Lambda() As String
            Get
                Return CType(Me("Beschriftung_Lambda"),String)
            End Get
            Set
                Me("Beschriftung_Lambda") = value
            End Set
        End Property
    End Class
End Namespace
