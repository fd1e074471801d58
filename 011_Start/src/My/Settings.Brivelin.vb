' Holds user-scoped application settings whose values are String captions and messages, each a
' pipe-delimited value with German text in the first segment and English text in the second. Each
' property reads and writes through the ApplicationSettingsBase indexer under a key spelled
' exactly like its own name, so the property name, the getter key and the setter key must stay in
' step. Until a user value has been saved, a property returns the text in its
' DefaultSettingValueAttribute. An assignment changes only the in-memory value, which reaches the
' user configuration file when Save is called on the settings object. Option Strict On is why
' every getter casts the Object from the indexer back to String.
Option Strict On
Option Explicit On


Namespace My
    
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        ''' <summary>
        ''' UserScopedSetting makes the value per user and writable at run time. DefaultSettingValue
        ''' supplies the text used until a user value is stored. DebuggerNonUserCode makes the
        ''' debugger step over the accessors. Split on '|', this default gives nine parts: "PDF
        ''' Anhang", "PDF attachment", the digits 3 through 8 as six separate parts, and an empty
        ''' last part left by the trailing pipe.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PDF Anhang|PDF attachment|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_PDF_Anhang() As String
            Get
                ' The indexer looks the value up by setting name and returns Object. A key that
                ' matches no settings property raises SettingsPropertyNotFoundException at run
                ' time rather than at compile time. The CType is required because Option Strict
                ' forbids the implicit narrowing to String.
                Return CType(Me("Beschriftung_PDF_Anhang"),String)
            End Get
            Set
                ' The assignment changes only the in-memory value; without a later Save the user's
                ' text is gone when the application exits.
                Me("Beschriftung_PDF_Anhang") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Split on the pipe, index 0 is "Bearbeiten" and index 1 is "Edit". Every default in this
        ''' class ends in the same "|3|4|5|6|7|8|" tail, so indexes 2 to 8 always hold the digits 3
        ''' through 8 and an empty string.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bearbeiten|Edit|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bearbeiten() As String
            Get
                Return CType(Me("Beschriftung_Bearbeiten"),String)
            End Get
            Set
                Me("Beschriftung_Bearbeiten") = value
            End Set
        End Property
        
        ''' <summary>
        ''' A saved user value replaces the whole string, not one segment, so a saved value with no
        ''' pipes in it splits into a single part.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Aktualisieren|Update|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Aktualisieren() As String
            Get
                Return CType(Me("Beschriftung_Aktualisieren"),String)
            End Get
            Set
                Me("Beschriftung_Aktualisieren") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Letters such as ä and ü are ordinary characters in a .NET String literal and need no
        ''' escaping inside the attribute.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Alle Wärmebrücken überprüfen|Check all thermal bridges|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Alle_WB_pruefen() As String
            Get
                Return CType(Me("Beschriftung_Alle_WB_pruefen"),String)
            End Get
            Set
                Me("Beschriftung_Alle_WB_pruefen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Before any value has been saved, reading this property returns the attribute text
        ''' "Löschen|Delete|3|4|5|6|7|8|" unchanged, trailing pipe included.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Löschen|Delete|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Loeschen() As String
            Get
                Return CType(Me("Beschriftung_Loeschen"),String)
            End Get
            Set
                Me("Beschriftung_Loeschen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 1 after a split is "Move up". Its counterpart "Move down" is a separate setting,
        ''' and each can be changed and saved on its own.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Hochschieben|Move up|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Hochschieben() As String
            Get
                Return CType(Me("Beschriftung_Hochschieben"),String)
            End Get
            Set
                Me("Beschriftung_Hochschieben") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Runterschieben|Move down|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Runterschieben() As String
            Get
                ' Each read goes through the indexer again, so a value assigned to this setting
                ' earlier in the same session is returned here at once.
                Return CType(Me("Beschriftung_Runterschieben"),String)
            End Get
            Set
                Me("Beschriftung_Runterschieben") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Splitting on '|' trims nothing, so spaces and case come back exactly as written: "Texte"
        ''' at index 0 and "Text" at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Texte|Text|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Texte() As String
            Get
                Return CType(Me("Beschriftung_Texte"),String)
            End Get
            Set
                Me("Beschriftung_Texte") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Both language segments hold the same text, so index 0 and index 1 compare equal after a
        ''' split.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("OK|OK|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_OK() As String
            Get
                Return CType(Me("Beschriftung_OK"),String)
            End Get
            Set
                Me("Beschriftung_OK") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Allgemein|General|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Allgemein() As String
            Get
                Return CType(Me("Beschriftung_Allgemein"),String)
            End Get
            Set
                ' Before the value is stored, the settings base raises its SettingChanging event,
                ' and a handler there can cancel the assignment.
                Me("Beschriftung_Allgemein") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The hyphen in "U-Wert" and "U-value" is plain text, not a separator; only '|' divides
        ''' the segments.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ungestörter U-Wert|Unbridged U-value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_ungestoerter_UWert() As String
            Get
                Return CType(Me("Beschriftung_ungestoerter_UWert"),String)
            End Get
            Set
                Me("Beschriftung_ungestoerter_UWert") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The setting name is also the key in the user configuration file. Renaming the property
        ''' leaves any value a user saved under the old name unread.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Material|Material|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Material() As String
            Get
                Return CType(Me("Beschriftung_Material"),String)
            End Get
            Set
                Me("Beschriftung_Material") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property name spells "ae" for the umlaut, while the default text keeps
        ''' "Bauteillänge". Only the name has to be a valid identifier.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bauteillänge|Length of component|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bauteillaenge() As String
            Get
                Return CType(Me("Beschriftung_Bauteillaenge"),String)
            End Get
            Set
                Me("Beschriftung_Bauteillaenge") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Auswahl Psi-Wert" and index 1 is "Thermal bridge selection". The key differs
        ''' from Beschriftung_Psi_Wert only by its suffix, and each has its own stored value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Auswahl Psi-Wert|Thermal bridge selection|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Psi_Wert_Auswahl() As String
            Get
                Return CType(Me("Beschriftung_Psi_Wert_Auswahl"),String)
            End Get
            Set
                Me("Beschriftung_Psi_Wert_Auswahl") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Changing this default affects only users who have never saved the setting; anyone with a
        ''' stored value keeps their own text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Berechnungsart|Type of calculation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Berechnungsart() As String
            Get
                Return CType(Me("Beschriftung_Berechnungsart"),String)
            End Get
            Set
                Me("Beschriftung_Berechnungsart") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Default split: "Aktiv" at index 0 and "Active" at index 1, followed by the shared tail.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Aktiv|Active|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Aktiv() As String
            Get
                Return CType(Me("Beschriftung_Aktiv"),String)
            End Get
            Set
                Me("Beschriftung_Aktiv") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Neither segment contains a pipe. A '|' inside a text, for example "Positions|nummer",
        ''' would shift the English text to index 2 and every later part one place up.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Positionsnummer|Position number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Positionsnummer() As String
            Get
                Return CType(Me("Beschriftung_Positionsnummer"),String)
            End Get
            Set
                Me("Beschriftung_Positionsnummer") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Bemerkung" and index 1 is "Comment".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bemerkung|Comment|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bemerkung() As String
            Get
                Return CType(Me("Beschriftung_Bemerkung"),String)
            End Get
            Set
                Me("Beschriftung_Bemerkung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Formel|Formula|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Formel() As String
            Get
                Return CType(Me("Beschriftung_Formel"),String)
            End Get
            Set
                ' A new value splits like the default only if it keeps the German|English order
                ' and the shared tail; assigning "Formula" alone would split into one part.
                Me("Beschriftung_Formel") = value
            End Set
        End Property
        
        ''' <summary>
        ''' A separate setting from Beschriftung_Psi_Wert_Auswahl. Saving one leaves the other's
        ''' stored text as it was.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Psi-Wert|Psi-value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Psi_Wert() As String
            Get
                Return CType(Me("Beschriftung_Psi_Wert"),String)
            End Get
            Set
                Me("Beschriftung_Psi_Wert") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Leitwert L2D" and index 1 is "L2d value". The segments differ in case as
        ''' well as in wording.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Leitwert L2D|L2d value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Leitwert_L2D() As String
            Get
                Return CType(Me("Beschriftung_Leitwert_L2D"),String)
            End Get
            Set
                Me("Beschriftung_Leitwert_L2D") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The German segment "Kritische Oberflächentemperatur" is the longer of the two. Nothing
        ''' in this class limits how long a segment can be.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kritische Oberflächentemperatur|Critical surface temperature|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_kritische_Oberflaechentemperatur() As String
            Get
                Return CType(Me("Beschriftung_kritische_Oberflaechentemperatur"),String)
            End Get
            Set
                Me("Beschriftung_kritische_Oberflaechentemperatur") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "fRSI" and index 1 is "fRsi". Because the capitalisation differs, an ordinal
        ''' comparison of the two segments is false.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("fRSI|fRsi|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_f_RSI() As String
            Get
                Return CType(Me("Beschriftung_f_RSI"),String)
            End Get
            Set
                Me("Beschriftung_f_RSI") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Paired with Beschriftung_Nein below. The two are stored independently, so a user value
        ''' can exist for one and not for the other.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ja|Yes|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Ja() As String
            Get
                Return CType(Me("Beschriftung_Ja"),String)
            End Get
            Set
                Me("Beschriftung_Ja") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Split gives "Nein" at index 0 and "No" at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Nein|No|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Nein() As String
            Get
                Return CType(Me("Beschriftung_Nein"),String)
            End Get
            Set
                Me("Beschriftung_Nein") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Bezeichnung" and index 1 is "Image".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bezeichnung|Image|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Bezeichnung() As String
            Get
                Return CType(Me("Beschriftung_Bezeichnung"),String)
            End Get
            Set
                Me("Beschriftung_Bezeichnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Not the same key as Beschriftung_ungestoerter_UWert, so editing this text leaves that
        ''' one unchanged.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("U-Wert|U-value|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_U_Wert() As String
            Get
                Return CType(Me("Beschriftung_U_Wert"),String)
            End Get
            Set
                Me("Beschriftung_U_Wert") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 "Fx" and index 1 "Ft" are different abbreviations. The property name follows the
        ''' German segment.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fx|Ft|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Fx() As String
            Get
                Return CType(Me("Beschriftung_Fx"),String)
            End Get
            Set
                Me("Beschriftung_Fx") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Distinct from Beschriftung_Kurzbezeichnung further down, whose English text is "Short
        ''' description" rather than "Short name".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kurzname|Short name|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Kurzname() As String
            Get
                Return CType(Me("Beschriftung_Kurzname"),String)
            End Get
            Set
                Me("Beschriftung_Kurzname") = value
            End Set
        End Property
        
        ''' <summary>
        ''' This setting and Beschriftung_LambdaX both carry the English text "Conductivity (x)".
        ''' Their German texts differ ("Lambda X" against "Lambda (x)"), and their keys differ only
        ''' by the underscore.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lambda X|Conductivity (x)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Lambda_X() As String
            Get
                Return CType(Me("Beschriftung_Lambda_X"),String)
            End Get
            Set
                Me("Beschriftung_Lambda_X") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Mirrors Beschriftung_Lambda_X for the y axis and has the same double in
        ''' Beschriftung_LambdaY, which shares its English text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lambda Y|Conductivity (y)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Lambda_Y() As String
            Get
                Return CType(Me("Beschriftung_Lambda_Y"),String)
            End Get
            Set
                Me("Beschriftung_Lambda_Y") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The English segment "Nr." ends in a period and the German "Nr" does not. The period is
        ''' part of the text at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Nr|Nr.|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Nr() As String
            Get
                Return CType(Me("Beschriftung_Nr"),String)
            End Get
            Set
                Me("Beschriftung_Nr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Temperatur|Temperature|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Temperatur() As String
            Get
                ' CType is used here, as in every getter, because the indexer's Object result
                ' cannot be narrowed to String implicitly under Option Strict.
                Return CType(Me("Beschriftung_Temperatur"),String)
            End Get
            Set
                Me("Beschriftung_Temperatur") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The German segment is the abbreviation "RS", while index 1 spells out "Surface
        ''' resistance".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("RS|Surface resistance|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_RS() As String
            Get
                Return CType(Me("Beschriftung_RS"),String)
            End Get
            Set
                Me("Beschriftung_RS") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Messages use the same pipe layout as captions. Here the German sentence ends with a
        ''' period and the English one does not.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Das PDF wurde nicht gefunden.|The PDF could not be found|3|4|5|6|7|8|")>  _
        Public Property Meldung_PDF_nicht_gefunden() As String
            Get
                Return CType(Me("Meldung_PDF_nicht_gefunden"),String)
            End Get
            Set
                Me("Meldung_PDF_nicht_gefunden") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Wählen Sie eine oder mehrere Dateien aus." and index 1 is "Select one or
        ''' more files".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wählen Sie eine oder mehrere Dateien aus.|Select one or more files|3|4|5|6|7|8|")>  _
        Public Property Meldung_mehrere_Laden() As String
            Get
                Return CType(Me("Meldung_mehrere_Laden"),String)
            End Get
            Set
                Me("Meldung_mehrere_Laden") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Singular counterpart of Meldung_mehrere_Laden. The two have separate keys and separate
        ''' stored values.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wählen Sie eine Datei aus.|Select a file|3|4|5|6|7|8|")>  _
        Public Property Meldung_eine_Laden() As String
            Get
                Return CType(Me("Meldung_eine_Laden"),String)
            End Get
            Set
                Me("Meldung_eine_Laden") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The compound German word sits at index 0 and "Thermal bridge calculation" at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrückenberechnung|Thermal bridge calculation|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebrueckenberechnung() As String
            Get
                Return CType(Me("Beschriftung_Waermebrueckenberechnung"),String)
            End Get
            Set
                Me("Beschriftung_Waermebrueckenberechnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Singular form. The plural is Beschriftung_Waermebruecken, whose key differs by one
        ''' trailing "n".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücke|Thermal bridge|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebruecke() As String
            Get
                Return CType(Me("Beschriftung_Waermebruecke"),String)
            End Get
            Set
                Me("Beschriftung_Waermebruecke") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The German segment "Der Datensatz" begins a sentence that the German segment of
        ''' Meldung_Datensatz_unvollstaendig_2 continues. The English segment here is a complete
        ''' sentence on its own.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Der Datensatz|The file is not complete|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_1() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_1"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_1") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The default is three literals joined with &amp;, which is still a constant expression,
        ''' as an attribute argument must be. The breaks fall inside words ("vorh" + "anden"), so
        ''' any edit has to be judged on the joined text. A split gives the German sentence at index
        ''' 0 and the English one at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ist nicht vollständig. Es fehlen die Grafikdateien. Diese sind erst ab Version 4.1.1 vorh"& _ 
            "anden.|Graphic elements are missing. These are available from version 4.1.1 onward"& _ 
            "s.|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_2() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_2"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also joined from two literals, with the cut inside "version" in the English segment.
        ''' Both the German text at index 0 and the English text at index 1 run on into
        ''' Meldung_Datensatz_unvollstaendig_4.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte speichern Sie die Wärmebrücke nochmals mit einer|Please save the file again in a v"& _ 
            "ersion|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_3() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_3"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_3") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Ends, in both languages, the sentence begun in Meldung_Datensatz_unvollstaendig_3, so
        ''' the two need to be edited together.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Version ab 4.1.1 ab.|later than 4.1.1|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_unvollstaendig_4() As String
            Get
                Return CType(Me("Meldung_Datensatz_unvollstaendig_4"),String)
            End Get
            Set
                Me("Meldung_Datensatz_unvollstaendig_4") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing stands between the first two pipes, so a split yields an empty string at index 1
        ''' while index 0 is "Es wurden". The German text begins a sentence that
        ''' Meldung_Datensatz_gefunden_2 completes.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Es wurden||3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_gefunden_1() As String
            Get
                Return CType(Me("Meldung_Datensatz_gefunden_1"),String)
            End Get
            Set
                Me("Meldung_Datensatz_gefunden_1") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The German segment "Wärmebrücken gefunden." finishes the sentence from
        ''' Meldung_Datensatz_gefunden_1, while the English segment at index 1 is a full sentence.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücken gefunden.|Thermal bridges have been detected|3|4|5|6|7|8|")>  _
        Public Property Meldung_Datensatz_gefunden_2() As String
            Get
                Return CType(Me("Meldung_Datensatz_gefunden_2"),String)
            End Get
            Set
                Me("Meldung_Datensatz_gefunden_2") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Hinweis" and index 1 is "Advice".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Hinweis|Advice|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Hinweis() As String
            Get
                Return CType(Me("Beschriftung_Hinweis"),String)
            End Get
            Set
                Me("Beschriftung_Hinweis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücken|Thermal bridges|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebruecken() As String
            Get
                ' The getter reads the plural key. Passing "Beschriftung_Waermebruecke" here would
                ' return the singular text instead.
                Return CType(Me("Beschriftung_Waermebruecken"),String)
            End Get
            Set
                Me("Beschriftung_Waermebruecken") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plural "Details" at index 0, singular "Detail" at index 1.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Details|Detail|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Details() As String
            Get
                Return CType(Me("Beschriftung_Details"),String)
            End Get
            Set
                Me("Beschriftung_Details") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property name uses the singular, while the German default is the plural
        ''' "Wärmebrücken importieren". The key follows the name, not the text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücken importieren|Import thermal bridge|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebruecke_importieren() As String
            Get
                Return CType(Me("Beschriftung_Waermebruecke_importieren"),String)
            End Get
            Set
                Me("Beschriftung_Waermebruecke_importieren") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Wärmebrücken einlesen" and index 1 is "Load thermal bridge". This is a
        ''' different key and different text from the import caption above.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmebrücken einlesen|Load thermal bridge|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermebruecken_einlesen() As String
            Get
                Return CType(Me("Beschriftung_Waermebruecken_einlesen"),String)
            End Get
            Set
                Me("Beschriftung_Waermebruecken_einlesen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' One of three prompts for a missing entry, together with Meldung_fehlende_Nummer and
        ''' Meldung_fehlende_Positionsbezeichnung at the end of the class. Each has its own key.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie eine Bezeichnung ein.|Please enter a description|3|4|5|6|7|8|")>  _
        Public Property Meldung_fehlende_Bezeichnung() As String
            Get
                Return CType(Me("Meldung_fehlende_Bezeichnung"),String)
            End Get
            Set
                Me("Meldung_fehlende_Bezeichnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Koordinaten" and index 1 is "Coordinates".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Koordinaten|Coordinates|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Koordinaten() As String
            Get
                Return CType(Me("Beschriftung_Koordinaten"),String)
            End Get
            Set
                Me("Beschriftung_Koordinaten") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Kurzbezeichnung" and index 1 is "Short description".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Kurzbezeichnung|Short description|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Kurzbezeichnung() As String
            Get
                Return CType(Me("Beschriftung_Kurzbezeichnung"),String)
            End Get
            Set
                Me("Beschriftung_Kurzbezeichnung") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The second setting with the English text "Conductivity (x)". Unlike
        ''' Beschriftung_Lambda_X, its German text puts the axis in parentheses.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lambda (x)|Conductivity (x)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_LambdaX() As String
            Get
                Return CType(Me("Beschriftung_LambdaX"),String)
            End Get
            Set
                Me("Beschriftung_LambdaX") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The y-axis twin of Beschriftung_LambdaX. It shares its English text with
        ''' Beschriftung_Lambda_Y but not its German text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lambda (y)|Conductivity (y)|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_LambdaY() As String
            Get
                Return CType(Me("Beschriftung_LambdaY"),String)
            End Get
            Set
                Me("Beschriftung_LambdaY") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Anzeigen" and index 1 is "Display".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Anzeigen|Display|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Anzeigen() As String
            Get
                Return CType(Me("Beschriftung_Anzeigen"),String)
            End Get
            Set
                Me("Beschriftung_Anzeigen") = value
            End Set
        End Property
        
        ''' <summary>
        ''' A separate key from Beschriftung_Nr, with different defaults: "Nummer|Number" here
        ''' against "Nr|Nr." there.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Nummer|Number|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Nummer() As String
            Get
                Return CType(Me("Beschriftung_Nummer"),String)
            End Get
            Set
                Me("Beschriftung_Nummer") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "PDF importieren" and index 1 is "Import PDF"; the word order differs between
        ''' the segments.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PDF importieren|Import PDF|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_PDF_importieren() As String
            Get
                Return CType(Me("Beschriftung_PDF_importieren"),String)
            End Get
            Set
                Me("Beschriftung_PDF_importieren") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Wärmestrom" and index 1 is "Heat flow".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Wärmestrom|Heat flow|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Waermestrom() As String
            Get
                Return CType(Me("Beschriftung_Waermestrom"),String)
            End Get
            Set
                Me("Beschriftung_Waermestrom") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Typ" and index 1 is "Type".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Typ|Type|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Typ() As String
            Get
                Return CType(Me("Beschriftung_Typ"),String)
            End Get
            Set
                Me("Beschriftung_Typ") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Index 0 is "Adiabat" and index 1 is "Adiabatic".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Adiabat|Adiabatic|3|4|5|6|7|8|")>  _
        Public Property Beschriftung_Adiabat() As String
            Get
                Return CType(Me("Beschriftung_Adiabat"),String)
            End Get
            Set
                Me("Beschriftung_Adiabat") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The German message ends with a period and the English one does not, as in the other
        ''' prompts for a missing entry.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie eine Nummer ein.|Please enter a number|3|4|5|6|7|8|")>  _
        Public Property Meldung_fehlende_Nummer() As String
            Get
                Return CType(Me("Meldung_fehlende_Nummer"),String)
            End Get
            Set
                Me("Meldung_fehlende_Nummer") = value
            End Set
        End Property
        
        ''' <summary>
        ''' The literal is cut just before the shared tail "3|4|5|6|7|8|", so the joined default
        ''' still splits into the same nine parts as every other setting here.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Bitte geben Sie eine Positionsbezeichnung ein.|Please enter a description of position|"& _ 
            "3|4|5|6|7|8|")>  _
        Public Property Meldung_fehlende_Positionsbezeichnung() As String
            Get
                Return CType(Me("Meldung_fehlende_Positionsbezeichnung"),String)
            End Get
            Set
                Me("Meldung_fehlende_Positionsbezeichnung") = value
            End Set
        End Property
    End Class
End Namespace
