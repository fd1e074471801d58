' Supplies German captions and two write-permission error messages as user-scoped application
' settings. Each property reads and writes the ApplicationSettingsBase indexer under a key string
' that is identical to the property's own name, so the name, the key and the stored entry must
' stay in step. When no user value has been saved, the indexer returns the text from the
' DefaultSettingValue attribute. A changed value is kept per user once the settings are saved.
Option Strict On
Option Explicit On


Namespace My
    
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        ''' <summary>
        ''' User scope lets the value be changed at run time and kept per Windows user, whereas
        ''' application-scoped settings are read-only at run time.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lage")>  _
        Public Property Beschriftung_Lage() As String
            Get
                ' The indexer returns Object, so Option Strict On requires this explicit
                ' conversion; a stored non-string value would raise InvalidCastException, while
                ' Nothing passes through as Nothing.
                Return CType(Me("Beschriftung_Lage"),String)
            End Get
            Set
                ' Assigning through the indexer raises SettingChanging, which a handler can
                ' cancel, and then PropertyChanged, so bound controls see the new caption.
                Me("Beschriftung_Lage") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Quelle")>  _
        Public Property Beschriftung_Quelle() As String
            Get
                Return CType(Me("Beschriftung_Quelle"),String)
            End Get
            Set
                Me("Beschriftung_Quelle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kennung")>  _
        Public Property Beschriftung_Kennung() As String
            Get
                Return CType(Me("Beschriftung_Kennung"),String)
            End Get
            Set
                ' A key that differs from any declared setting name makes the indexer throw
                ' SettingsPropertyNotFoundException, so renaming the property means renaming this
                ' string too.
                Me("Beschriftung_Kennung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Zuordnung")>  _
        Public Property Beschriftung_Zuordnung() As String
            Get
                Return CType(Me("Beschriftung_Zuordnung"),String)
            End Get
            Set
                Me("Beschriftung_Zuordnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The default is three constant literals joined with &amp;, which is allowed in an
        ''' attribute argument; the word breaks at the joins vanish once the pieces are joined, and
        ''' the trailing space belongs to the value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ihnen fehlen die notwendigen Schreibrechte in dem angegebenen Verzeichnis. Die Da"& _ 
            "ten konnten nicht vollständig gespeichert werden. Bitte speichern Sie das Projek"& _ 
            "t in einem anderen Verzeichnis. ")>  _
        Public Property Meldung_Fehler_Verzeichnis_Daten() As String
            Get
                Return CType(Me("Meldung_Fehler_Verzeichnis_Daten"),String)
            End Get
            Set
                Me("Meldung_Fehler_Verzeichnis_Daten") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Matches the data message word for word except for the subject of the second sentence,
        ''' including the same trailing space.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ihnen fehlen die notwendigen Schreibrechte in dem angegebenen Verzeichnis. Die Bil"& _ 
            "der konnten nicht vollständig gespeichert werden. Bitte speichern Sie das Projek"& _ 
            "t in einem anderen Verzeichnis. ")>  _
        Public Property Meldung_Fehler_Verzeichnis_Bilder() As String
            Get
                Return CType(Me("Meldung_Fehler_Verzeichnis_Bilder"),String)
            End Get
            Set
                Me("Meldung_Fehler_Verzeichnis_Bilder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Auswahl Druckvorlage für Ausdruck")>  _
        Public Property Beschriftung_Auswahl_Druckvorlage() As String
            Get
                Return CType(Me("Beschriftung_Auswahl_Druckvorlage"),String)
            End Get
            Set
                Me("Beschriftung_Auswahl_Druckvorlage") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorlage Psi-Wert")>  _
        Public Property Beschriftung_Vorlage_Psi_Wert() As String
            Get
                Return CType(Me("Beschriftung_Vorlage_Psi_Wert"),String)
            End Get
            Set
                Me("Beschriftung_Vorlage_Psi_Wert") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The key spells fRSI without a hyphen while the default caption shows f-RSI; only the key
        ''' has to match the property name, and the caption text can differ freely.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vorlage f-RSI Wert")>  _
        Public Property Beschriftung_Vorlage_fRSI_Wert() As String
            Get
                Return CType(Me("Beschriftung_Vorlage_fRSI_Wert"),String)
            End Get
            Set
                Me("Beschriftung_Vorlage_fRSI_Wert") = value
            End Set
        End Property
    End Class
End Namespace
