' Holds user-scoped string settings on MySettings: captions for KfW-related controls, one error
' message about missing write permission, and a numbered tree of category labels. Each property
' wraps the ApplicationSettingsBase string indexer, keyed by a literal equal to the property's own
' name, so the property name, getter key and setter key must stay in step. Until a user value is
' stored, the indexer yields the text from DefaultSettingValueAttribute. Setters change only the
' in-memory value, which reaches the per-user configuration when Save is called on the settings
' instance; this class never calls it. Option Strict forces the explicit CType on every read,
' because the indexer returns Object.
Option Strict On
Option Explicit On


Namespace My
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    ''' <summary>
    ''' UserScopedSettingAttribute makes the value per user and writable at run time.
    ''' DebuggerNonUserCodeAttribute lets the debugger step over these accessors. The default is one
    ''' pipe-delimited string: a label segment, then the segments 2 through 8 and a trailing pipe.
    ''' No code in this class splits, counts or validates the segments, so a stored value of any
    ''' shape is returned unchanged.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Basis|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Basis() As String
        Get
            ' The indexer returns Object, so the narrowing to String must be explicit under Option
            ' Strict. The key must name a setting that ApplicationSettingsBase found on a property
            ' of this class, or the lookup throws SettingsPropertyNotFoundException. Renaming the
            ' property without changing both literals breaks this accessor, and values already
            ' saved under the old name are no longer read.
            Return CType(Me("Beschriftung_KfW_Basis"),String)
        End Get
        Set
            ' Assignment goes through the indexer, which raises SettingChanging first. If a
            ' handler sets Cancel, the old value stays; otherwise the new value is stored and
            ' PropertyChanged is raised. Assigning Nothing is accepted, and the getter then
            ' returns Nothing rather than the default text.
            Me("Beschriftung_KfW_Basis") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Uses the same pipe layout as the other Beschriftung_ defaults. Worked example: splitting
    ''' 'Baujahr|2|3|4|5|6|7|8|' on '|' gives nine pieces: 'Baujahr', '2' through '8', and an empty
    ''' last piece caused by the trailing pipe. Any reader that picks segments by position depends
    ''' on that count.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Baujahr|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_Baujahr() As String
        Get
            ' If the user configuration holds nothing for this key, the attribute text is
            ' returned. A read therefore never fails just because the user has not yet saved a
            ' value.
            Return CType(Me("Beschriftung_Baujahr"),String)
        End Get
        Set
            Me("Beschriftung_Baujahr") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Both accessors must use a key copied character for character from the property name, because
    ''' the setting is found by that exact string.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus Denkmal|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_Denkmal() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_Denkmal"),String)
        End Get
        Set
            ' Writing here does not touch any other caption, since every property has its own
            ' entry in the settings store.
            Me("Beschriftung_KfW_Effizienhaus_Denkmal") = value
        End Set
    End Property
    
    ''' <summary>
    ''' This is the first of six settings, through Beschriftung_KfW_Effizienhaus_40, whose keys and
    ''' default labels differ only in the trailing number. Each is stored and defaulted
    ''' independently, so changing this caption leaves the other five untouched.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus 115|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_115() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_115"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_115") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Declaration order has no effect. ApplicationSettingsBase builds its property collection by
    ''' reflection over the attributed properties, so moving this block changes neither the lookup
    ''' nor which default applies.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus 100|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_100() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_100"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_100") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The default carries the same eight-pipe suffix as its neighbours. A user value saved without
    ''' that suffix comes back exactly as saved, because nothing here restores or appends the
    ''' segments.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus 85|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_85() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_85"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_85") = value
        End Set
    End Property
    
    ''' <summary>
    ''' When no user value is stored, the attribute string is deserialized into the property's
    ''' String type and returned. The text therefore appears exactly as written in the attribute,
    ''' including every pipe.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus 70|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_70() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_70"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_70") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Only the key literal and the default differ from the blocks around it. Adding another
    ''' caption means copying a full block with all three attributes and both key literals, not only
    ''' the property line.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus 55|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_55() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_55"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_55") = value
        End Set
    End Property
    
    ''' <summary>
    ''' DefaultSettingValueAttribute accepts only a constant string, so the shared '|2|3|4|5|6|7|8|'
    ''' suffix cannot be computed from one place. Changing it means editing each attribute
    ''' separately.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Effizienhaus 40|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_40() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_40"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_40") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The default is a sentence fragment that starts in lower case and still carries the pipe
    ''' suffix. It is a separate setting from Basis_2, and nothing in this class joins the two
    ''' fragments.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("von Planungsdaten im Rahmen des KfW-Effizienzhausantrages|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_Basis_1() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_Basis_1"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_Basis_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' This is the second fragment, paired by name with Basis_1. Each fragment can be changed,
    ''' saved or left at its default on its own, so one may hold user text while the other still
    ''' returns its default.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("der vorhandenen Konstruktion im Rahmen der KfW-Bestätigung nach Durchführung|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Effizienhaus_Basis_2() As String
        Get
            Return CType(Me("Beschriftung_KfW_Effizienhaus_Basis_2"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Effizienhaus_Basis_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same attributes and access path as the other Beschriftung_ captions. Its default also ends
    ''' in the '|2|3|4|5|6|7|8|' suffix, so a reader taking only the first segment gets 'KfW
    ''' Formblatt erstellen'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("KfW Formblatt erstellen|2|3|4|5|6|7|8|")>  _
    Public Property Beschriftung_KfW_Formblatt_erstellen() As String
        Get
            Return CType(Me("Beschriftung_KfW_Formblatt_erstellen"),String)
        End Get
        Set
            Me("Beschriftung_KfW_Formblatt_erstellen") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The default is built from three string literals joined with &amp;, which the compiler folds
    ''' into one constant, as attribute arguments require. The breaks fall inside words, so no
    ''' spaces are added at the joins. The trailing space in the last literal is part of the
    ''' default. Unlike the Beschriftung_ defaults, this one has no pipe segments.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Ihnen fehlen die notwendigen Schreibrechte in dem angegebenen Verzeichnis. Die Daten konnt"& _ 
        "en nicht vollständig gespeichert werden. Bitte speichern Sie die Daten in einem a"& _ 
        "nderen Verzeichnis. ")>  _
    Public Property Meldung_Fehler_Verzeichnis() As String
        Get
            ' Because the setting is user scoped, the message can be replaced per user, so the
            ' text returned here need not match the default above.
            Return CType(Me("Meldung_Fehler_Verzeichnis"),String)
        End Get
        Set
            Me("Meldung_Fehler_Verzeichnis") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Kategorie_0 and every Kategorie_7_ setting hold a single plain label, without the pipe
    ''' suffix used by the Beschriftung_ defaults.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Sonstige Details")>  _
    Public Property Kategorie_0() As String
        Get
            Return CType(Me("Kategorie_0"),String)
        End Get
        Set
            Me("Kategorie_0") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The Kategorie_ names encode a hierarchy by suffix: Kategorie_7_2 is the parent label, and
    ''' Kategorie_7_2_1 and Kategorie_7_2_2 repeat its text followed by ' - ' and a variant. The
    ''' relation exists only in the names and the default text; each is a separate setting.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerboden")>  _
    Public Property Kategorie_7_2() As String
        Get
            ' Reading the parent returns only its own label, never the text of its children.
            Return CType(Me("Kategorie_7_2"),String)
        End Get
        Set
            Me("Kategorie_7_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The default equals the parent default 'Kellerboden' plus ' - Monolithisch'. Because the two
    ''' are stored separately, changing the parent label leaves this child's stored or default text
    ''' unchanged.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerboden - Monolithisch")>  _
    Public Property Kategorie_7_2_1() As String
        Get
            Return CType(Me("Kategorie_7_2_1"),String)
        End Get
        Set
            Me("Kategorie_7_2_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' This is the last child of Kategorie_7_2 here, so the 7_2 group has two variants, while the
    ''' 7_3 group below has four.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerboden - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_2_2() As String
        Get
            Return CType(Me("Kategorie_7_2_2"),String)
        End Get
        Set
            Me("Kategorie_7_2_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the four Kategorie_7_3_n variants, _1 through _4.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Bodenplatte auf Erdreich")>  _
    Public Property Kategorie_7_3() As String
        Get
            Return CType(Me("Kategorie_7_3"),String)
        End Get
        Set
            Me("Kategorie_7_3") = value
        End Set
    End Property
    
    ''' <summary>
    ''' In every group except 7_7, the child ending in _1 defaults to the parent text plus ' -
    ''' Monolithisch', and the child ending in _2 to the parent text plus ' - Außengedämmte
    ''' Bauweise'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Bodenplatte auf Erdreich - Monolithisch")>  _
    Public Property Kategorie_7_3_1() As String
        Get
            Return CType(Me("Kategorie_7_3_1"),String)
        End Get
        Set
            Me("Kategorie_7_3_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Where a group also has _3 or _4 children, _3 ends in ' - Zweischalige Bauweise' and _4 in '
    ''' - Holzbauweise', again except in the 7_7 group.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Bodenplatte auf Erdreich - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_3_2() As String
        Get
            Return CType(Me("Kategorie_7_3_2"),String)
        End Get
        Set
            Me("Kategorie_7_3_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Third variant of the 7_3 group; it follows the same read and write path as its siblings.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Bodenplatte auf Erdreich - Zweischalige Bauweise")>  _
    Public Property Kategorie_7_3_3() As String
        Get
            Return CType(Me("Kategorie_7_3_3"),String)
        End Get
        Set
            Me("Kategorie_7_3_3") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Last variant of the 7_3 group. Its default repeats the parent text verbatim before the
    ''' separator, so editing the parent default alone would leave the two out of step.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Bodenplatte auf Erdreich - Holzbauweise")>  _
    Public Property Kategorie_7_3_4() As String
        Get
            Return CType(Me("Kategorie_7_3_4"),String)
        End Get
        Set
            Me("Kategorie_7_3_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of a two-variant group, like 7_2: only _1 and _2 exist for Kellerwandeinbindung.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerwandeinbindung")>  _
    Public Property Kategorie_7_4() As String
        Get
            Return CType(Me("Kategorie_7_4"),String)
        End Get
        Set
            Me("Kategorie_7_4") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerwandeinbindung - Monolithisch")>  _
    Public Property Kategorie_7_4_1() As String
        Get
            Return CType(Me("Kategorie_7_4_1"),String)
        End Get
        Set
            ' As with every setter here, the new value lives only in memory until Save runs on the
            ' settings instance.
            Me("Kategorie_7_4_1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerwandeinbindung - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_4_2() As String
        Get
            Return CType(Me("Kategorie_7_4_2"),String)
        End Get
        Set
            Me("Kategorie_7_4_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the four Kellerdecke variants, _1 through _4.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerdecke")>  _
    Public Property Kategorie_7_5() As String
        Get
            Return CType(Me("Kategorie_7_5"),String)
        End Get
        Set
            Me("Kategorie_7_5") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The default follows the _1 pattern: parent text, ' - ', then 'Monolithisch'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerdecke - Monolithisch")>  _
    Public Property Kategorie_7_5_1() As String
        Get
            Return CType(Me("Kategorie_7_5_1"),String)
        End Get
        Set
            Me("Kategorie_7_5_1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerdecke - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_5_2() As String
        Get
            Return CType(Me("Kategorie_7_5_2"),String)
        End Get
        Set
            Me("Kategorie_7_5_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The _3 slot holds the 'Zweischalige Bauweise' variant, as in the 7_3 group.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerdecke - Zweischalige Bauweise")>  _
    Public Property Kategorie_7_5_3() As String
        Get
            Return CType(Me("Kategorie_7_5_3"),String)
        End Get
        Set
            Me("Kategorie_7_5_3") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerdecke - Holzbauweise")>  _
    Public Property Kategorie_7_5_4() As String
        Get
            Return CType(Me("Kategorie_7_5_4"),String)
        End Get
        Set
            Me("Kategorie_7_5_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the four Tiefgaragendecke variants, laid out the same way as the 7_5 group.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Tiefgaragendecke")>  _
    Public Property Kategorie_7_6() As String
        Get
            Return CType(Me("Kategorie_7_6"),String)
        End Get
        Set
            Me("Kategorie_7_6") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Tiefgaragendecke - Monolithisch")>  _
    Public Property Kategorie_7_6_1() As String
        Get
            ' A missing or renamed key literal here would throw on the first read, not when the
            ' class is loaded.
            Return CType(Me("Kategorie_7_6_1"),String)
        End Get
        Set
            Me("Kategorie_7_6_1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Tiefgaragendecke - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_6_2() As String
        Get
            Return CType(Me("Kategorie_7_6_2"),String)
        End Get
        Set
            Me("Kategorie_7_6_2") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Tiefgaragendecke - Zweischalige Bauweise")>  _
    Public Property Kategorie_7_6_3() As String
        Get
            Return CType(Me("Kategorie_7_6_3"),String)
        End Get
        Set
            Me("Kategorie_7_6_3") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Last Tiefgaragendecke variant; _4 again holds the 'Holzbauweise' text.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Tiefgaragendecke - Holzbauweise")>  _
    Public Property Kategorie_7_6_4() As String
        Get
            Return CType(Me("Kategorie_7_6_4"),String)
        End Get
        Set
            Me("Kategorie_7_6_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Innenwand does not follow the naming pattern of the other groups. Its seven children, _1 to
    ''' _7, are distinct phrases rather than parent text plus ' - ' and a variant, for example
    ''' 'Innenwand an Dach' for _7 and 'Kellerinnenwände' for _4. The same suffix digit therefore
    ''' does not give the same variant here.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwand")>  _
    Public Property Kategorie_7_7() As String
        Get
            Return CType(Me("Kategorie_7_7"),String)
        End Get
        Set
            Me("Kategorie_7_7") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Default 'Innenwand auf Bodenplatte' has no ' - ' separator, unlike the _1 children of the
    ''' other groups.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwand auf Bodenplatte")>  _
    Public Property Kategorie_7_7_1() As String
        Get
            Return CType(Me("Kategorie_7_7_1"),String)
        End Get
        Set
            Me("Kategorie_7_7_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The _2 slot here is 'Innenwand an Kellerdecke', not an 'Außengedämmte Bauweise' variant.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwand an Kellerdecke")>  _
    Public Property Kategorie_7_7_2() As String
        Get
            Return CType(Me("Kategorie_7_7_2"),String)
        End Get
        Set
            Me("Kategorie_7_7_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Default names a junction with the Tiefgaragendecke, whose own labels are the 7_6 settings
    ''' above; the two are not linked in code.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwand an Tiefgaragendecke")>  _
    Public Property Kategorie_7_7_3() As String
        Get
            Return CType(Me("Kategorie_7_7_3"),String)
        End Get
        Set
            Me("Kategorie_7_7_3") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The default 'Kellerinnenwände' does not begin with the parent text at all.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Kellerinnenwände")>  _
    Public Property Kategorie_7_7_4() As String
        Get
            Return CType(Me("Kategorie_7_7_4"),String)
        End Get
        Set
            Me("Kategorie_7_7_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Fifth Innenwand child; it is stored and defaulted independently like the others.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwandeinbindungen an Außenwand")>  _
    Public Property Kategorie_7_7_5() As String
        Get
            Return CType(Me("Kategorie_7_7_5"),String)
        End Get
        Set
            Me("Kategorie_7_7_5") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Sixth Innenwand child; its default mentions the upper floor slab in plain text, and no
    ''' reference to the 7_9 settings exists.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwand an obere Geschossdecke")>  _
    Public Property Kategorie_7_7_6() As String
        Get
            Return CType(Me("Kategorie_7_7_6"),String)
        End Get
        Set
            Me("Kategorie_7_7_6") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Last of the seven Innenwand children declared here.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Innenwand an Dach")>  _
    Public Property Kategorie_7_7_7() As String
        Get
            Return CType(Me("Kategorie_7_7_7"),String)
        End Get
        Set
            Me("Kategorie_7_7_7") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The comma in the default is ordinary text; the value is a single string, not a list.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Terrassentür, unterkellerte Gebäude")>  _
    Public Property Kategorie_7_8() As String
        Get
            Return CType(Me("Kategorie_7_8"),String)
        End Get
        Set
            Me("Kategorie_7_8") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The child default repeats the full parent text, comma included, before ' - Monolithisch'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Terrassentür, unterkellerte Gebäude - Monolithisch")>  _
    Public Property Kategorie_7_8_1() As String
        Get
            Return CType(Me("Kategorie_7_8_1"),String)
        End Get
        Set
            Me("Kategorie_7_8_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Second and last Terrassentür variant; the 7_8 group has two children, like 7_2 and 7_4.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Terrassentür, unterkellerte Gebäude - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_8_2() As String
        Get
            Return CType(Me("Kategorie_7_8_2"),String)
        End Get
        Set
            Me("Kategorie_7_8_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the Geschossdecke variants _1, _2 and _4 declared below.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Geschossdecke")>  _
    Public Property Kategorie_7_9() As String
        Get
            Return CType(Me("Kategorie_7_9"),String)
        End Get
        Set
            Me("Kategorie_7_9") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Geschossdecke - Monolithisch")>  _
    Public Property Kategorie_7_9_1() As String
        Get
            ' Read path is identical to the other settings; only the key differs.
            Return CType(Me("Kategorie_7_9_1"),String)
        End Get
        Set
            Me("Kategorie_7_9_1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Geschossdecke - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_9_2() As String
        Get
            Return CType(Me("Kategorie_7_9_2"),String)
        End Get
        Set
            Me("Kategorie_7_9_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Holzbauweise uses the _4 suffix, matching the _4 variant of the other groups.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Geschossdecke - Holzbauweise")>  _
    Public Property Kategorie_7_9_4() As String
        Get
            Return CType(Me("Kategorie_7_9_4"),String)
        End Get
        Set
            Me("Kategorie_7_9_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the four Auskragende Geschossdecke variants, _1 through _4.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auskragende Geschossdecke")>  _
    Public Property Kategorie_7_10() As String
        Get
            Return CType(Me("Kategorie_7_10"),String)
        End Get
        Set
            ' Setting this parent does not cascade to the 7_10 children; each must be assigned
            ' separately if both should change.
            Me("Kategorie_7_10") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auskragende Geschossdecke - Monolithisch")>  _
    Public Property Kategorie_7_10_1() As String
        Get
            Return CType(Me("Kategorie_7_10_1"),String)
        End Get
        Set
            Me("Kategorie_7_10_1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auskragende Geschossdecke - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_10_2() As String
        Get
            Return CType(Me("Kategorie_7_10_2"),String)
        End Get
        Set
            Me("Kategorie_7_10_2") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The _3 slot is again 'Zweischalige Bauweise'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auskragende Geschossdecke - Zweischalige Bauweise")>  _
    Public Property Kategorie_7_10_3() As String
        Get
            Return CType(Me("Kategorie_7_10_3"),String)
        End Get
        Set
            Me("Kategorie_7_10_3") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auskragende Geschossdecke - Holzbauweise")>  _
    Public Property Kategorie_7_10_4() As String
        Get
            Return CType(Me("Kategorie_7_10_4"),String)
        End Get
        Set
            Me("Kategorie_7_10_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the four Zurückspringende Geschossdecke variants, with the same slot layout as
    ''' 7_10.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Zurückspringende Geschossdecke")>  _
    Public Property Kategorie_7_11() As String
        Get
            Return CType(Me("Kategorie_7_11"),String)
        End Get
        Set
            Me("Kategorie_7_11") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Zurückspringende Geschossdecke - Monolithisch")>  _
    Public Property Kategorie_7_11_1() As String
        Get
            Return CType(Me("Kategorie_7_11_1"),String)
        End Get
        Set
            Me("Kategorie_7_11_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Follows the _2 pattern: parent text plus ' - Außengedämmte Bauweise'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Zurückspringende Geschossdecke - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_11_2() As String
        Get
            Return CType(Me("Kategorie_7_11_2"),String)
        End Get
        Set
            Me("Kategorie_7_11_2") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Zurückspringende Geschossdecke - Zweischalige Bauweise")>  _
    Public Property Kategorie_7_11_3() As String
        Get
            Return CType(Me("Kategorie_7_11_3"),String)
        End Get
        Set
            Me("Kategorie_7_11_3") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Last Zurückspringende variant, the _4 'Holzbauweise' text.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Zurückspringende Geschossdecke - Holzbauweise")>  _
    Public Property Kategorie_7_11_4() As String
        Get
            Return CType(Me("Kategorie_7_11_4"),String)
        End Get
        Set
            Me("Kategorie_7_11_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the four Balkonplatte variants, _1 through _4.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Balkonplatte")>  _
    Public Property Kategorie_7_12() As String
        Get
            Return CType(Me("Kategorie_7_12"),String)
        End Get
        Set
            Me("Kategorie_7_12") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Balkonplatte - Monolithisch")>  _
    Public Property Kategorie_7_12_1() As String
        Get
            Return CType(Me("Kategorie_7_12_1"),String)
        End Get
        Set
            Me("Kategorie_7_12_1") = value
        End Set
    End Property
    
    ''' <summary>
    ''' The _2 variant; it can hold user text while the parent still returns its default.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Balkonplatte - Außengedämmte Bauweise")>  _
    Public Property Kategorie_7_12_2() As String
        Get
            Return CType(Me("Kategorie_7_12_2"),String)
        End Get
        Set
            Me("Kategorie_7_12_2") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Balkonplatte - Zweischalige Bauweise")>  _
    Public Property Kategorie_7_12_3() As String
        Get
            Return CType(Me("Kategorie_7_12_3"),String)
        End Get
        Set
            Me("Kategorie_7_12_3") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Last Balkonplatte variant.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Balkonplatte - Holzbauweise")>  _
    Public Property Kategorie_7_12_4() As String
        Get
            Return CType(Me("Kategorie_7_12_4"),String)
        End Get
        Set
            Me("Kategorie_7_12_4") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Parent of the Fensterbrüstung group; only the _1 child is declared in this class.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Fensterbrüstung")>  _
    Public Property Kategorie_7_13() As String
        Get
            Return CType(Me("Kategorie_7_13"),String)
        End Get
        Set
            Me("Kategorie_7_13") = value
        End Set
    End Property
    
    ''' <summary>
    ''' Default follows the _1 pattern: 'Fensterbrüstung' plus ' - Monolithisch'.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Fensterbrüstung - Monolithisch")>  _
    Public Property Kategorie_7_13_1() As String
        Get
            Return CType(Me("Kategorie_7_13_1"),String)
        End Get
        Set
            ' Like every setter in this class, this updates only the in-memory settings instance;
            ' if Save never runs, the change is lost when the process ends.
            Me("Kategorie_7_13_1") = value
        End Set
    End Property
    
End Class
End Namespace
