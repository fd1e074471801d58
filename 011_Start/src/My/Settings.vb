Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The settings the program reads that the other settings files lack: the language (1 German, 2 English,
    ''' 3 Polish), and captions and messages that hold their own name as value (MySprache returns a text
    ''' without "|" unchanged for every language).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Sprache() As Integer
            Get
                Return CType(Me("Sprache"),Integer)
            End Get
            Set
                Me("Sprache") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_0")>  _
        Public Property Berechnungsart_0() As String
            Get
                Return CType(Me("Berechnungsart_0"),String)
            End Get
            Set
                Me("Berechnungsart_0") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_1")>  _
        Public Property Berechnungsart_1() As String
            Get
                Return CType(Me("Berechnungsart_1"),String)
            End Get
            Set
                Me("Berechnungsart_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_2")>  _
        Public Property Berechnungsart_2() As String
            Get
                Return CType(Me("Berechnungsart_2"),String)
            End Get
            Set
                Me("Berechnungsart_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_3")>  _
        Public Property Berechnungsart_3() As String
            Get
                Return CType(Me("Berechnungsart_3"),String)
            End Get
            Set
                Me("Berechnungsart_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_4")>  _
        Public Property Berechnungsart_4() As String
            Get
                Return CType(Me("Berechnungsart_4"),String)
            End Get
            Set
                Me("Berechnungsart_4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_5")>  _
        Public Property Berechnungsart_5() As String
            Get
                Return CType(Me("Berechnungsart_5"),String)
            End Get
            Set
                Me("Berechnungsart_5") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart_6")>  _
        Public Property Berechnungsart_6() As String
            Get
                Return CType(Me("Berechnungsart_6"),String)
            End Get
            Set
                Me("Berechnungsart_6") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Allgemeines")>  _
        Public Property Beschriftung_Allgemeines() As String
            Get
                Return CType(Me("Beschriftung_Allgemeines"),String)
            End Get
            Set
                Me("Beschriftung_Allgemeines") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Art")>  _
        Public Property Beschriftung_Art() As String
            Get
                Return CType(Me("Beschriftung_Art"),String)
            End Get
            Set
                Me("Beschriftung_Art") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Bauelemente")>  _
        Public Property Beschriftung_Bauelemente() As String
            Get
                Return CType(Me("Beschriftung_Bauelemente"),String)
            End Get
            Set
                Me("Beschriftung_Bauelemente") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Beenden")>  _
        Public Property Beschriftung_Beenden() As String
            Get
                Return CType(Me("Beschriftung_Beenden"),String)
            End Get
            Set
                Me("Beschriftung_Beenden") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Berechnungen")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Bericht")>  _
        Public Property Beschriftung_Bericht() As String
            Get
                Return CType(Me("Beschriftung_Bericht"),String)
            End Get
            Set
                Me("Beschriftung_Bericht") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Daten_Laden")>  _
        Public Property Beschriftung_Daten_Laden() As String
            Get
                Return CType(Me("Beschriftung_Daten_Laden"),String)
            End Get
            Set
                Me("Beschriftung_Daten_Laden") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Daten_Speichern")>  _
        Public Property Beschriftung_Daten_Speichern() As String
            Get
                Return CType(Me("Beschriftung_Daten_Speichern"),String)
            End Get
            Set
                Me("Beschriftung_Daten_Speichern") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Daten_Speichern_unter")>  _
        Public Property Beschriftung_Daten_Speichern_unter() As String
            Get
                Return CType(Me("Beschriftung_Daten_Speichern_unter"),String)
            End Get
            Set
                Me("Beschriftung_Daten_Speichern_unter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Deutsch")>  _
        Public Property Beschriftung_Deutsch() As String
            Get
                Return CType(Me("Beschriftung_Deutsch"),String)
            End Get
            Set
                Me("Beschriftung_Deutsch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Dokumentenfehler")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Drucken")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Englisch")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Fehler")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Fehlernummer")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Firmendaten")>  _
        Public Property Beschriftung_Firmendaten() As String
            Get
                Return CType(Me("Beschriftung_Firmendaten"),String)
            End Get
            Set
                Me("Beschriftung_Firmendaten") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Handbuch")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Hilfe")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Importieren")>  _
        Public Property Beschriftung_Importieren() As String
            Get
                Return CType(Me("Beschriftung_Importieren"),String)
            End Get
            Set
                Me("Beschriftung_Importieren") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Info")>  _
        Public Property Beschriftung_Info() As String
            Get
                Return CType(Me("Beschriftung_Info"),String)
            End Get
            Set
                Me("Beschriftung_Info") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Laenge")>  _
        Public Property Beschriftung_Laenge() As String
            Get
                Return CType(Me("Beschriftung_Laenge"),String)
            End Get
            Set
                Me("Beschriftung_Laenge") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Lizenzdatei_einlesen")>  _
        Public Property Beschriftung_Lizenzdatei_einlesen() As String
            Get
                Return CType(Me("Beschriftung_Lizenzdatei_einlesen"),String)
            End Get
            Set
                Me("Beschriftung_Lizenzdatei_einlesen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_MDI_schliessen")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Manuell")>  _
        Public Property Beschriftung_Manuell() As String
            Get
                Return CType(Me("Beschriftung_Manuell"),String)
            End Get
            Set
                Me("Beschriftung_Manuell") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Name")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Neu")>  _
        Public Property Beschriftung_Neu() As String
            Get
                Return CType(Me("Beschriftung_Neu"),String)
            End Get
            Set
                Me("Beschriftung_Neu") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Polnisch")>  _
        Public Property Beschriftung_Polnisch() As String
            Get
                Return CType(Me("Beschriftung_Polnisch"),String)
            End Get
            Set
                Me("Beschriftung_Polnisch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Position")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Positionsbezeichnung")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Projektdaten")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Randbedingungen")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Software")>  _
        Public Property Beschriftung_Software() As String
            Get
                Return CType(Me("Beschriftung_Software"),String)
            End Get
            Set
                Me("Beschriftung_Software") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Sprache")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Textzeile")>  _
        Public Property Beschriftung_Textzeile() As String
            Get
                Return CType(Me("Beschriftung_Textzeile"),String)
            End Get
            Set
                Me("Beschriftung_Textzeile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Uebersicht_WB")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Versionsinfo")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Vorbemerkung")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Beschriftung_Wert")>  _
        Public Property Beschriftung_Wert() As String
            Get
                Return CType(Me("Beschriftung_Wert"),String)
            End Get
            Set
                Me("Beschriftung_Wert") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Datensatz_unvollstaendig")>  _
        Public Property Meldung_Datensatz_unvollstaendig() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Fehler")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Handbuch")>  _
        Public Property Meldung_Handbuch() As String
            Get
                Return CType(Me("Meldung_Handbuch"),String)
            End Get
            Set
                Me("Meldung_Handbuch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Pruefung_1")>  _
        Public Property Meldung_Pruefung_1() As String
            Get
                Return CType(Me("Meldung_Pruefung_1"),String)
            End Get
            Set
                Me("Meldung_Pruefung_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Pruefung_2")>  _
        Public Property Meldung_Pruefung_2() As String
            Get
                Return CType(Me("Meldung_Pruefung_2"),String)
            End Get
            Set
                Me("Meldung_Pruefung_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Pruefung_3")>  _
        Public Property Meldung_Pruefung_3() As String
            Get
                Return CType(Me("Meldung_Pruefung_3"),String)
            End Get
            Set
                Me("Meldung_Pruefung_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Pruefung_4")>  _
        Public Property Meldung_Pruefung_4() As String
            Get
                Return CType(Me("Meldung_Pruefung_4"),String)
            End Get
            Set
                Me("Meldung_Pruefung_4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Pruefung_5")>  _
        Public Property Meldung_Pruefung_5() As String
            Get
                Return CType(Me("Meldung_Pruefung_5"),String)
            End Get
            Set
                Me("Meldung_Pruefung_5") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Meldung_Pruefung_6")>  _
        Public Property Meldung_Pruefung_6() As String
            Get
                Return CType(Me("Meldung_Pruefung_6"),String)
            End Get
            Set
                Me("Meldung_Pruefung_6") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Text_Psi_Wert")>  _
        Public Property Text_Psi_Wert() As String
            Get
                Return CType(Me("Text_Psi_Wert"),String)
            End Get
            Set
                Me("Text_Psi_Wert") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Text_Waermebruecke")>  _
        Public Property Text_Waermebruecke() As String
            Get
                Return CType(Me("Text_Waermebruecke"),String)
            End Get
            Set
                Me("Text_Waermebruecke") = value
            End Set
        End Property

    End Class

End Namespace
