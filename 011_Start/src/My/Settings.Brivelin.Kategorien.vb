' Declares user-scoped string settings that hold editable text labels: category names for
' construction details with their building-method variants, a print message, a form caption and
' three source labels. Every property reads and writes the ApplicationSettingsBase indexer under a
' key identical to its own name. Its DefaultSettingValueAttribute supplies the text until a user
' value has been stored. Values are loaded from the settings provider on first access, and the
' setters change them only in memory; they reach the per-user store when Save is called on the
' settings instance. Reset restores the attribute defaults, and Reload drops unsaved edits by
' rereading the store.
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Each suffixed Kategorie property holds its own independent string. Its default repeats a
        ''' parent label, then " - ", then a building-method phrase. Editing a parent label such as
        ''' Kategorie_7_14 therefore leaves the stored text of Kategorie_7_14_1 through
        ''' Kategorie_7_14_4 unchanged, and the two can differ after a user edits only one of them.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterbrüstung - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_13_2() As String
            Get
                ' CType turns the Object returned by the indexer into String. On the first access
                ' to any setting, the indexer loads the provider's values for this class and
                ' caches them. Later reads of this and the other properties come from that cache
                ' until Reload is called.
                Return CType(Me("Kategorie_7_13_2"),String)
            End Get
            Set
                ' Assigning through the indexer first raises SettingChanging, where a handler may
                ' cancel the change, and then PropertyChanged. The new text only marks this value
                ' as changed in memory; it is written to the per-user store once Save runs.
                Me("Kategorie_7_13_2") = value
            End Set
        End Property

        ''' <summary>
        ''' In every suffixed default of this file, _1 pairs with "Monolithisch", _2 with
        ''' "Außengedämmte Bauweise", _3 with "Zweischalige Bauweise" and _4 with "Holzbauweise".
        ''' For example, Kategorie_7_13_3 has the default "Fensterbrüstung - Zweischalige Bauweise".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterbrüstung - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_13_3() As String
            Get
                ' The key string must match the property name character for character. The base
                ' class builds its list of settings from the declared properties, and the indexer
                ' throws SettingsPropertyNotFoundException for a name it does not know. Renaming
                ' the property without renaming this string would break both accessors.
                Return CType(Me("Kategorie_7_13_3"),String)
            End Get
            Set
                ' The setter stores the value exactly as passed, with no trimming and no
                ' comparison against the parent label's text. Any consistency between a parent
                ' label and its variants rests entirely on whoever assigns them.
                Me("Kategorie_7_13_3") = value
            End Set
        End Property

        ''' <summary>
        ''' UserScopedSetting makes the value per-user and writable. The provider saves it with each
        ''' user's own settings rather than with the application's, so two users of the same
        ''' installation can keep different labels.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterbrüstung - Holzbauweise")>  _
        Public Property Kategorie_7_13_4() As String
            Get
                ' Every group from Kategorie_7_13 through Kategorie_7_27 in this file ends with a
                ' _4 property whose default ends in "Holzbauweise". That is the only suffix that
                ' appears in all of those groups.
                Return CType(Me("Kategorie_7_13_4"),String)
            End Get
            Set
                Me("Kategorie_7_13_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_14 carries only the parent label "Fensterlaibung". The four properties after
        ''' it extend that text with " - " and one building-method phrase each. For example,
        ''' Kategorie_7_14_2 defaults to "Fensterlaibung - Außengedämmte Bauweise".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterlaibung")>  _
        Public Property Kategorie_7_14() As String
            Get
                ' Before any value for this key has been saved, the provider finds no stored entry
                ' and the getter returns the attribute text "Fensterlaibung". After Save, the
                ' stored text wins even if the attribute default is later edited in code.
                Return CType(Me("Kategorie_7_14"),String)
            End Get
            Set
                ' Setters mark only their own value as changed. When several labels are edited
                ' together, a single Save after all the assignments writes every changed value at
                ' once.
                Me("Kategorie_7_14") = value
            End Set
        End Property

        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over these accessors when only user code is
        ''' being debugged. It has no effect on what is read or stored.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterlaibung - Monolithisch")>  _
        Public Property Kategorie_7_14_1() As String
            Get
                Return CType(Me("Kategorie_7_14_1"),String)
            End Get
            Set
                ' A SettingChanging handler sees SettingName "Kategorie_7_14_1" and NewValue set
                ' to the assigned text. If the handler sets Cancel to True, the old value stays in
                ' place and PropertyChanged is not raised for this assignment.
                Me("Kategorie_7_14_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterlaibung - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_14_2() As String
            Get
                ' Like every getter here, this one returns the cached text directly. A change made
                ' to the store by another process is not seen until Reload clears the cache.
                Return CType(Me("Kategorie_7_14_2"),String)
            End Get
            Set
                Me("Kategorie_7_14_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterlaibung - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_14_3() As String
            Get
                Return CType(Me("Kategorie_7_14_3"),String)
            End Get
            Set
                Me("Kategorie_7_14_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fensterlaibung - Holzbauweise")>  _
        Public Property Kategorie_7_14_4() As String
            Get
                Return CType(Me("Kategorie_7_14_4"),String)
            End Get
            Set
                Me("Kategorie_7_14_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_15 begins the "Fenstersturz" group. It follows the same layout as the two
        ''' groups before it: a parent label, then _1 to _4 variants built from that label and the
        ''' four building-method phrases.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fenstersturz")>  _
        Public Property Kategorie_7_15() As String
            Get
                ' After Reset is called on the settings object, this getter returns "Fenstersturz"
                ' again. Any edited text for this key is discarded together with the other user
                ' values.
                Return CType(Me("Kategorie_7_15"),String)
            End Get
            Set
                Me("Kategorie_7_15") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fenstersturz - Monolithisch")>  _
        Public Property Kategorie_7_15_1() As String
            Get
                ' The getter does not fall back to the parent label. Kategorie_7_15_1 reads only
                ' its own key and returns its own stored or default text, "Fenstersturz -
                ' Monolithisch".
                Return CType(Me("Kategorie_7_15_1"),String)
            End Get
            Set
                Me("Kategorie_7_15_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fenstersturz - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_15_2() As String
            Get
                Return CType(Me("Kategorie_7_15_2"),String)
            End Get
            Set
                Me("Kategorie_7_15_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fenstersturz - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_15_3() As String
            Get
                Return CType(Me("Kategorie_7_15_3"),String)
            End Get
            Set
                Me("Kategorie_7_15_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fenstersturz - Holzbauweise")>  _
        Public Property Kategorie_7_15_4() As String
            Get
                Return CType(Me("Kategorie_7_15_4"),String)
            End Get
            Set
                Me("Kategorie_7_15_4") = value
            End Set
        End Property

        ''' <summary>
        ''' The parenthesised part "(Wandfläche zugeschlagen)" belongs to the label itself and is
        ''' repeated in front of each variant phrase. It is the only text that separates this group
        ''' from the Kategorie_7_17 group.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Wandfläche zugeschlagen)")>  _
        Public Property Kategorie_7_16() As String
            Get
                Return CType(Me("Kategorie_7_16"),String)
            End Get
            Set
                Me("Kategorie_7_16") = value
            End Set
        End Property

        ''' <summary>
        ''' Variant defaults are built by plain concatenation. Here the result is "Rollladenkasten
        ''' (Wandfläche zugeschlagen) - Monolithisch", the full parent label followed by " -
        ''' Monolithisch".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Wandfläche zugeschlagen) - Monolithisch")>  _
        Public Property Kategorie_7_16_1() As String
            Get
                Return CType(Me("Kategorie_7_16_1"),String)
            End Get
            Set
                Me("Kategorie_7_16_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Wandfläche zugeschlagen) - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_16_2() As String
            Get
                Return CType(Me("Kategorie_7_16_2"),String)
            End Get
            Set
                Me("Kategorie_7_16_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Wandfläche zugeschlagen) - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_16_3() As String
            Get
                Return CType(Me("Kategorie_7_16_3"),String)
            End Get
            Set
                Me("Kategorie_7_16_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Wandfläche zugeschlagen) - Holzbauweise")>  _
        Public Property Kategorie_7_16_4() As String
            Get
                Return CType(Me("Kategorie_7_16_4"),String)
            End Get
            Set
                Me("Kategorie_7_16_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_17 differs from Kategorie_7_16 only by "Fensterfläche" in place of
        ''' "Wandfläche" inside the parentheses. The two groups are kept apart solely by their
        ''' distinct keys, so copying a property between them needs both the name and the key string
        ''' changed.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Fensterfläche zugeschlagen)")>  _
        Public Property Kategorie_7_17() As String
            Get
                Return CType(Me("Kategorie_7_17"),String)
            End Get
            Set
                Me("Kategorie_7_17") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Fensterfläche zugeschlagen) - Monolithisch")>  _
        Public Property Kategorie_7_17_1() As String
            Get
                Return CType(Me("Kategorie_7_17_1"),String)
            End Get
            Set
                Me("Kategorie_7_17_1") = value
            End Set
        End Property

        ''' <summary>
        ''' The same suffix carries the same phrase across groups. Kategorie_7_17_2 ends in
        ''' "Außengedämmte Bauweise", just as Kategorie_7_16_2 does.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Fensterfläche zugeschlagen) - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_17_2() As String
            Get
                Return CType(Me("Kategorie_7_17_2"),String)
            End Get
            Set
                Me("Kategorie_7_17_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Fensterfläche zugeschlagen) - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_17_3() As String
            Get
                Return CType(Me("Kategorie_7_17_3"),String)
            End Get
            Set
                Me("Kategorie_7_17_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Rollladenkasten (Fensterfläche zugeschlagen) - Holzbauweise")>  _
        Public Property Kategorie_7_17_4() As String
            Get
                Return CType(Me("Kategorie_7_17_4"),String)
            End Get
            Set
                Me("Kategorie_7_17_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_18 starts the "Giebelwand" group. It again has a full set of four variants,
        ''' one for each building-method phrase.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Giebelwand")>  _
        Public Property Kategorie_7_18() As String
            Get
                Return CType(Me("Kategorie_7_18"),String)
            End Get
            Set
                Me("Kategorie_7_18") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Giebelwand - Monolithisch")>  _
        Public Property Kategorie_7_18_1() As String
            Get
                ' The indexer is the only path to the value. A caller that builds the key
                ' "Kategorie_7_18_1" as a string and reads Me(...) directly gets the same text as
                ' this property.
                Return CType(Me("Kategorie_7_18_1"),String)
            End Get
            Set
                Me("Kategorie_7_18_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Giebelwand - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_18_2() As String
            Get
                Return CType(Me("Kategorie_7_18_2"),String)
            End Get
            Set
                Me("Kategorie_7_18_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Giebelwand - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_18_3() As String
            Get
                Return CType(Me("Kategorie_7_18_3"),String)
            End Get
            Set
                Me("Kategorie_7_18_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Giebelwand - Holzbauweise")>  _
        Public Property Kategorie_7_18_4() As String
            Get
                Return CType(Me("Kategorie_7_18_4"),String)
            End Get
            Set
                Me("Kategorie_7_18_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_19 holds "Ortgang", and its four variants follow the pattern of parent
        ''' label, " - " and phrase. For example, _3 gives "Ortgang - Zweischalige Bauweise".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ortgang")>  _
        Public Property Kategorie_7_19() As String
            Get
                Return CType(Me("Kategorie_7_19"),String)
            End Get
            Set
                Me("Kategorie_7_19") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ortgang - Monolithisch")>  _
        Public Property Kategorie_7_19_1() As String
            Get
                Return CType(Me("Kategorie_7_19_1"),String)
            End Get
            Set
                Me("Kategorie_7_19_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ortgang - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_19_2() As String
            Get
                Return CType(Me("Kategorie_7_19_2"),String)
            End Get
            Set
                Me("Kategorie_7_19_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ortgang - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_19_3() As String
            Get
                Return CType(Me("Kategorie_7_19_3"),String)
            End Get
            Set
                Me("Kategorie_7_19_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ortgang - Holzbauweise")>  _
        Public Property Kategorie_7_19_4() As String
            Get
                Return CType(Me("Kategorie_7_19_4"),String)
            End Get
            Set
                Me("Kategorie_7_19_4") = value
            End Set
        End Property

        ''' <summary>
        ''' The "Flachdach" group under Kategorie_7_20 has all four variants, _1 through _4, each
        ''' with the parent label as its prefix.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Flachdach")>  _
        Public Property Kategorie_7_20() As String
            Get
                Return CType(Me("Kategorie_7_20"),String)
            End Get
            Set
                Me("Kategorie_7_20") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Flachdach - Monolithisch")>  _
        Public Property Kategorie_7_20_1() As String
            Get
                Return CType(Me("Kategorie_7_20_1"),String)
            End Get
            Set
                Me("Kategorie_7_20_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Flachdach - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_20_2() As String
            Get
                Return CType(Me("Kategorie_7_20_2"),String)
            End Get
            Set
                Me("Kategorie_7_20_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Flachdach - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_20_3() As String
            Get
                Return CType(Me("Kategorie_7_20_3"),String)
            End Get
            Set
                Me("Kategorie_7_20_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Flachdach - Holzbauweise")>  _
        Public Property Kategorie_7_20_4() As String
            Get
                Return CType(Me("Kategorie_7_20_4"),String)
            End Get
            Set
                Me("Kategorie_7_20_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_21, Kategorie_7_22 and Kategorie_7_23 hold three roof labels, "Pfettendach",
        ''' "Sparrendach" and "Pultdach". Each of them has all four variants declared in this file.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfettendach")>  _
        Public Property Kategorie_7_21() As String
            Get
                Return CType(Me("Kategorie_7_21"),String)
            End Get
            Set
                Me("Kategorie_7_21") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfettendach - Monolithisch")>  _
        Public Property Kategorie_7_21_1() As String
            Get
                Return CType(Me("Kategorie_7_21_1"),String)
            End Get
            Set
                Me("Kategorie_7_21_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfettendach - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_21_2() As String
            Get
                Return CType(Me("Kategorie_7_21_2"),String)
            End Get
            Set
                Me("Kategorie_7_21_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfettendach - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_21_3() As String
            Get
                Return CType(Me("Kategorie_7_21_3"),String)
            End Get
            Set
                Me("Kategorie_7_21_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfettendach - Holzbauweise")>  _
        Public Property Kategorie_7_21_4() As String
            Get
                Return CType(Me("Kategorie_7_21_4"),String)
            End Get
            Set
                Me("Kategorie_7_21_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_22 holds "Sparrendach". Its variants are independent keys, so resetting or
        ''' editing one of them never touches the others.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sparrendach")>  _
        Public Property Kategorie_7_22() As String
            Get
                Return CType(Me("Kategorie_7_22"),String)
            End Get
            Set
                Me("Kategorie_7_22") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sparrendach - Monolithisch")>  _
        Public Property Kategorie_7_22_1() As String
            Get
                Return CType(Me("Kategorie_7_22_1"),String)
            End Get
            Set
                Me("Kategorie_7_22_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sparrendach - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_22_2() As String
            Get
                Return CType(Me("Kategorie_7_22_2"),String)
            End Get
            Set
                Me("Kategorie_7_22_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sparrendach - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_22_3() As String
            Get
                Return CType(Me("Kategorie_7_22_3"),String)
            End Get
            Set
                Me("Kategorie_7_22_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sparrendach - Holzbauweise")>  _
        Public Property Kategorie_7_22_4() As String
            Get
                Return CType(Me("Kategorie_7_22_4"),String)
            End Get
            Set
                Me("Kategorie_7_22_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_23 holds "Pultdach" and is the last group in this file that has all four
        ''' variants. The groups after it declare fewer suffixes.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pultdach")>  _
        Public Property Kategorie_7_23() As String
            Get
                Return CType(Me("Kategorie_7_23"),String)
            End Get
            Set
                Me("Kategorie_7_23") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pultdach - Monolithisch")>  _
        Public Property Kategorie_7_23_1() As String
            Get
                Return CType(Me("Kategorie_7_23_1"),String)
            End Get
            Set
                Me("Kategorie_7_23_1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pultdach - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_23_2() As String
            Get
                Return CType(Me("Kategorie_7_23_2"),String)
            End Get
            Set
                Me("Kategorie_7_23_2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pultdach - Zweischalige Bauweise")>  _
        Public Property Kategorie_7_23_3() As String
            Get
                Return CType(Me("Kategorie_7_23_3"),String)
            End Get
            Set
                Me("Kategorie_7_23_3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pultdach - Holzbauweise")>  _
        Public Property Kategorie_7_23_4() As String
            Get
                Return CType(Me("Kategorie_7_23_4"),String)
            End Get
            Set
                Me("Kategorie_7_23_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Only a _4 variant follows Kategorie_7_24 in this file. Its default "Gaube -
        ''' Holzbauweise" still keeps the parent-plus-phrase pattern.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gaube")>  _
        Public Property Kategorie_7_24() As String
            Get
                Return CType(Me("Kategorie_7_24"),String)
            End Get
            Set
                Me("Kategorie_7_24") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gaube - Holzbauweise")>  _
        Public Property Kategorie_7_24_4() As String
            Get
                Return CType(Me("Kategorie_7_24_4"),String)
            End Get
            Set
                Me("Kategorie_7_24_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_25, "Dachflächenfenster", is followed only by its _4 variant, just as the
        ''' group before it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dachflächenfenster")>  _
        Public Property Kategorie_7_25() As String
            Get
                Return CType(Me("Kategorie_7_25"),String)
            End Get
            Set
                Me("Kategorie_7_25") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dachflächenfenster - Holzbauweise")>  _
        Public Property Kategorie_7_25_4() As String
            Get
                Return CType(Me("Kategorie_7_25_4"),String)
            End Get
            Set
                Me("Kategorie_7_25_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_26, "Lichtkuppeln", likewise has only a _4 variant here, with the default
        ''' "Lichtkuppeln - Holzbauweise".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lichtkuppeln")>  _
        Public Property Kategorie_7_26() As String
            Get
                Return CType(Me("Kategorie_7_26"),String)
            End Get
            Set
                Me("Kategorie_7_26") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Lichtkuppeln - Holzbauweise")>  _
        Public Property Kategorie_7_26_4() As String
            Get
                Return CType(Me("Kategorie_7_26_4"),String)
            End Get
            Set
                Me("Kategorie_7_26_4") = value
            End Set
        End Property

        ''' <summary>
        ''' The "First" group under Kategorie_7_27 declares two variants in this file, _1 with
        ''' "Monolithisch" and _4 with "Holzbauweise". The suffix numbers are not renumbered to
        ''' close the gap.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("First")>  _
        Public Property Kategorie_7_27() As String
            Get
                Return CType(Me("Kategorie_7_27"),String)
            End Get
            Set
                Me("Kategorie_7_27") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("First - Monolithisch")>  _
        Public Property Kategorie_7_27_1() As String
            Get
                Return CType(Me("Kategorie_7_27_1"),String)
            End Get
            Set
                Me("Kategorie_7_27_1") = value
            End Set
        End Property

        ''' <summary>
        ''' Because the suffix keeps its meaning, _4 still means "Holzbauweise" here even though _2
        ''' and _3 are absent from this group in this file.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("First - Holzbauweise")>  _
        Public Property Kategorie_7_27_4() As String
            Get
                Return CType(Me("Kategorie_7_27_4"),String)
            End Get
            Set
                Me("Kategorie_7_27_4") = value
            End Set
        End Property

        ''' <summary>
        ''' Kategorie_7_28, "Pfosten-Riegel-Konstruktionen", is followed only by _2 in this file.
        ''' Its default is the parent label plus " - Außengedämmte Bauweise".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfosten-Riegel-Konstruktionen")>  _
        Public Property Kategorie_7_28() As String
            Get
                Return CType(Me("Kategorie_7_28"),String)
            End Get
            Set
                Me("Kategorie_7_28") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Pfosten-Riegel-Konstruktionen - Außengedämmte Bauweise")>  _
        Public Property Kategorie_7_28_2() As String
            Get
                Return CType(Me("Kategorie_7_28_2"),String)
            End Get
            Set
                Me("Kategorie_7_28_2") = value
            End Set
        End Property

        ''' <summary>
        ''' This default is one string made of pipe-separated segments: a sentence, then the digits
        ''' 2 to 8, then a trailing pipe. Splitting it on "|" would give nine parts, the last of
        ''' them empty because of that trailing pipe. An edited value has to keep the separators for
        ''' any reader that splits it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("KfW-Wärmebrückenbewertung wird gedruckt.|2|3|4|5|6|7|8|")>  _
        Public Property Meldung_Drucken_19() As String
            Get
                ' The getter returns the whole string, pipes included. It does no splitting and no
                ' checking of the segment count.
                Return CType(Me("Meldung_Drucken_19"),String)
            End Get
            Set
                Me("Meldung_Drucken_19") = value
            End Set
        End Property

        ''' <summary>
        ''' The caption stored here has the same opening words as the sentence at the start of
        ''' Meldung_Drucken_19. The two are separate keys, so editing one leaves the other
        ''' unchanged.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("KfW-Wärmebrückenbewertung")>  _
        Public Property Beschriftung_KFW_Formblatt() As String
            Get
                Return CType(Me("Beschriftung_KFW_Formblatt"),String)
            End Get
            Set
                Me("Beschriftung_KFW_Formblatt") = value
            End Set
        End Property

        ''' <summary>
        ''' The default text is "Energieeffizienzstufe", the same word that ends the property name.
        ''' Like the other labels, it can be changed per user and saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Energieeffizienzstufe")>  _
        Public Property Beschriftung_Energieeffizienzstufe() As String
            Get
                Return CType(Me("Beschriftung_Energieeffizienzstufe"),String)
            End Get
            Set
                Me("Beschriftung_Energieeffizienzstufe") = value
            End Set
        End Property

        ''' <summary>
        ''' The three Beschriftung_Quelle defaults share the form abbreviation, "=", explanation.
        ''' For example, splitting "EB=eigene Berechnung" at the first "=" would give "EB" and
        ''' "eigene Berechnung".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("EB=eigene Berechnung")>  _
        Public Property Beschriftung_Quelle_0() As String
            Get
                Return CType(Me("Beschriftung_Quelle_0"),String)
            End Get
            Set
                Me("Beschriftung_Quelle_0") = value
            End Set
        End Property

        ''' <summary>
        ''' The Quelle suffixes run 0, 1, 2. This one defaults to "WBK=Wärmebrückenkatalog", which
        ''' uses the same "=" layout as its two siblings.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("WBK=Wärmebrückenkatalog")>  _
        Public Property Beschriftung_Quelle_1() As String
            Get
                Return CType(Me("Beschriftung_Quelle_1"),String)
            End Get
            Set
                Me("Beschriftung_Quelle_1") = value
            End Set
        End Property

        ''' <summary>
        ''' Beschriftung_Quelle_2 completes the three source labels with
        ''' "WBV=Wärmebrückenveröffentlichung". The setter below stores a replacement with or
        ''' without the "=" separator.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("WBV=Wärmebrückenveröffentlichung")>  _
        Public Property Beschriftung_Quelle_2() As String
            Get
                Return CType(Me("Beschriftung_Quelle_2"),String)
            End Get
            Set
                ' As with every setter in this class, the assignment goes only into the in-memory
                ' settings. The edited label is lost at exit unless Save is called first.
                Me("Beschriftung_Quelle_2") = value
            End Set
        End Property
    End Class
End Namespace
