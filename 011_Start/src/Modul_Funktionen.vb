' Builds and decodes integer codes that stand for numbered sections 7.2 to 7.28 and their
' subsections. The fill function puts the top-level sections into a combo box and attaches each
' item's code to it as VB6-style item data. The two lookup functions turn a code back into its
' outline number text or its label text. A code is the digits 70, then the section number, then
' two more digits for a subsection, so 702 is 7.2, 7010 is 7.10 and 701002 is 7.10.2. Every code
' the combo box stores is also accepted by both lookups, so an item's data can be passed straight
' to them, and both return an empty string for any code they do not list.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
''' <summary>
''' None of the three functions keeps state between calls; each works only from its arguments and
''' the My.Settings label entries, read through MySprache.
''' </summary>
Module Modul_Funktionen
    ''' <summary>
    ''' Appends the category list to the given combo box when Typ is 1; no other Typ value adds
    ''' anything. Items.Add appends, but SetItemData addresses the fixed indices 0 to 27. The box
    ''' must therefore be empty before the call, or the codes end up attached to entries other than
    ''' the ones just added.
    ''' </summary>
    Public Function Auswahl_Kategorie_fuellen(ByVal Combo_Kategorie As System.Windows.Forms.ComboBox, ByVal Typ As Integer)
        Try
            ' Case Is = 1 is a plain equality test on Typ, so Typ values that are not listed fall
            ' through without touching the combo box.
            Select Case Typ
                Case Is = 1
                    ' Entry 0 is the neutral choice. Its text is the Kategorie_0 setting with no
                    ' section prefix and its code is 0, which the Gliederung lookup shows as "-"
                    ' and the Bezeichnung lookup resolves to the same Kategorie_0 text.
                    Combo_Kategorie.Items.Add(MySprache(My.Settings.Kategorie_0))
                    ' SetItemData from the VB6 compatibility layer stores an integer alongside the
                    ' item at that index. Each call must follow the Add that created the index,
                    ' because the index refers to an item already in the list.
                    VB6.SetItemData(Combo_Kategorie, 0, 0)
                    ' Display text is the outline number, a dash and the label. For example, "7.2
                    ' - " is followed by MySprache of Kategorie_7_2, and the code 702 set next is
                    ' 70 followed by the section number 2.
                    Combo_Kategorie.Items.Add("7.2 - " & MySprache(My.Settings.Kategorie_7_2))
                    VB6.SetItemData(Combo_Kategorie, 1, 702)
                    Combo_Kategorie.Items.Add("7.3 - " & MySprache(My.Settings.Kategorie_7_3))
                    VB6.SetItemData(Combo_Kategorie, 2, 703)
                    Combo_Kategorie.Items.Add("7.4 - " & MySprache(My.Settings.Kategorie_7_4))
                    VB6.SetItemData(Combo_Kategorie, 3, 704)
                    Combo_Kategorie.Items.Add("7.5 - " & MySprache(My.Settings.Kategorie_7_5))
                    VB6.SetItemData(Combo_Kategorie, 4, 705)
                    Combo_Kategorie.Items.Add("7.6 - " & MySprache(My.Settings.Kategorie_7_6))
                    VB6.SetItemData(Combo_Kategorie, 5, 706)
                    Combo_Kategorie.Items.Add("7.7 - " & MySprache(My.Settings.Kategorie_7_7))
                    VB6.SetItemData(Combo_Kategorie, 6, 707)
                    Combo_Kategorie.Items.Add("7.8 - " & MySprache(My.Settings.Kategorie_7_8))
                    VB6.SetItemData(Combo_Kategorie, 7, 708)
                    Combo_Kategorie.Items.Add("7.9 - " & MySprache(My.Settings.Kategorie_7_9))
                    VB6.SetItemData(Combo_Kategorie, 8, 709)
                    ' From 7.10 on the section number has two digits, so the code is 70 followed
                    ' by 10, giving 7010 rather than 710. The code is built by joining digits, not
                    ' by arithmetic on the section number.
                    Combo_Kategorie.Items.Add("7.10 - " & MySprache(My.Settings.Kategorie_7_10))
                    VB6.SetItemData(Combo_Kategorie, 9, 7010)
                    Combo_Kategorie.Items.Add("7.11 - " & MySprache(My.Settings.Kategorie_7_11))
                    VB6.SetItemData(Combo_Kategorie, 10, 7011)
                    Combo_Kategorie.Items.Add("7.12 - " & MySprache(My.Settings.Kategorie_7_12))
                    VB6.SetItemData(Combo_Kategorie, 11, 7012)
                    Combo_Kategorie.Items.Add("7.13 - " & MySprache(My.Settings.Kategorie_7_13))
                    VB6.SetItemData(Combo_Kategorie, 12, 7013)
                    Combo_Kategorie.Items.Add("7.14 - " & MySprache(My.Settings.Kategorie_7_14))
                    VB6.SetItemData(Combo_Kategorie, 13, 7014)
                    Combo_Kategorie.Items.Add("7.15 - " & MySprache(My.Settings.Kategorie_7_15))
                    VB6.SetItemData(Combo_Kategorie, 14, 7015)
                    Combo_Kategorie.Items.Add("7.16 - " & MySprache(My.Settings.Kategorie_7_16))
                    VB6.SetItemData(Combo_Kategorie, 15, 7016)
                    Combo_Kategorie.Items.Add("7.17 - " & MySprache(My.Settings.Kategorie_7_17))
                    VB6.SetItemData(Combo_Kategorie, 16, 7017)
                    Combo_Kategorie.Items.Add("7.18 - " & MySprache(My.Settings.Kategorie_7_18))
                    VB6.SetItemData(Combo_Kategorie, 17, 7018)
                    Combo_Kategorie.Items.Add("7.19 - " & MySprache(My.Settings.Kategorie_7_19))
                    VB6.SetItemData(Combo_Kategorie, 18, 7019)
                    Combo_Kategorie.Items.Add("7.20 - " & MySprache(My.Settings.Kategorie_7_20))
                    VB6.SetItemData(Combo_Kategorie, 19, 7020)
                    Combo_Kategorie.Items.Add("7.21 - " & MySprache(My.Settings.Kategorie_7_21))
                    VB6.SetItemData(Combo_Kategorie, 20, 7021)
                    Combo_Kategorie.Items.Add("7.22 - " & MySprache(My.Settings.Kategorie_7_22))
                    VB6.SetItemData(Combo_Kategorie, 21, 7022)
                    Combo_Kategorie.Items.Add("7.23 - " & MySprache(My.Settings.Kategorie_7_23))
                    VB6.SetItemData(Combo_Kategorie, 22, 7023)
                    Combo_Kategorie.Items.Add("7.24 - " & MySprache(My.Settings.Kategorie_7_24))
                    VB6.SetItemData(Combo_Kategorie, 23, 7024)
                    Combo_Kategorie.Items.Add("7.25 - " & MySprache(My.Settings.Kategorie_7_25))
                    VB6.SetItemData(Combo_Kategorie, 24, 7025)
                    Combo_Kategorie.Items.Add("7.26 - " & MySprache(My.Settings.Kategorie_7_26))
                    VB6.SetItemData(Combo_Kategorie, 25, 7026)
                    Combo_Kategorie.Items.Add("7.27 - " & MySprache(My.Settings.Kategorie_7_27))
                    VB6.SetItemData(Combo_Kategorie, 26, 7027)
                    Combo_Kategorie.Items.Add("7.28 - " & MySprache(My.Settings.Kategorie_7_28))
                    ' Last entry, at index 27 with code 7028. The list holds 28 items at indices 0
                    ' to 27 with no gaps, and only top-level sections appear in it, no subsection
                    ' codes.
                    VB6.SetItemData(Combo_Kategorie, 27, 7028)
                Case Is = 2

            End Select
        Catch ex As Exception
            ' Any exception is shown to the user in a message box and then swallowed. Items added
            ' before the failure stay in the combo box, so a failed fill can leave a partial list
            ' and the caller gets no error.
            MessageBox.Show(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Turns a section code into its outline number text by a fixed lookup; for example, 701002
    ''' matches its own Case and returns "7.10.2", and 70301 returns "7.3.1". The Bezeichnung lookup
    ''' accepts exactly the same set of codes, so one code gives both the number and the label.
    ''' </summary>
    Public Function Auswahl_Abschnitt_Beiblatt_2_auswerten_Gliederung(ByVal Abschnitt_Beiblatt_2 As Integer) As String
        ' Default for unlisted codes. A code that matches no Case, such as 70903 or a negative
        ' value, leaves Result empty, and the function returns an empty string instead of raising
        ' an error.
        Dim Result As String = ""
        Select Case Abschnitt_Beiblatt_2
            ' Code 0, the combo box's neutral first entry, is shown as a dash instead of a number.
            Case Is = 0
                Result = "-"
            Case Is = 702
                Result = "7.2"
            ' A subsection code adds two digits to its section code: 702 followed by 01 gives
            ' 70201 for 7.2.1. The subsection's leading zero is part of the code but not of the
            ' text.
            Case Is = 70201
                Result = "7.2.1"
            Case Is = 70202
                Result = "7.2.2"
            Case Is = 703
                Result = "7.3"
            Case Is = 70301
                Result = "7.3.1"
            Case Is = 70302
                Result = "7.3.2"
            Case Is = 70303
                Result = "7.3.3"
            Case Is = 70304
                Result = "7.3.4"
            Case Is = 704
                Result = "7.4"
            Case Is = 70401
                Result = "7.4.1"
            Case Is = 70402
                Result = "7.4.2"
            Case Is = 705
                Result = "7.5"
            Case Is = 70501
                Result = "7.5.1"
            Case Is = 70502
                Result = "7.5.2"
            Case Is = 70503
                Result = "7.5.3"
            Case Is = 70504
                Result = "7.5.4"
            Case Is = 706
                Result = "7.6"
            Case Is = 70601
                Result = "7.6.1"
            Case Is = 70602
                Result = "7.6.2"
            Case Is = 70603
                Result = "7.6.3"
            Case Is = 70604
                Result = "7.6.4"
            Case Is = 707
                Result = "7.7"
            Case Is = 70701
                Result = "7.7.1"
            Case Is = 70702
                Result = "7.7.2"
            Case Is = 70703
                Result = "7.7.3"
            Case Is = 70704
                Result = "7.7.4"
            Case Is = 70705
                Result = "7.7.5"
            Case Is = 70706
                Result = "7.7.6"
            Case Is = 70707
                Result = "7.7.7"
            Case Is = 708
                Result = "7.8"
            Case Is = 70801
                Result = "7.8.1"
            Case Is = 70802
                Result = "7.8.2"
            Case Is = 709
                Result = "7.9"
            Case Is = 70901
                Result = "7.9.1"
            Case Is = 70902
                Result = "7.9.2"
            ' Section 7.9 lists only subsections 1, 2 and 4, so 70903 is not matched and yields an
            ' empty string.
            Case Is = 70904
                Result = "7.9.4"
            ' Two-digit sections follow the same scheme with a four-digit section code, so 7010 is
            ' 7.10. Their subsection codes have six digits, for example 701001 for 7.10.1.
            Case Is = 7010
                Result = "7.10"
            Case Is = 701001
                Result = "7.10.1"
            Case Is = 701002
                Result = "7.10.2"
            Case Is = 701003
                Result = "7.10.3"
            Case Is = 701004
                Result = "7.10.4"
            Case Is = 7011
                Result = "7.11"
            Case Is = 701101
                Result = "7.11.1"
            Case Is = 701102
                Result = "7.11.2"
            Case Is = 701103
                Result = "7.11.3"
            Case Is = 701104
                Result = "7.11.4"
            Case Is = 7012
                Result = "7.12"
            Case Is = 701201
                Result = "7.12.1"
            Case Is = 701202
                Result = "7.12.2"
            Case Is = 701203
                Result = "7.12.3"
            Case Is = 701204
                Result = "7.12.4"
            Case Is = 7013
                Result = "7.13"
            Case Is = 701301
                Result = "7.13.1"
            Case Is = 701302
                Result = "7.13.2"
            Case Is = 701303
                Result = "7.13.3"
            Case Is = 701304
                Result = "7.13.4"
            Case Is = 7014
                Result = "7.14"
            Case Is = 701401
                Result = "7.14.1"
            Case Is = 701402
                Result = "7.14.2"
            Case Is = 701403
                Result = "7.14.3"
            Case Is = 701404
                Result = "7.14.4"
            Case Is = 7015
                Result = "7.15"
            Case Is = 701501
                Result = "7.15.1"
            Case Is = 701502
                Result = "7.15.2"
            Case Is = 701503
                Result = "7.15.3"
            Case Is = 701504
                Result = "7.15.4"
            Case Is = 7016
                Result = "7.16"
            Case Is = 701601
                Result = "7.16.1"
            Case Is = 701602
                Result = "7.16.2"
            Case Is = 701603
                Result = "7.16.3"
            Case Is = 701604
                Result = "7.16.4"
            Case Is = 7017
                Result = "7.17"
            Case Is = 701701
                Result = "7.17.1"
            Case Is = 701702
                Result = "7.17.2"
            Case Is = 701703
                Result = "7.17.3"
            Case Is = 701704
                Result = "7.17.4"
            Case Is = 7018
                Result = "7.18"
            Case Is = 701801
                Result = "7.18.1"
            Case Is = 701802
                Result = "7.18.2"
            Case Is = 701803
                Result = "7.18.3"
            Case Is = 701804
                Result = "7.18.4"
            Case Is = 7019
                Result = "7.19"
            Case Is = 701901
                Result = "7.19.1"
            Case Is = 701902
                Result = "7.19.2"
            Case Is = 701903
                Result = "7.19.3"
            Case Is = 701904
                Result = "7.19.4"
            Case Is = 7020
                Result = "7.20"
            Case Is = 702001
                Result = "7.20.1"
            Case Is = 702002
                Result = "7.20.2"
            Case Is = 702003
                Result = "7.20.3"
            Case Is = 702004
                Result = "7.20.4"
            Case Is = 7021
                Result = "7.21"
            Case Is = 702101
                Result = "7.21.1"
            Case Is = 702102
                Result = "7.21.2"
            Case Is = 702103
                Result = "7.21.3"
            Case Is = 702104
                Result = "7.21.4"
            ' Section 7.22 has no subsection codes in this lookup; only 7022 itself is recognised.
            Case Is = 7022
                Result = "7.22"
            Case Is = 7023
                Result = "7.23"
            Case Is = 702301
                Result = "7.23.1"
            Case Is = 702302
                Result = "7.23.2"
            Case Is = 702303
                Result = "7.23.3"
            Case Is = 702304
                Result = "7.23.4"
            Case Is = 7024
                Result = "7.24"
            ' For 7.24, 7.25 and 7.26 only subsection 4 is listed, so a code such as 702401
            ' returns an empty string.
            Case Is = 702404
                Result = "7.24.4"
            Case Is = 7025
                Result = "7.25"
            Case Is = 702504
                Result = "7.25.4"
            Case Is = 7026
                Result = "7.26"
            Case Is = 702604
                Result = "7.26.4"
            Case Is = 7027
                Result = "7.27"
            Case Is = 702701
                Result = "7.27.1"
            Case Is = 702704
                Result = "7.27.4"
            Case Is = 7028
                Result = "7.28"
            ' Section 7.28 has only subsection 2. The largest code, 702802, is well within the
            ' Integer range of the parameter.
            Case Is = 702802
                Result = "7.28.2"
        End Select
        ' Single exit point. Result is either the matched outline text or the empty default.
        Return Result
    End Function
    ''' <summary>
    ''' Uses the same code set as the Gliederung lookup but returns label text. Each code maps to
    ''' the My.Settings entry whose name repeats the outline number with underscores, for example
    ''' 70201 to Kategorie_7_2_1, passed through MySprache. For a top-level code this is the same
    ''' text the fill function placed after the dash in the combo box.
    ''' </summary>
    Public Function Auswahl_Abschnitt_Beiblatt_2_auswerten_Bezeichnung(ByVal Abschnitt_Beiblatt_2 As Integer) As String
        ' An unlisted code leaves this empty, so the caller gets an empty label rather than an
        ' exception, and MySprache is not called at all in that case.
        Dim Result As String = ""
        Select Case Abschnitt_Beiblatt_2
            ' Code 0 maps to Kategorie_0, matching the text of the combo box's first entry, while
            ' the number lookup gives "-" for the same code.
            Case Is = 0
                Result = MySprache(My.Settings.Kategorie_0)
            Case Is = 702
                Result = MySprache(My.Settings.Kategorie_7_2)
            Case Is = 70201
                Result = MySprache(My.Settings.Kategorie_7_2_1)
            Case Is = 70202
                Result = MySprache(My.Settings.Kategorie_7_2_2)
            Case Is = 703
                Result = MySprache(My.Settings.Kategorie_7_3)
            Case Is = 70301
                Result = MySprache(My.Settings.Kategorie_7_3_1)
            Case Is = 70302
                Result = MySprache(My.Settings.Kategorie_7_3_2)
            Case Is = 70303
                Result = MySprache(My.Settings.Kategorie_7_3_3)
            Case Is = 70304
                Result = MySprache(My.Settings.Kategorie_7_3_4)
            Case Is = 704
                Result = MySprache(My.Settings.Kategorie_7_4)
            Case Is = 70401
                Result = MySprache(My.Settings.Kategorie_7_4_1)
            Case Is = 70402
                Result = MySprache(My.Settings.Kategorie_7_4_2)
            Case Is = 705
                Result = MySprache(My.Settings.Kategorie_7_5)
            Case Is = 70501
                Result = MySprache(My.Settings.Kategorie_7_5_1)
            Case Is = 70502
                Result = MySprache(My.Settings.Kategorie_7_5_2)
            Case Is = 70503
                Result = MySprache(My.Settings.Kategorie_7_5_3)
            Case Is = 70504
                Result = MySprache(My.Settings.Kategorie_7_5_4)
            Case Is = 706
                Result = MySprache(My.Settings.Kategorie_7_6)
            Case Is = 70601
                Result = MySprache(My.Settings.Kategorie_7_6_1)
            Case Is = 70602
                Result = MySprache(My.Settings.Kategorie_7_6_2)
            Case Is = 70603
                Result = MySprache(My.Settings.Kategorie_7_6_3)
            Case Is = 70604
                Result = MySprache(My.Settings.Kategorie_7_6_4)
            Case Is = 707
                Result = MySprache(My.Settings.Kategorie_7_7)
            Case Is = 70701
                Result = MySprache(My.Settings.Kategorie_7_7_1)
            Case Is = 70702
                Result = MySprache(My.Settings.Kategorie_7_7_2)
            Case Is = 70703
                Result = MySprache(My.Settings.Kategorie_7_7_3)
            Case Is = 70704
                Result = MySprache(My.Settings.Kategorie_7_7_4)
            Case Is = 70705
                Result = MySprache(My.Settings.Kategorie_7_7_5)
            Case Is = 70706
                Result = MySprache(My.Settings.Kategorie_7_7_6)
            Case Is = 70707
                Result = MySprache(My.Settings.Kategorie_7_7_7)
            Case Is = 708
                Result = MySprache(My.Settings.Kategorie_7_8)
            Case Is = 70801
                Result = MySprache(My.Settings.Kategorie_7_8_1)
            Case Is = 70802
                Result = MySprache(My.Settings.Kategorie_7_8_2)
            Case Is = 709
                Result = MySprache(My.Settings.Kategorie_7_9)
            Case Is = 70901
                Result = MySprache(My.Settings.Kategorie_7_9_1)
            Case Is = 70902
                Result = MySprache(My.Settings.Kategorie_7_9_2)
            Case Is = 70904
                Result = MySprache(My.Settings.Kategorie_7_9_4)
            ' Codes 7010 to 7028 and their six-digit subsection codes follow the same pattern as
            ' the three-digit sections above. The setting name uses the two-digit section number,
            ' for example Kategorie_7_10_1 for 701001.
            Case Is = 7010
                Result = MySprache(My.Settings.Kategorie_7_10)
            Case Is = 701001
                Result = MySprache(My.Settings.Kategorie_7_10_1)
            Case Is = 701002
                Result = MySprache(My.Settings.Kategorie_7_10_2)
            Case Is = 701003
                Result = MySprache(My.Settings.Kategorie_7_10_3)
            Case Is = 701004
                Result = MySprache(My.Settings.Kategorie_7_10_4)
            Case Is = 7011
                Result = MySprache(My.Settings.Kategorie_7_11)
            Case Is = 701101
                Result = MySprache(My.Settings.Kategorie_7_11_1)
            Case Is = 701102
                Result = MySprache(My.Settings.Kategorie_7_11_2)
            Case Is = 701103
                Result = MySprache(My.Settings.Kategorie_7_11_3)
            Case Is = 701104
                Result = MySprache(My.Settings.Kategorie_7_11_4)
            Case Is = 7012
                Result = MySprache(My.Settings.Kategorie_7_12)
            Case Is = 701201
                Result = MySprache(My.Settings.Kategorie_7_12_1)
            Case Is = 701202
                Result = MySprache(My.Settings.Kategorie_7_12_2)
            Case Is = 701203
                Result = MySprache(My.Settings.Kategorie_7_12_3)
            Case Is = 701204
                Result = MySprache(My.Settings.Kategorie_7_12_4)
            Case Is = 7013
                Result = MySprache(My.Settings.Kategorie_7_13)
            Case Is = 701301
                Result = MySprache(My.Settings.Kategorie_7_13_1)
            Case Is = 701302
                Result = MySprache(My.Settings.Kategorie_7_13_2)
            Case Is = 701303
                Result = MySprache(My.Settings.Kategorie_7_13_3)
            Case Is = 701304
                Result = MySprache(My.Settings.Kategorie_7_13_4)
            Case Is = 7014
                Result = MySprache(My.Settings.Kategorie_7_14)
            Case Is = 701401
                Result = MySprache(My.Settings.Kategorie_7_14_1)
            Case Is = 701402
                Result = MySprache(My.Settings.Kategorie_7_14_2)
            Case Is = 701403
                Result = MySprache(My.Settings.Kategorie_7_14_3)
            Case Is = 701404
                Result = MySprache(My.Settings.Kategorie_7_14_4)
            Case Is = 7015
                Result = MySprache(My.Settings.Kategorie_7_15)
            Case Is = 701501
                Result = MySprache(My.Settings.Kategorie_7_15_1)
            Case Is = 701502
                Result = MySprache(My.Settings.Kategorie_7_15_2)
            Case Is = 701503
                Result = MySprache(My.Settings.Kategorie_7_15_3)
            Case Is = 701504
                Result = MySprache(My.Settings.Kategorie_7_15_4)
            Case Is = 7016
                Result = MySprache(My.Settings.Kategorie_7_16)
            Case Is = 701601
                Result = MySprache(My.Settings.Kategorie_7_16_1)
            Case Is = 701602
                Result = MySprache(My.Settings.Kategorie_7_16_2)
            Case Is = 701603
                Result = MySprache(My.Settings.Kategorie_7_16_3)
            Case Is = 701604
                Result = MySprache(My.Settings.Kategorie_7_16_4)
            Case Is = 7017
                Result = MySprache(My.Settings.Kategorie_7_17)
            Case Is = 701701
                Result = MySprache(My.Settings.Kategorie_7_17_1)
            Case Is = 701702
                Result = MySprache(My.Settings.Kategorie_7_17_2)
            Case Is = 701703
                Result = MySprache(My.Settings.Kategorie_7_17_3)
            Case Is = 701704
                Result = MySprache(My.Settings.Kategorie_7_17_4)
            Case Is = 7018
                Result = MySprache(My.Settings.Kategorie_7_18)
            Case Is = 701801
                Result = MySprache(My.Settings.Kategorie_7_18_1)
            Case Is = 701802
                Result = MySprache(My.Settings.Kategorie_7_18_2)
            Case Is = 701803
                Result = MySprache(My.Settings.Kategorie_7_18_3)
            Case Is = 701804
                Result = MySprache(My.Settings.Kategorie_7_18_4)
            Case Is = 7019
                Result = MySprache(My.Settings.Kategorie_7_19)
            Case Is = 701901
                Result = MySprache(My.Settings.Kategorie_7_19_1)
            Case Is = 701902
                Result = MySprache(My.Settings.Kategorie_7_19_2)
            Case Is = 701903
                Result = MySprache(My.Settings.Kategorie_7_19_3)
            Case Is = 701904
                Result = MySprache(My.Settings.Kategorie_7_19_4)
            Case Is = 7020
                Result = MySprache(My.Settings.Kategorie_7_20)
            Case Is = 702001
                Result = MySprache(My.Settings.Kategorie_7_20_1)
            Case Is = 702002
                Result = MySprache(My.Settings.Kategorie_7_20_2)
            Case Is = 702003
                Result = MySprache(My.Settings.Kategorie_7_20_3)
            Case Is = 702004
                Result = MySprache(My.Settings.Kategorie_7_20_4)
            Case Is = 7021
                Result = MySprache(My.Settings.Kategorie_7_21)
            Case Is = 702101
                Result = MySprache(My.Settings.Kategorie_7_21_1)
            Case Is = 702102
                Result = MySprache(My.Settings.Kategorie_7_21_2)
            Case Is = 702103
                Result = MySprache(My.Settings.Kategorie_7_21_3)
            Case Is = 702104
                Result = MySprache(My.Settings.Kategorie_7_21_4)
            Case Is = 7022
                Result = MySprache(My.Settings.Kategorie_7_22)
            Case Is = 7023
                Result = MySprache(My.Settings.Kategorie_7_23)
            Case Is = 702301
                Result = MySprache(My.Settings.Kategorie_7_23_1)
            Case Is = 702302
                Result = MySprache(My.Settings.Kategorie_7_23_2)
            Case Is = 702303
                Result = MySprache(My.Settings.Kategorie_7_23_3)
            Case Is = 702304
                Result = MySprache(My.Settings.Kategorie_7_23_4)
            Case Is = 7024
                Result = MySprache(My.Settings.Kategorie_7_24)
            Case Is = 702404
                Result = MySprache(My.Settings.Kategorie_7_24_4)
            Case Is = 7025
                Result = MySprache(My.Settings.Kategorie_7_25)
            Case Is = 702504
                Result = MySprache(My.Settings.Kategorie_7_25_4)
            Case Is = 7026
                Result = MySprache(My.Settings.Kategorie_7_26)
            Case Is = 702604
                Result = MySprache(My.Settings.Kategorie_7_26_4)
            Case Is = 7027
                Result = MySprache(My.Settings.Kategorie_7_27)
            Case Is = 702701
                Result = MySprache(My.Settings.Kategorie_7_27_1)
            Case Is = 702704
                Result = MySprache(My.Settings.Kategorie_7_27_4)
            Case Is = 7028
                Result = MySprache(My.Settings.Kategorie_7_28)
            ' Last recognised code. Any other value falls through with the empty default,
            ' including subsection numbers that the number lookup also leaves out, such as 702801.
            Case Is = 702802
                Result = MySprache(My.Settings.Kategorie_7_28_2)
        End Select
        ' Only the matched Case reads a setting and calls MySprache, so each call reads at most
        ' one label entry.
        Return Result
    End Function
End Module
End Namespace
