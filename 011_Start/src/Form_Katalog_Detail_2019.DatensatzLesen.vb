' Fills the form's XML_ fields and arrays from a stored record, one section, key and text value
' per call. Each entry passes through an outer Select Case on the section and an inner one on the
' key. Five sections are known: Allgemein for single values, Bauteil for up to ten fixed layers,
' Variablen for up to four variables with their material lists, UWert for three set-ups, and Psi.
' Scaled values are divided on entry, by 1000 in every section except Psi, which uses 100000.
' Array indices come from the literal key text everywhere except Psi, where four indices are cut
' out of the key string from the right. The sub returns nothing, and its only results are the
' filled form fields.
Imports combit.ListLabel27
Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinTabControl

Namespace Start
Partial Public Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies one stored value, picked out by section (Bereich) and key (Typ), into the matching
    ''' XML_ working field of the form. One call handles exactly one value, so a record is read by
    ''' calling this once per entry. No case reads another field, so the order of those calls does
    ''' not matter. A key that matches no case is dropped without any message.
    ''' </summary>
    Sub Datensatz_Lesen(ByVal Bereich As String, ByVal Nr As Single, ByVal Typ As String, ByVal Wert As String)

        ' Every conversion of Wert happens inside this block. If a text cannot be turned into a
        ' number, or an assignment fails, the exception ends in the message box below. The sub
        ' then returns normally, so the caller cannot tell that the value was not stored.
        Try

            ' Sections are matched against fixed literals. An unknown Bereich falls through every
            ' case, and its value is ignored.
            Select Case Bereich
                ' Component-wide entries. Each key here writes one plain field rather than an
                ' array slot. A second call with the same key replaces the first value, so the
                ' last entry read for a key is the one that stays.
                Case "Allgemein"
                    ' Every section has its own inner Select Case, so a key only counts within its
                    ' section. "Text" sent with Bereich "Bauteil" finds no case there and is
                    ' dropped, even though the same key is valid under "Allgemein".
                    Select Case Typ
                        ' The literals in this block are all distinct, so only one case can ever
                        ' match and the order of the cases has no effect. A new key can be added
                        ' anywhere in the list without changing how the existing keys behave.
                        Case "Bauteiltyp"
                            XML_Allgemein_Bauteiltyp = Wert
                        ' Four Allgemein keys carry scaled numbers: ReferenzwertBeiblatt and the
                        ' three Bauelement keys. Every other key in this section is assigned as it
                        ' was read.
                        Case "ReferenzwertBeiblatt"
                            ' Numbers in the record are stored multiplied by 1000 and are divided
                            ' on the way in, so a stored "1250" becomes 1.25. Wert is text, so VB
                            ' converts it to a number before dividing. Text that is not a number
                            ' throws and lands in the catch.
                            XML_Allgemein_Referenzwert = Wert / 1000
                        ' Not divided, so a stored "2" is assigned as it is and not as 0.002.
                        ' Writing this key multiplied by 1000 would change the value that comes
                        ' back.
                        Case "KategorieBeiblatt"
                            XML_Allgemein_Kategorie = Wert
                        Case "BauelementTyp"
                            ' BauelementTyp is divided by 1000 like the measured values, while
                            ' Bauteiltyp and KategorieBeiblatt are kept as they are. For the value
                            ' to read back unchanged, it has to be written multiplied by 1000.
                            XML_Allgemein_Bauelement_Typ = Wert / 1000
                        ' Example: a stored "480" becomes 0.48. The division needs a number, so
                        ' text that cannot be read as one raises the exception before the
                        ' assignment runs, and the field keeps whatever an earlier call put there.
                        Case "BauelementWert"
                            XML_Allgemein_Bauelement_Wert = Wert / 1000
                        ' The sign passes through both the conversion and the division, so a
                        ' stored "-50" becomes -0.05.
                        Case "BauelementKorrekturwert"
                            ' Example: a stored "1000" becomes 1, and a stored "0" stays 0.
                            XML_Allgemein_Bauelement_Korrekturwert = Wert / 1000
                        ' Randbedingung, the four Bauteilname parts and both text fields are
                        ' copied without any scaling or conversion.
                        Case "Randbedingung"
                            ' Randbedingung is not divided, so numeric text here is assigned
                            ' exactly as read.
                            XML_Allgemein_Randbedingung = Wert
                        ' The name arrives in up to four parts, each in its own field. This sub
                        ' does not join them, and a part that the record does not carry leaves its
                        ' field untouched.
                        Case "Bauteilname-1"
                            XML_Allgemein_Bauteilname_1 = Wert
                        Case "Bauteilname-2"
                            XML_Allgemein_Bauteilname_2 = Wert
                        Case "Bauteilname-3"
                            XML_Allgemein_Bauteilname_3 = Wert
                        ' Bauteilname-4 is the highest part. A key such as "Bauteilname-5" matches
                        ' no case and is dropped.
                        Case "Bauteilname-4"
                            XML_Allgemein_Bauteilname_4 = Wert
                        ' Text and TextRTF are read independently, so a record that carries only
                        ' one of them changes only that field.
                        Case "Text"
                            XML_Allgemein_Text = Wert
                        ' The RTF text is kept as a field separate from the plain Text. Neither
                        ' one is derived from the other here.
                        Case "TextRTF"
                            ' The RTF text is stored as received, and nothing here checks or
                            ' converts its markup.
                            XML_Allgemein_RTF = Wert
                    End Select

                ' The fixed layer build-up: a layer count plus up to ten layers, each with Name,
                ' Dichte, Lambda and Dicke keys.
                Case "Bauteil"
                    ' The layer number is part of each literal key, so every layer needs its own
                    ' four cases. Adding an eleventh layer means four more cases here and arrays
                    ' with room for index 11.
                    Select Case Typ
                        Case "Anzahl-Schichten"
                            ' The layer count is stored unscaled. It does not restrict which
                            ' Schicht keys are accepted: a record with count 3 that carries keys
                            ' for layers 4 to 10 still fills them.
                            XML_Bauteil_Anzahl_Schichten = Wert

                        ' Each layer has four keys. Name is copied unchanged, while Dichte, Lambda
                        ' and Dicke are divided by 1000. The layer number in the key is used as
                        ' the index, so index 0 is never written here.
                        Case "Schicht-1-Name"
                            ' Nothing in this sub clears a field before a record is read. A slot
                            ' that the current record does not name keeps whatever an earlier call
                            ' stored there. For example, layer 5 from a five-layer record survives
                            ' when the next record has only four layers.
                            XML_Bauteil_Name(1) = Wert
                        Case "Schicht-1-Dichte"
                            ' Example: a stored "1800000" becomes 1800.
                            XML_Bauteil_Dichte(1) = Wert / 1000
                        Case "Schicht-1-Lambda"
                            ' Example: a stored "870" becomes 0.87.
                            XML_Bauteil_Lambda(1) = Wert / 1000
                        Case "Schicht-1-Dicke"
                            ' Example: a stored "175" becomes 0.175.
                            XML_Bauteil_Dicke(1) = Wert / 1000

                        ' Layer 2 has the same four keys as layer 1. The digit in the key and the
                        ' array index change together here and in every later layer.
                        Case "Schicht-2-Name"
                            XML_Bauteil_Name(2) = Wert
                        Case "Schicht-2-Dichte"
                            XML_Bauteil_Dichte(2) = Wert / 1000
                        Case "Schicht-2-Lambda"
                            ' Example: a stored "40" becomes 0.04 at index 2.
                            XML_Bauteil_Lambda(2) = Wert / 1000
                        Case "Schicht-2-Dicke"
                            ' Example: a stored "240" becomes 0.24 at index 2.
                            XML_Bauteil_Dicke(2) = Wert / 1000

                        ' Layer 3 is read the same way. A record may send its layers in any order,
                        ' because each key names its own slot.
                        Case "Schicht-3-Name"
                            XML_Bauteil_Name(3) = Wert
                        Case "Schicht-3-Dichte"
                            ' Example: a stored "30000" becomes 30 at index 3.
                            XML_Bauteil_Dichte(3) = Wert / 1000
                        Case "Schicht-3-Lambda"
                            XML_Bauteil_Lambda(3) = Wert / 1000
                        ' Example: a stored "50" becomes 0.05 at index 3.
                        Case "Schicht-3-Dicke"
                            XML_Bauteil_Dicke(3) = Wert / 1000

                        ' Each layer is independent of the others. Reading layer 4 neither needs
                        ' nor checks layers 1 to 3, so a record with a gap leaves the missing
                        ' layer's slots as they were.
                        Case "Schicht-4-Name"
                            XML_Bauteil_Name(4) = Wert
                        Case "Schicht-4-Dichte"
                            XML_Bauteil_Dichte(4) = Wert / 1000
                        Case "Schicht-4-Lambda"
                            XML_Bauteil_Lambda(4) = Wert / 1000
                        Case "Schicht-4-Dicke"
                            XML_Bauteil_Dicke(4) = Wert / 1000

                        ' Layers 5 to 9 repeat the pattern without change. When editing, the
                        ' number in the key and the index in the assignment must match. Otherwise
                        ' the value lands in another layer's slot, and the named layer keeps its
                        ' old value.
                        Case "Schicht-5-Name"
                            XML_Bauteil_Name(5) = Wert
                        Case "Schicht-5-Dichte"
                            XML_Bauteil_Dichte(5) = Wert / 1000
                        Case "Schicht-5-Lambda"
                            XML_Bauteil_Lambda(5) = Wert / 1000
                        Case "Schicht-5-Dicke"
                            XML_Bauteil_Dicke(5) = Wert / 1000

                        Case "Schicht-6-Name"
                            XML_Bauteil_Name(6) = Wert
                        Case "Schicht-6-Dichte"
                            XML_Bauteil_Dichte(6) = Wert / 1000
                        Case "Schicht-6-Lambda"
                            XML_Bauteil_Lambda(6) = Wert / 1000
                        Case "Schicht-6-Dicke"
                            XML_Bauteil_Dicke(6) = Wert / 1000

                        Case "Schicht-7-Name"
                            XML_Bauteil_Name(7) = Wert
                        Case "Schicht-7-Dichte"
                            ' Example: a stored "1200000" becomes 1200 at index 7.
                            XML_Bauteil_Dichte(7) = Wert / 1000
                        Case "Schicht-7-Lambda"
                            XML_Bauteil_Lambda(7) = Wert / 1000
                        Case "Schicht-7-Dicke"
                            XML_Bauteil_Dicke(7) = Wert / 1000

                        Case "Schicht-8-Name"
                            XML_Bauteil_Name(8) = Wert
                        Case "Schicht-8-Dichte"
                            XML_Bauteil_Dichte(8) = Wert / 1000
                        Case "Schicht-8-Lambda"
                            ' Example: a stored "560" becomes 0.56 at index 8.
                            XML_Bauteil_Lambda(8) = Wert / 1000
                        Case "Schicht-8-Dicke"
                            XML_Bauteil_Dicke(8) = Wert / 1000

                        Case "Schicht-9-Name"
                            XML_Bauteil_Name(9) = Wert
                        Case "Schicht-9-Dichte"
                            XML_Bauteil_Dichte(9) = Wert / 1000
                        Case "Schicht-9-Lambda"
                            XML_Bauteil_Lambda(9) = Wert / 1000
                        Case "Schicht-9-Dicke"
                            ' Example: a stored "20" becomes 0.02 at index 9.
                            XML_Bauteil_Dicke(9) = Wert / 1000

                        ' Layer 10 is the highest layer key. A key such as "Schicht-11-Name"
                        ' matches no case and is dropped.
                        Case "Schicht-10-Name"
                            ' Keys are compared as whole strings, so "Schicht-1-Name" and
                            ' "Schicht-10-Name" never match each other's case, even though both
                            ' start with "Schicht-1".
                            XML_Bauteil_Name(10) = Wert
                        Case "Schicht-10-Dichte"
                            XML_Bauteil_Dichte(10) = Wert / 1000
                        Case "Schicht-10-Lambda"
                            XML_Bauteil_Lambda(10) = Wert / 1000
                        Case "Schicht-10-Dicke"
                            XML_Bauteil_Dicke(10) = Wert / 1000

                    End Select

                ' Up to four variables, each with its own list of materials (Baustoff). The keys
                ' listed below set how many materials each one can receive: 25 for variable 1, 15
                ' for variable 2, and 3 each for variables 3 and 4. A key for a higher material
                ' number matches no case and is ignored.
                Case "Variablen"
                    ' Each variable has three header keys, Anzahl-Baustoffe, Bezeichnung and
                    ' Tabellen-Nummer, plus six keys per material. Both the variable number and
                    ' the material number are spelled out in every literal key, so no key text is
                    ' parsed in this section.
                    Select Case Typ

                        Case "Anzahl-Variablen"
                            ' The number of variables is stored unscaled. Like the layer count, it
                            ' does not limit the per-variable keys that follow.
                            XML_Anzahl_Variablen = Wert

                        Case "Variable-1-Anzahl-Baustoffe"
                            ' This key is Variable-1-Anzahl-Baustoffe, but the field it lands in
                            ' is XML_Anzahl_Variablen_1. The value is stored unscaled, and it does
                            ' not limit which material keys are accepted.
                            XML_Anzahl_Variablen_1 = Wert

                        Case "Variable-1-Bezeichnung"
                            ' Bezeichnung and Tabellen-Nummer are copied without scaling.
                            XML_Bauteil_Bezeichnung_Variable_1 = Wert
                        ' The table number is copied as read. A stored "12" is not divided, unlike
                        ' the material numbers of the same variable.
                        Case "Variable-1-Tabellen-Nummer"
                            XML_Bauteil_Nummer_Variable_1 = Wert
                        ' Each material has six keys. Name, Kurzname and Typ are copied unchanged,
                        ' while Dichte, Lambda and Dicke are divided by 1000, as for the fixed
                        ' layers. The material number in the key is used as the index.
                        Case "Variable-1-Baustoff-1-Name"
                            ' Every variable has its own six arrays, told apart by the _Variable_1
                            ' to _Variable_4 suffix. Material 1 of variable 1 and material 1 of
                            ' variable 2 therefore never share a slot.
                            XML_Bauteil_Name_Variable_1(1) = Wert
                        ' Kurzname is a field of its own beside Name, and neither is derived from
                        ' the other here. A record without Kurzname leaves the old short name in
                        ' place.
                        Case "Variable-1-Baustoff-1-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(1) = Wert
                        ' Example: a stored "2400000" becomes 2400.
                        Case "Variable-1-Baustoff-1-Dichte"
                            XML_Bauteil_Dichte_Variable_1(1) = Wert / 1000
                        ' Example: a stored "2100" becomes 2.1.
                        Case "Variable-1-Baustoff-1-Lambda"
                            XML_Bauteil_Lambda_Variable_1(1) = Wert / 1000
                        ' Example: a stored "200" becomes 0.2.
                        Case "Variable-1-Baustoff-1-Dicke"
                            XML_Bauteil_Dicke_Variable_1(1) = Wert / 1000
                        Case "Variable-1-Baustoff-1-Typ"
                            ' The material Typ is copied without scaling, unlike BauelementTyp in
                            ' the Allgemein section.
                            XML_Bauteil_Typ_Variable_1(1) = Wert

                        ' Materials 2 to 25 repeat the keys of material 1. When cases are edited
                        ' or added, the number inside the key and the index in the assignment must
                        ' stay equal.
                        Case "Variable-1-Baustoff-2-Name"
                            XML_Bauteil_Name_Variable_1(2) = Wert
                        Case "Variable-1-Baustoff-2-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(2) = Wert
                        Case "Variable-1-Baustoff-2-Dichte"
                            XML_Bauteil_Dichte_Variable_1(2) = Wert / 1000
                        Case "Variable-1-Baustoff-2-Lambda"
                            XML_Bauteil_Lambda_Variable_1(2) = Wert / 1000
                        Case "Variable-1-Baustoff-2-Dicke"
                            XML_Bauteil_Dicke_Variable_1(2) = Wert / 1000
                        Case "Variable-1-Baustoff-2-Typ"
                            XML_Bauteil_Typ_Variable_1(2) = Wert

                        Case "Variable-1-Baustoff-3-Name"
                            XML_Bauteil_Name_Variable_1(3) = Wert
                        Case "Variable-1-Baustoff-3-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(3) = Wert
                        ' Example for material 3: Dichte "35000" becomes 35. Lambda "40" and Dicke
                        ' "100", read by the next two cases, become 0.04 and 0.1.
                        Case "Variable-1-Baustoff-3-Dichte"
                            XML_Bauteil_Dichte_Variable_1(3) = Wert / 1000
                        Case "Variable-1-Baustoff-3-Lambda"
                            XML_Bauteil_Lambda_Variable_1(3) = Wert / 1000
                        Case "Variable-1-Baustoff-3-Dicke"
                            XML_Bauteil_Dicke_Variable_1(3) = Wert / 1000
                        Case "Variable-1-Baustoff-3-Typ"
                            XML_Bauteil_Typ_Variable_1(3) = Wert

                        Case "Variable-1-Baustoff-4-Name"
                            XML_Bauteil_Name_Variable_1(4) = Wert
                        Case "Variable-1-Baustoff-4-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(4) = Wert
                        Case "Variable-1-Baustoff-4-Dichte"
                            ' Example: a stored "1400000" becomes 1400 at index 4.
                            XML_Bauteil_Dichte_Variable_1(4) = Wert / 1000
                        Case "Variable-1-Baustoff-4-Lambda"
                            XML_Bauteil_Lambda_Variable_1(4) = Wert / 1000
                        Case "Variable-1-Baustoff-4-Dicke"
                            XML_Bauteil_Dicke_Variable_1(4) = Wert / 1000
                        Case "Variable-1-Baustoff-4-Typ"
                            XML_Bauteil_Typ_Variable_1(4) = Wert

                        Case "Variable-1-Baustoff-5-Name"
                            XML_Bauteil_Name_Variable_1(5) = Wert
                        Case "Variable-1-Baustoff-5-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(5) = Wert
                        Case "Variable-1-Baustoff-5-Dichte"
                            XML_Bauteil_Dichte_Variable_1(5) = Wert / 1000
                        Case "Variable-1-Baustoff-5-Lambda"
                            XML_Bauteil_Lambda_Variable_1(5) = Wert / 1000
                        Case "Variable-1-Baustoff-5-Dicke"
                            XML_Bauteil_Dicke_Variable_1(5) = Wert / 1000
                        Case "Variable-1-Baustoff-5-Typ"
                            XML_Bauteil_Typ_Variable_1(5) = Wert

                        Case "Variable-1-Baustoff-6-Name"
                            XML_Bauteil_Name_Variable_1(6) = Wert
                        Case "Variable-1-Baustoff-6-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(6) = Wert
                        Case "Variable-1-Baustoff-6-Dichte"
                            XML_Bauteil_Dichte_Variable_1(6) = Wert / 1000
                        Case "Variable-1-Baustoff-6-Lambda"
                            XML_Bauteil_Lambda_Variable_1(6) = Wert / 1000
                        Case "Variable-1-Baustoff-6-Dicke"
                            XML_Bauteil_Dicke_Variable_1(6) = Wert / 1000
                        Case "Variable-1-Baustoff-6-Typ"
                            XML_Bauteil_Typ_Variable_1(6) = Wert

                        ' Any subset of materials may be sent. Material 7 is read even if
                        ' materials 1 to 6 never appear, and the skipped slots keep their earlier
                        ' values.
                        Case "Variable-1-Baustoff-7-Name"
                            XML_Bauteil_Name_Variable_1(7) = Wert
                        Case "Variable-1-Baustoff-7-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(7) = Wert
                        Case "Variable-1-Baustoff-7-Dichte"
                            XML_Bauteil_Dichte_Variable_1(7) = Wert / 1000
                        Case "Variable-1-Baustoff-7-Lambda"
                            XML_Bauteil_Lambda_Variable_1(7) = Wert / 1000
                        Case "Variable-1-Baustoff-7-Dicke"
                            XML_Bauteil_Dicke_Variable_1(7) = Wert / 1000
                        Case "Variable-1-Baustoff-7-Typ"
                            XML_Bauteil_Typ_Variable_1(7) = Wert

                        Case "Variable-1-Baustoff-8-Name"
                            XML_Bauteil_Name_Variable_1(8) = Wert
                        Case "Variable-1-Baustoff-8-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(8) = Wert
                        Case "Variable-1-Baustoff-8-Dichte"
                            XML_Bauteil_Dichte_Variable_1(8) = Wert / 1000
                        Case "Variable-1-Baustoff-8-Lambda"
                            XML_Bauteil_Lambda_Variable_1(8) = Wert / 1000
                        Case "Variable-1-Baustoff-8-Dicke"
                            XML_Bauteil_Dicke_Variable_1(8) = Wert / 1000
                        Case "Variable-1-Baustoff-8-Typ"
                            XML_Bauteil_Typ_Variable_1(8) = Wert

                        Case "Variable-1-Baustoff-9-Name"
                            XML_Bauteil_Name_Variable_1(9) = Wert
                        Case "Variable-1-Baustoff-9-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(9) = Wert
                        Case "Variable-1-Baustoff-9-Dichte"
                            XML_Bauteil_Dichte_Variable_1(9) = Wert / 1000
                        Case "Variable-1-Baustoff-9-Lambda"
                            XML_Bauteil_Lambda_Variable_1(9) = Wert / 1000
                        Case "Variable-1-Baustoff-9-Dicke"
                            XML_Bauteil_Dicke_Variable_1(9) = Wert / 1000
                        Case "Variable-1-Baustoff-9-Typ"
                            XML_Bauteil_Typ_Variable_1(9) = Wert

                        ' From material 10 on, the number has two digits. Whole-string comparison
                        ' keeps "Variable-1-Baustoff-1-Name" apart from
                        ' "Variable-1-Baustoff-10-Name".
                        Case "Variable-1-Baustoff-10-Name"
                            XML_Bauteil_Name_Variable_1(10) = Wert
                        Case "Variable-1-Baustoff-10-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(10) = Wert
                        Case "Variable-1-Baustoff-10-Dichte"
                            XML_Bauteil_Dichte_Variable_1(10) = Wert / 1000
                        Case "Variable-1-Baustoff-10-Lambda"
                            XML_Bauteil_Lambda_Variable_1(10) = Wert / 1000
                        Case "Variable-1-Baustoff-10-Dicke"
                            XML_Bauteil_Dicke_Variable_1(10) = Wert / 1000
                        Case "Variable-1-Baustoff-10-Typ"
                            XML_Bauteil_Typ_Variable_1(10) = Wert

                        Case "Variable-1-Baustoff-11-Name"
                            XML_Bauteil_Name_Variable_1(11) = Wert
                        Case "Variable-1-Baustoff-11-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(11) = Wert
                        Case "Variable-1-Baustoff-11-Dichte"
                            XML_Bauteil_Dichte_Variable_1(11) = Wert / 1000
                        Case "Variable-1-Baustoff-11-Lambda"
                            XML_Bauteil_Lambda_Variable_1(11) = Wert / 1000
                        Case "Variable-1-Baustoff-11-Dicke"
                            XML_Bauteil_Dicke_Variable_1(11) = Wert / 1000
                        Case "Variable-1-Baustoff-11-Typ"
                            XML_Bauteil_Typ_Variable_1(11) = Wert

                        Case "Variable-1-Baustoff-12-Name"
                            XML_Bauteil_Name_Variable_1(12) = Wert
                        Case "Variable-1-Baustoff-12-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(12) = Wert
                        Case "Variable-1-Baustoff-12-Dichte"
                            XML_Bauteil_Dichte_Variable_1(12) = Wert / 1000
                        Case "Variable-1-Baustoff-12-Lambda"
                            XML_Bauteil_Lambda_Variable_1(12) = Wert / 1000
                        Case "Variable-1-Baustoff-12-Dicke"
                            XML_Bauteil_Dicke_Variable_1(12) = Wert / 1000
                        Case "Variable-1-Baustoff-12-Typ"
                            XML_Bauteil_Typ_Variable_1(12) = Wert

                        Case "Variable-1-Baustoff-13-Name"
                            XML_Bauteil_Name_Variable_1(13) = Wert
                        Case "Variable-1-Baustoff-13-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(13) = Wert
                        Case "Variable-1-Baustoff-13-Dichte"
                            XML_Bauteil_Dichte_Variable_1(13) = Wert / 1000
                        Case "Variable-1-Baustoff-13-Lambda"
                            XML_Bauteil_Lambda_Variable_1(13) = Wert / 1000
                        Case "Variable-1-Baustoff-13-Dicke"
                            XML_Bauteil_Dicke_Variable_1(13) = Wert / 1000
                        Case "Variable-1-Baustoff-13-Typ"
                            XML_Bauteil_Typ_Variable_1(13) = Wert

                        Case "Variable-1-Baustoff-14-Name"
                            XML_Bauteil_Name_Variable_1(14) = Wert
                        Case "Variable-1-Baustoff-14-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(14) = Wert
                        Case "Variable-1-Baustoff-14-Dichte"
                            XML_Bauteil_Dichte_Variable_1(14) = Wert / 1000
                        Case "Variable-1-Baustoff-14-Lambda"
                            XML_Bauteil_Lambda_Variable_1(14) = Wert / 1000
                        Case "Variable-1-Baustoff-14-Dicke"
                            XML_Bauteil_Dicke_Variable_1(14) = Wert / 1000
                        Case "Variable-1-Baustoff-14-Typ"
                            XML_Bauteil_Typ_Variable_1(14) = Wert

                        Case "Variable-1-Baustoff-15-Name"
                            XML_Bauteil_Name_Variable_1(15) = Wert
                        Case "Variable-1-Baustoff-15-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(15) = Wert
                        Case "Variable-1-Baustoff-15-Dichte"
                            XML_Bauteil_Dichte_Variable_1(15) = Wert / 1000
                        Case "Variable-1-Baustoff-15-Lambda"
                            XML_Bauteil_Lambda_Variable_1(15) = Wert / 1000
                        Case "Variable-1-Baustoff-15-Dicke"
                            XML_Bauteil_Dicke_Variable_1(15) = Wert / 1000
                        Case "Variable-1-Baustoff-15-Typ"
                            XML_Bauteil_Typ_Variable_1(15) = Wert

                        Case "Variable-1-Baustoff-16-Name"
                            XML_Bauteil_Name_Variable_1(16) = Wert
                        Case "Variable-1-Baustoff-16-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(16) = Wert
                        Case "Variable-1-Baustoff-16-Dichte"
                            XML_Bauteil_Dichte_Variable_1(16) = Wert / 1000
                        Case "Variable-1-Baustoff-16-Lambda"
                            XML_Bauteil_Lambda_Variable_1(16) = Wert / 1000
                        Case "Variable-1-Baustoff-16-Dicke"
                            XML_Bauteil_Dicke_Variable_1(16) = Wert / 1000
                        Case "Variable-1-Baustoff-16-Typ"
                            XML_Bauteil_Typ_Variable_1(16) = Wert

                        Case "Variable-1-Baustoff-17-Name"
                            XML_Bauteil_Name_Variable_1(17) = Wert
                        Case "Variable-1-Baustoff-17-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(17) = Wert
                        Case "Variable-1-Baustoff-17-Dichte"
                            XML_Bauteil_Dichte_Variable_1(17) = Wert / 1000
                        Case "Variable-1-Baustoff-17-Lambda"
                            XML_Bauteil_Lambda_Variable_1(17) = Wert / 1000
                        Case "Variable-1-Baustoff-17-Dicke"
                            XML_Bauteil_Dicke_Variable_1(17) = Wert / 1000
                        Case "Variable-1-Baustoff-17-Typ"
                            XML_Bauteil_Typ_Variable_1(17) = Wert

                        Case "Variable-1-Baustoff-18-Name"
                            XML_Bauteil_Name_Variable_1(18) = Wert
                        Case "Variable-1-Baustoff-18-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(18) = Wert
                        Case "Variable-1-Baustoff-18-Dichte"
                            XML_Bauteil_Dichte_Variable_1(18) = Wert / 1000
                        Case "Variable-1-Baustoff-18-Lambda"
                            XML_Bauteil_Lambda_Variable_1(18) = Wert / 1000
                        Case "Variable-1-Baustoff-18-Dicke"
                            XML_Bauteil_Dicke_Variable_1(18) = Wert / 1000
                        Case "Variable-1-Baustoff-18-Typ"
                            XML_Bauteil_Typ_Variable_1(18) = Wert

                        Case "Variable-1-Baustoff-19-Name"
                            XML_Bauteil_Name_Variable_1(19) = Wert
                        Case "Variable-1-Baustoff-19-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(19) = Wert
                        Case "Variable-1-Baustoff-19-Dichte"
                            XML_Bauteil_Dichte_Variable_1(19) = Wert / 1000
                        Case "Variable-1-Baustoff-19-Lambda"
                            XML_Bauteil_Lambda_Variable_1(19) = Wert / 1000
                        Case "Variable-1-Baustoff-19-Dicke"
                            XML_Bauteil_Dicke_Variable_1(19) = Wert / 1000
                        Case "Variable-1-Baustoff-19-Typ"
                            XML_Bauteil_Typ_Variable_1(19) = Wert

                        Case "Variable-1-Baustoff-20-Name"
                            XML_Bauteil_Name_Variable_1(20) = Wert
                        Case "Variable-1-Baustoff-20-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(20) = Wert
                        Case "Variable-1-Baustoff-20-Dichte"
                            XML_Bauteil_Dichte_Variable_1(20) = Wert / 1000
                        Case "Variable-1-Baustoff-20-Lambda"
                            XML_Bauteil_Lambda_Variable_1(20) = Wert / 1000
                        Case "Variable-1-Baustoff-20-Dicke"
                            XML_Bauteil_Dicke_Variable_1(20) = Wert / 1000
                        Case "Variable-1-Baustoff-20-Typ"
                            XML_Bauteil_Typ_Variable_1(20) = Wert

                        Case "Variable-1-Baustoff-21-Name"
                            XML_Bauteil_Name_Variable_1(21) = Wert
                        Case "Variable-1-Baustoff-21-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(21) = Wert
                        Case "Variable-1-Baustoff-21-Dichte"
                            XML_Bauteil_Dichte_Variable_1(21) = Wert / 1000
                        Case "Variable-1-Baustoff-21-Lambda"
                            XML_Bauteil_Lambda_Variable_1(21) = Wert / 1000
                        Case "Variable-1-Baustoff-21-Dicke"
                            XML_Bauteil_Dicke_Variable_1(21) = Wert / 1000
                        Case "Variable-1-Baustoff-21-Typ"
                            XML_Bauteil_Typ_Variable_1(21) = Wert

                        Case "Variable-1-Baustoff-22-Name"
                            XML_Bauteil_Name_Variable_1(22) = Wert
                        Case "Variable-1-Baustoff-22-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(22) = Wert
                        Case "Variable-1-Baustoff-22-Dichte"
                            XML_Bauteil_Dichte_Variable_1(22) = Wert / 1000
                        Case "Variable-1-Baustoff-22-Lambda"
                            XML_Bauteil_Lambda_Variable_1(22) = Wert / 1000
                        Case "Variable-1-Baustoff-22-Dicke"
                            XML_Bauteil_Dicke_Variable_1(22) = Wert / 1000
                        Case "Variable-1-Baustoff-22-Typ"
                            XML_Bauteil_Typ_Variable_1(22) = Wert

                        Case "Variable-1-Baustoff-23-Name"
                            XML_Bauteil_Name_Variable_1(23) = Wert
                        Case "Variable-1-Baustoff-23-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(23) = Wert
                        Case "Variable-1-Baustoff-23-Dichte"
                            XML_Bauteil_Dichte_Variable_1(23) = Wert / 1000
                        Case "Variable-1-Baustoff-23-Lambda"
                            XML_Bauteil_Lambda_Variable_1(23) = Wert / 1000
                        Case "Variable-1-Baustoff-23-Dicke"
                            XML_Bauteil_Dicke_Variable_1(23) = Wert / 1000
                        Case "Variable-1-Baustoff-23-Typ"
                            XML_Bauteil_Typ_Variable_1(23) = Wert

                        Case "Variable-1-Baustoff-24-Name"
                            XML_Bauteil_Name_Variable_1(24) = Wert
                        Case "Variable-1-Baustoff-24-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(24) = Wert
                        Case "Variable-1-Baustoff-24-Dichte"
                            XML_Bauteil_Dichte_Variable_1(24) = Wert / 1000
                        Case "Variable-1-Baustoff-24-Lambda"
                            XML_Bauteil_Lambda_Variable_1(24) = Wert / 1000
                        Case "Variable-1-Baustoff-24-Dicke"
                            ' Example: a stored "60" becomes 0.06 at index 24.
                            XML_Bauteil_Dicke_Variable_1(24) = Wert / 1000
                        Case "Variable-1-Baustoff-24-Typ"
                            XML_Bauteil_Typ_Variable_1(24) = Wert

                        ' Material 25 is the last key for variable 1.
                        Case "Variable-1-Baustoff-25-Name"
                            XML_Bauteil_Name_Variable_1(25) = Wert
                        Case "Variable-1-Baustoff-25-Kurzname"
                            XML_Bauteil_Kurzname_Variable_1(25) = Wert
                        Case "Variable-1-Baustoff-25-Dichte"
                            XML_Bauteil_Dichte_Variable_1(25) = Wert / 1000
                        Case "Variable-1-Baustoff-25-Lambda"
                            XML_Bauteil_Lambda_Variable_1(25) = Wert / 1000
                        Case "Variable-1-Baustoff-25-Dicke"
                            XML_Bauteil_Dicke_Variable_1(25) = Wert / 1000
                        Case "Variable-1-Baustoff-25-Typ"
                            XML_Bauteil_Typ_Variable_1(25) = Wert


                        ' Variable 2 accepts materials 1 to 15 only.
                        Case "Variable-2-Anzahl-Baustoffe"
                            ' A count above 15 can be stored here, but material keys for numbers
                            ' above 15 still match no case. At most 15 materials of variable 2 are
                            ' filled.
                            XML_Anzahl_Variablen_2 = Wert

                        Case "Variable-2-Bezeichnung"
                            ' Stored in the variable-2 field only. Reading it does not touch the
                            ' Bezeichnung of any other variable.
                            XML_Bauteil_Bezeichnung_Variable_2 = Wert
                        Case "Variable-2-Tabellen-Nummer"
                            XML_Bauteil_Nummer_Variable_2 = Wert
                        ' From here on the cases mirror those of variable 1, with the _Variable_2
                        ' arrays as targets and the number 2 in every key.
                        Case "Variable-2-Baustoff-1-Name"
                            XML_Bauteil_Name_Variable_2(1) = Wert
                        Case "Variable-2-Baustoff-1-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(1) = Wert
                        Case "Variable-2-Baustoff-1-Dichte"
                            XML_Bauteil_Dichte_Variable_2(1) = Wert / 1000
                        Case "Variable-2-Baustoff-1-Lambda"
                            XML_Bauteil_Lambda_Variable_2(1) = Wert / 1000
                        Case "Variable-2-Baustoff-1-Dicke"
                            XML_Bauteil_Dicke_Variable_2(1) = Wert / 1000
                        Case "Variable-2-Baustoff-1-Typ"
                            XML_Bauteil_Typ_Variable_2(1) = Wert

                        Case "Variable-2-Baustoff-2-Name"
                            XML_Bauteil_Name_Variable_2(2) = Wert
                        Case "Variable-2-Baustoff-2-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(2) = Wert
                        Case "Variable-2-Baustoff-2-Dichte"
                            XML_Bauteil_Dichte_Variable_2(2) = Wert / 1000
                        Case "Variable-2-Baustoff-2-Lambda"
                            XML_Bauteil_Lambda_Variable_2(2) = Wert / 1000
                        Case "Variable-2-Baustoff-2-Dicke"
                            XML_Bauteil_Dicke_Variable_2(2) = Wert / 1000
                        Case "Variable-2-Baustoff-2-Typ"
                            XML_Bauteil_Typ_Variable_2(2) = Wert

                        Case "Variable-2-Baustoff-3-Name"
                            XML_Bauteil_Name_Variable_2(3) = Wert
                        Case "Variable-2-Baustoff-3-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(3) = Wert
                        Case "Variable-2-Baustoff-3-Dichte"
                            XML_Bauteil_Dichte_Variable_2(3) = Wert / 1000
                        Case "Variable-2-Baustoff-3-Lambda"
                            XML_Bauteil_Lambda_Variable_2(3) = Wert / 1000
                        Case "Variable-2-Baustoff-3-Dicke"
                            XML_Bauteil_Dicke_Variable_2(3) = Wert / 1000
                        Case "Variable-2-Baustoff-3-Typ"
                            XML_Bauteil_Typ_Variable_2(3) = Wert

                        Case "Variable-2-Baustoff-4-Name"
                            XML_Bauteil_Name_Variable_2(4) = Wert
                        Case "Variable-2-Baustoff-4-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(4) = Wert
                        Case "Variable-2-Baustoff-4-Dichte"
                            XML_Bauteil_Dichte_Variable_2(4) = Wert / 1000
                        Case "Variable-2-Baustoff-4-Lambda"
                            XML_Bauteil_Lambda_Variable_2(4) = Wert / 1000
                        Case "Variable-2-Baustoff-4-Dicke"
                            XML_Bauteil_Dicke_Variable_2(4) = Wert / 1000
                        Case "Variable-2-Baustoff-4-Typ"
                            XML_Bauteil_Typ_Variable_2(4) = Wert

                        Case "Variable-2-Baustoff-5-Name"
                            XML_Bauteil_Name_Variable_2(5) = Wert
                        Case "Variable-2-Baustoff-5-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(5) = Wert
                        Case "Variable-2-Baustoff-5-Dichte"
                            XML_Bauteil_Dichte_Variable_2(5) = Wert / 1000
                        Case "Variable-2-Baustoff-5-Lambda"
                            XML_Bauteil_Lambda_Variable_2(5) = Wert / 1000
                        Case "Variable-2-Baustoff-5-Dicke"
                            ' Example: a stored "80" becomes 0.08 at index 5.
                            XML_Bauteil_Dicke_Variable_2(5) = Wert / 1000
                        Case "Variable-2-Baustoff-5-Typ"
                            XML_Bauteil_Typ_Variable_2(5) = Wert

                        Case "Variable-2-Baustoff-6-Name"
                            XML_Bauteil_Name_Variable_2(6) = Wert
                        Case "Variable-2-Baustoff-6-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(6) = Wert
                        Case "Variable-2-Baustoff-6-Dichte"
                            XML_Bauteil_Dichte_Variable_2(6) = Wert / 1000
                        Case "Variable-2-Baustoff-6-Lambda"
                            XML_Bauteil_Lambda_Variable_2(6) = Wert / 1000
                        Case "Variable-2-Baustoff-6-Dicke"
                            XML_Bauteil_Dicke_Variable_2(6) = Wert / 1000
                        Case "Variable-2-Baustoff-6-Typ"
                            XML_Bauteil_Typ_Variable_2(6) = Wert

                        Case "Variable-2-Baustoff-7-Name"
                            XML_Bauteil_Name_Variable_2(7) = Wert
                        Case "Variable-2-Baustoff-7-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(7) = Wert
                        Case "Variable-2-Baustoff-7-Dichte"
                            XML_Bauteil_Dichte_Variable_2(7) = Wert / 1000
                        Case "Variable-2-Baustoff-7-Lambda"
                            XML_Bauteil_Lambda_Variable_2(7) = Wert / 1000
                        Case "Variable-2-Baustoff-7-Dicke"
                            XML_Bauteil_Dicke_Variable_2(7) = Wert / 1000
                        Case "Variable-2-Baustoff-7-Typ"
                            XML_Bauteil_Typ_Variable_2(7) = Wert

                        Case "Variable-2-Baustoff-8-Name"
                            XML_Bauteil_Name_Variable_2(8) = Wert
                        Case "Variable-2-Baustoff-8-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(8) = Wert
                        Case "Variable-2-Baustoff-8-Dichte"
                            XML_Bauteil_Dichte_Variable_2(8) = Wert / 1000
                        Case "Variable-2-Baustoff-8-Lambda"
                            XML_Bauteil_Lambda_Variable_2(8) = Wert / 1000
                        Case "Variable-2-Baustoff-8-Dicke"
                            XML_Bauteil_Dicke_Variable_2(8) = Wert / 1000
                        Case "Variable-2-Baustoff-8-Typ"
                            XML_Bauteil_Typ_Variable_2(8) = Wert

                        Case "Variable-2-Baustoff-9-Name"
                            XML_Bauteil_Name_Variable_2(9) = Wert
                        Case "Variable-2-Baustoff-9-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(9) = Wert
                        Case "Variable-2-Baustoff-9-Dichte"
                            XML_Bauteil_Dichte_Variable_2(9) = Wert / 1000
                        Case "Variable-2-Baustoff-9-Lambda"
                            XML_Bauteil_Lambda_Variable_2(9) = Wert / 1000
                        Case "Variable-2-Baustoff-9-Dicke"
                            XML_Bauteil_Dicke_Variable_2(9) = Wert / 1000
                        Case "Variable-2-Baustoff-9-Typ"
                            XML_Bauteil_Typ_Variable_2(9) = Wert

                        Case "Variable-2-Baustoff-10-Name"
                            XML_Bauteil_Name_Variable_2(10) = Wert
                        Case "Variable-2-Baustoff-10-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(10) = Wert
                        Case "Variable-2-Baustoff-10-Dichte"
                            XML_Bauteil_Dichte_Variable_2(10) = Wert / 1000
                        Case "Variable-2-Baustoff-10-Lambda"
                            XML_Bauteil_Lambda_Variable_2(10) = Wert / 1000
                        Case "Variable-2-Baustoff-10-Dicke"
                            XML_Bauteil_Dicke_Variable_2(10) = Wert / 1000
                        Case "Variable-2-Baustoff-10-Typ"
                            XML_Bauteil_Typ_Variable_2(10) = Wert

                        Case "Variable-2-Baustoff-11-Name"
                            XML_Bauteil_Name_Variable_2(11) = Wert
                        Case "Variable-2-Baustoff-11-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(11) = Wert
                        Case "Variable-2-Baustoff-11-Dichte"
                            XML_Bauteil_Dichte_Variable_2(11) = Wert / 1000
                        Case "Variable-2-Baustoff-11-Lambda"
                            XML_Bauteil_Lambda_Variable_2(11) = Wert / 1000
                        Case "Variable-2-Baustoff-11-Dicke"
                            XML_Bauteil_Dicke_Variable_2(11) = Wert / 1000
                        Case "Variable-2-Baustoff-11-Typ"
                            XML_Bauteil_Typ_Variable_2(11) = Wert

                        Case "Variable-2-Baustoff-12-Name"
                            XML_Bauteil_Name_Variable_2(12) = Wert
                        Case "Variable-2-Baustoff-12-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(12) = Wert
                        Case "Variable-2-Baustoff-12-Dichte"
                            XML_Bauteil_Dichte_Variable_2(12) = Wert / 1000
                        Case "Variable-2-Baustoff-12-Lambda"
                            XML_Bauteil_Lambda_Variable_2(12) = Wert / 1000
                        Case "Variable-2-Baustoff-12-Dicke"
                            XML_Bauteil_Dicke_Variable_2(12) = Wert / 1000
                        Case "Variable-2-Baustoff-12-Typ"
                            XML_Bauteil_Typ_Variable_2(12) = Wert

                        Case "Variable-2-Baustoff-13-Name"
                            XML_Bauteil_Name_Variable_2(13) = Wert
                        Case "Variable-2-Baustoff-13-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(13) = Wert
                        Case "Variable-2-Baustoff-13-Dichte"
                            XML_Bauteil_Dichte_Variable_2(13) = Wert / 1000
                        Case "Variable-2-Baustoff-13-Lambda"
                            XML_Bauteil_Lambda_Variable_2(13) = Wert / 1000
                        Case "Variable-2-Baustoff-13-Dicke"
                            XML_Bauteil_Dicke_Variable_2(13) = Wert / 1000
                        Case "Variable-2-Baustoff-13-Typ"
                            XML_Bauteil_Typ_Variable_2(13) = Wert

                        Case "Variable-2-Baustoff-14-Name"
                            XML_Bauteil_Name_Variable_2(14) = Wert
                        Case "Variable-2-Baustoff-14-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(14) = Wert
                        Case "Variable-2-Baustoff-14-Dichte"
                            XML_Bauteil_Dichte_Variable_2(14) = Wert / 1000
                        Case "Variable-2-Baustoff-14-Lambda"
                            XML_Bauteil_Lambda_Variable_2(14) = Wert / 1000
                        Case "Variable-2-Baustoff-14-Dicke"
                            XML_Bauteil_Dicke_Variable_2(14) = Wert / 1000
                        Case "Variable-2-Baustoff-14-Typ"
                            XML_Bauteil_Typ_Variable_2(14) = Wert

                        Case "Variable-2-Baustoff-15-Name"
                            XML_Bauteil_Name_Variable_2(15) = Wert
                        Case "Variable-2-Baustoff-15-Kurzname"
                            XML_Bauteil_Kurzname_Variable_2(15) = Wert
                        Case "Variable-2-Baustoff-15-Dichte"
                            XML_Bauteil_Dichte_Variable_2(15) = Wert / 1000
                        Case "Variable-2-Baustoff-15-Lambda"
                            XML_Bauteil_Lambda_Variable_2(15) = Wert / 1000
                        Case "Variable-2-Baustoff-15-Dicke"
                            ' Example: a stored "150" becomes 0.15 at index 15, the last material
                            ' slot written for variable 2.
                            XML_Bauteil_Dicke_Variable_2(15) = Wert / 1000
                        Case "Variable-2-Baustoff-15-Typ"
                            XML_Bauteil_Typ_Variable_2(15) = Wert

                        ' Variable 3 accepts materials 1 to 3 only.
                        Case "Variable-3-Anzahl-Baustoffe"
                            ' As for variable 2, the stored count may be larger than the number of
                            ' material keys. Materials 4 and above of variable 3 find no case.
                            XML_Anzahl_Variablen_3 = Wert

                        Case "Variable-3-Bezeichnung"
                            XML_Bauteil_Bezeichnung_Variable_3 = Wert
                        Case "Variable-3-Tabellen-Nummer"
                            XML_Bauteil_Nummer_Variable_3 = Wert
                        ' Variable 3 uses the same six key names per material as the larger
                        ' variables. Only its case list is shorter.
                        Case "Variable-3-Baustoff-1-Name"
                            XML_Bauteil_Name_Variable_3(1) = Wert
                        Case "Variable-3-Baustoff-1-Kurzname"
                            XML_Bauteil_Kurzname_Variable_3(1) = Wert
                        Case "Variable-3-Baustoff-1-Dichte"
                            XML_Bauteil_Dichte_Variable_3(1) = Wert / 1000
                        Case "Variable-3-Baustoff-1-Lambda"
                            XML_Bauteil_Lambda_Variable_3(1) = Wert / 1000
                        Case "Variable-3-Baustoff-1-Dicke"
                            XML_Bauteil_Dicke_Variable_3(1) = Wert / 1000
                        Case "Variable-3-Baustoff-1-Typ"
                            XML_Bauteil_Typ_Variable_3(1) = Wert

                        Case "Variable-3-Baustoff-2-Name"
                            XML_Bauteil_Name_Variable_3(2) = Wert
                        Case "Variable-3-Baustoff-2-Kurzname"
                            XML_Bauteil_Kurzname_Variable_3(2) = Wert
                        Case "Variable-3-Baustoff-2-Dichte"
                            XML_Bauteil_Dichte_Variable_3(2) = Wert / 1000
                        Case "Variable-3-Baustoff-2-Lambda"
                            XML_Bauteil_Lambda_Variable_3(2) = Wert / 1000
                        Case "Variable-3-Baustoff-2-Dicke"
                            XML_Bauteil_Dicke_Variable_3(2) = Wert / 1000
                        Case "Variable-3-Baustoff-2-Typ"
                            XML_Bauteil_Typ_Variable_3(2) = Wert

                        Case "Variable-3-Baustoff-3-Name"
                            XML_Bauteil_Name_Variable_3(3) = Wert
                        Case "Variable-3-Baustoff-3-Kurzname"
                            XML_Bauteil_Kurzname_Variable_3(3) = Wert
                        Case "Variable-3-Baustoff-3-Dichte"
                            XML_Bauteil_Dichte_Variable_3(3) = Wert / 1000
                        Case "Variable-3-Baustoff-3-Lambda"
                            XML_Bauteil_Lambda_Variable_3(3) = Wert / 1000
                        Case "Variable-3-Baustoff-3-Dicke"
                            ' Example: a stored "1000" becomes 1 at index 3.
                            XML_Bauteil_Dicke_Variable_3(3) = Wert / 1000
                        Case "Variable-3-Baustoff-3-Typ"
                            XML_Bauteil_Typ_Variable_3(3) = Wert

                        ' Variable 4 accepts materials 1 to 3 only. There are no Variable-5 keys,
                        ' so a fifth variable in the record is ignored.
                        Case "Variable-4-Anzahl-Baustoffe"
                            XML_Anzahl_Variablen_4 = Wert

                        ' Bezeichnung and Tabellen-Nummer of variable 4 are copied without
                        ' scaling, as for the other variables.
                        Case "Variable-4-Bezeichnung"
                            XML_Bauteil_Bezeichnung_Variable_4 = Wert
                        Case "Variable-4-Tabellen-Nummer"
                            XML_Bauteil_Nummer_Variable_4 = Wert
                        ' Material keys of variable 4 write only into the _Variable_4 arrays.
                        ' Variable 3 has the same number of material keys, but neither variable
                        ' affects the other's slots.
                        Case "Variable-4-Baustoff-1-Name"
                            XML_Bauteil_Name_Variable_4(1) = Wert
                        Case "Variable-4-Baustoff-1-Kurzname"
                            XML_Bauteil_Kurzname_Variable_4(1) = Wert
                        Case "Variable-4-Baustoff-1-Dichte"
                            XML_Bauteil_Dichte_Variable_4(1) = Wert / 1000
                        Case "Variable-4-Baustoff-1-Lambda"
                            XML_Bauteil_Lambda_Variable_4(1) = Wert / 1000
                        Case "Variable-4-Baustoff-1-Dicke"
                            XML_Bauteil_Dicke_Variable_4(1) = Wert / 1000
                        Case "Variable-4-Baustoff-1-Typ"
                            XML_Bauteil_Typ_Variable_4(1) = Wert

                        Case "Variable-4-Baustoff-2-Name"
                            XML_Bauteil_Name_Variable_4(2) = Wert
                        Case "Variable-4-Baustoff-2-Kurzname"
                            XML_Bauteil_Kurzname_Variable_4(2) = Wert
                        Case "Variable-4-Baustoff-2-Dichte"
                            XML_Bauteil_Dichte_Variable_4(2) = Wert / 1000
                        Case "Variable-4-Baustoff-2-Lambda"
                            XML_Bauteil_Lambda_Variable_4(2) = Wert / 1000
                        Case "Variable-4-Baustoff-2-Dicke"
                            XML_Bauteil_Dicke_Variable_4(2) = Wert / 1000
                        Case "Variable-4-Baustoff-2-Typ"
                            XML_Bauteil_Typ_Variable_4(2) = Wert

                        Case "Variable-4-Baustoff-3-Name"
                            XML_Bauteil_Name_Variable_4(3) = Wert
                        Case "Variable-4-Baustoff-3-Kurzname"
                            XML_Bauteil_Kurzname_Variable_4(3) = Wert
                        Case "Variable-4-Baustoff-3-Dichte"
                            XML_Bauteil_Dichte_Variable_4(3) = Wert / 1000
                        Case "Variable-4-Baustoff-3-Lambda"
                            XML_Bauteil_Lambda_Variable_4(3) = Wert / 1000
                        Case "Variable-4-Baustoff-3-Dicke"
                            XML_Bauteil_Dicke_Variable_4(3) = Wert / 1000
                        Case "Variable-4-Baustoff-3-Typ"
                            ' This is the last case of the section. With 25, 15, 3 and 3
                            ' materials, this sub can fill at most 46 material entries across the
                            ' four variables.
                            XML_Bauteil_Typ_Variable_4(3) = Wert

                    End Select


                ' Three U-value set-ups, numbered 1 to 3 in the key. For each set-up, Rsi and Rse
                ' are divided by 1000, while the ten Schicht entries are stored unscaled.
                Case "UWert"

                    ' Keys here use underscores where the other sections use hyphens, so
                    ' "UWert-1-Rsi" matches nothing. Both the set-up number and the layer number
                    ' are part of the literal key.
                    Select Case Typ
                        Case "UWert_1_Rsi"
                            ' Example: a stored "130" becomes 0.13.
                            XML_UWert_Rsi(1) = Wert / 1000
                        ' Example: a stored "40" becomes 0.04.
                        Case "UWert_1_Rse"
                            XML_UWert_Rse(1) = Wert / 1000
                        Case "UWert_1_Schicht_1"
                            ' Stored as read, indexed by (set-up, layer). The value that comes
                            ' back is exactly the stored text, with no factor applied.
                            XML_UWert_Schicht(1, 1) = Wert
                        ' Layer columns run from 1 to 10 within each set-up row. Column 0 and row
                        ' 0 are not written here.
                        Case "UWert_1_Schicht_2"
                            XML_UWert_Schicht(1, 2) = Wert
                        Case "UWert_1_Schicht_3"
                            XML_UWert_Schicht(1, 3) = Wert
                        Case "UWert_1_Schicht_4"
                            XML_UWert_Schicht(1, 4) = Wert
                        Case "UWert_1_Schicht_5"
                            XML_UWert_Schicht(1, 5) = Wert
                        Case "UWert_1_Schicht_6"
                            XML_UWert_Schicht(1, 6) = Wert
                        Case "UWert_1_Schicht_7"
                            XML_UWert_Schicht(1, 7) = Wert
                        Case "UWert_1_Schicht_8"
                            XML_UWert_Schicht(1, 8) = Wert
                        Case "UWert_1_Schicht_9"
                            XML_UWert_Schicht(1, 9) = Wert
                        Case "UWert_1_Schicht_10"
                            XML_UWert_Schicht(1, 10) = Wert

                        ' Set-up 2 writes index 2 of the Rsi and Rse arrays and row 2 of the
                        ' Schicht array. Each set-up keeps its own values even when keys from
                        ' different set-ups arrive mixed.
                        Case "UWert_2_Rsi"
                            XML_UWert_Rsi(2) = Wert / 1000
                        Case "UWert_2_Rse"
                            XML_UWert_Rse(2) = Wert / 1000
                        ' Row 2 of the Schicht array. The layer values are assigned as read, with
                        ' no division.
                        Case "UWert_2_Schicht_1"
                            XML_UWert_Schicht(2, 1) = Wert
                        Case "UWert_2_Schicht_2"
                            XML_UWert_Schicht(2, 2) = Wert
                        Case "UWert_2_Schicht_3"
                            XML_UWert_Schicht(2, 3) = Wert
                        Case "UWert_2_Schicht_4"
                            XML_UWert_Schicht(2, 4) = Wert
                        Case "UWert_2_Schicht_5"
                            XML_UWert_Schicht(2, 5) = Wert
                        Case "UWert_2_Schicht_6"
                            XML_UWert_Schicht(2, 6) = Wert
                        Case "UWert_2_Schicht_7"
                            XML_UWert_Schicht(2, 7) = Wert
                        Case "UWert_2_Schicht_8"
                            XML_UWert_Schicht(2, 8) = Wert
                        Case "UWert_2_Schicht_9"
                            XML_UWert_Schicht(2, 9) = Wert
                        Case "UWert_2_Schicht_10"
                            XML_UWert_Schicht(2, 10) = Wert

                        ' Set-up 3 is the last one. Keys starting with UWert_4 match no case and
                        ' are ignored.
                        Case "UWert_3_Rsi"
                            XML_UWert_Rsi(3) = Wert / 1000
                        Case "UWert_3_Rse"
                            XML_UWert_Rse(3) = Wert / 1000
                        ' Row 3, column 1. A set-up can be sent in part, so Rsi and Rse without
                        ' layer entries leave row 3 as it was.
                        Case "UWert_3_Schicht_1"
                            XML_UWert_Schicht(3, 1) = Wert
                        Case "UWert_3_Schicht_2"
                            XML_UWert_Schicht(3, 2) = Wert
                        Case "UWert_3_Schicht_3"
                            XML_UWert_Schicht(3, 3) = Wert
                        Case "UWert_3_Schicht_4"
                            XML_UWert_Schicht(3, 4) = Wert
                        Case "UWert_3_Schicht_5"
                            XML_UWert_Schicht(3, 5) = Wert
                        Case "UWert_3_Schicht_6"
                            XML_UWert_Schicht(3, 6) = Wert
                        Case "UWert_3_Schicht_7"
                            XML_UWert_Schicht(3, 7) = Wert
                        Case "UWert_3_Schicht_8"
                            XML_UWert_Schicht(3, 8) = Wert
                        Case "UWert_3_Schicht_9"
                            XML_UWert_Schicht(3, 9) = Wert
                        Case "UWert_3_Schicht_10"
                            ' Column 10 is the last layer column, so "UWert_3_Schicht_11" would
                            ' match no case.
                            XML_UWert_Schicht(3, 10) = Wert
                    End Select

                ' The Psi key carries its own indices. It is cut at hyphens from the right. The
                ' last segment is dropped, and the next four give, right to left, Schicht3,
                ' Schicht2, Schicht1 and Variablen_Nummer. Anything further left is ignored.
                ' Example: "x-2-1-3-4-y" gives Variablen_Nummer "2", Schicht1 "1", Schicht2 "3"
                ' and Schicht3 "4".
                Case "Psi"

                    ' These locals exist only inside this case. Each cut below works on the
                    ' shortened string left by the cut before it, so the steps cannot be
                    ' reordered.
                    Dim TypNummer As String
                    ' Typ1 to Typ5 hold successive stages of the key, and most are reused, so
                    ' their names do not say what they hold at a given moment. Typ2, Typ3 and Typ4
                    ' each first hold a single segment and are then overwritten with the shortened
                    ' remainder. Typ1 only ever holds a remainder.
                    Dim Typ1 As String
                    Dim Typ2 As String
                    Dim Typ3 As String
                    Dim Typ4 As String
                    ' Typ5 is only ever assigned a segment, never a remainder, because no further
                    ' cut follows it.
                    Dim Typ5 As String

                    ' These four receive the cut segments as strings. Nothing in this case checks
                    ' that they hold digits or lie in any range before they are used in the Psi
                    ' assignment.
                    Dim Variablen_Nummer As String
                    Dim Schicht1 As String
                    Dim Schicht2 As String
                    Dim Schicht3 As String

                    ' TypNummer is read only by the first search and cut. Every later step works
                    ' on the shortened copies.
                    TypNummer = Typ
                    ' InStrRev returns an Integer. Held in this Single, whole positions stay
                    ' exact, and the value is converted back when Strings.Left and Mid$ take it as
                    ' a length or start.
                    Dim intPos As Single
                    ' InStrRev gives the 1-based position of the last hyphen, or 0 when there is
                    ' none.
                    intPos = InStrRev(TypNummer, "-")
                    ' Trace for "x-2-1-3-4-y": the last hyphen is at position 10, so Strings.Left
                    ' keeps the first 9 characters.
                    If intPos <> 0 Then
                        ' Drops the last segment together with its hyphen, so "x-2-1-3-4-y"
                        ' becomes "x-2-1-3-4".
                        Typ1 = Strings.Left(TypNummer, intPos - 1)
                    Else
                        ' No hyphen at all, so the whole key is kept and every later cut works on
                        ' it unchanged.
                        Typ1 = TypNummer
                    End If
                    ' For "x-2-1-3-4" the last hyphen is at 8, so Mid$ from 9 returns "4".
                    intPos = InStrRev(Typ1, "-")
                    ' When intPos is 0, Mid$ from position 1 returns the whole string. So a key
                    ' with fewer than four hyphens fills the missing positions with its leftmost
                    ' segment: "a-b-c" gives "b" for Schicht3 and "a" for Schicht2, Schicht1 and
                    ' Variablen_Nummer.
                    Typ2 = Mid$(Typ1, intPos + 1)

                    ' The segment just taken is the second from the right of the original key.
                    Schicht3 = Typ2
                    ' Repeats the search on the unchanged Typ1, so intPos is the same as in the
                    ' step above.
                    intPos = InStrRev(Typ1, "-")
                    ' Cuts Typ1 one segment shorter. With the hyphen at 8, Strings.Left keeps 7
                    ' characters, "x-2-1-3".
                    If intPos <> 0 Then
                        Typ2 = Strings.Left(Typ1, intPos - 1)
                    Else
                        ' Reached only when Typ1 has no hyphen. Schicht3 then already holds all of
                        ' Typ1, and every later segment repeats that same text.
                        Typ2 = Typ1
                    End If
                    ' For "x-2-1-3" the last hyphen is at 6, so Mid$ from 7 returns "3".
                    intPos = InStrRev(Typ2, "-")
                    Typ3 = Mid$(Typ2, intPos + 1)

                    ' The third segment from the right of the original key.
                    Schicht2 = Typ3
                    ' Gives 6 again for "x-2-1-3", so Strings.Left then keeps 5 characters,
                    ' "x-2-1".
                    intPos = InStrRev(Typ2, "-")
                    ' Same test as the earlier cuts. When Typ2 has no hyphen, it is passed on
                    ' whole.
                    If intPos <> 0 Then
                        Typ3 = Strings.Left(Typ2, intPos - 1)
                    Else
                        Typ3 = Typ2
                    End If
                    ' For "x-2-1" the last hyphen is at 4, so Mid$ from 5 returns "1".
                    intPos = InStrRev(Typ3, "-")
                    ' Mid$ with a start of intPos + 1 returns everything after the last hyphen, or
                    ' the whole string when intPos is 0.
                    Typ4 = Mid$(Typ3, intPos + 1)

                    ' The fourth segment from the right of the original key.
                    Schicht1 = Typ4
                    ' intPos still holds the last hyphen of Typ3 from the search just above, which
                    ' is the position this cut needs. A statement placed between that search and
                    ' this test that changes intPos would make the cut at the wrong place.
                    If intPos <> 0 Then
                        ' With the hyphen at 4, Strings.Left keeps 3 characters of "x-2-1", which
                        ' is "x-2".
                        Typ4 = Strings.Left(Typ3, intPos - 1)
                    Else
                        ' If Typ3 has no hyphen, Typ4 keeps all of it, and Variablen_Nummer below
                        ' ends up equal to Schicht1.
                        Typ4 = Typ3
                    End If
                    ' For "x-2" the last hyphen is at 2, so Mid$ from 3 returns "2". Text before
                    ' that hyphen, here "x", is not used by anything.
                    intPos = InStrRev(Typ4, "-")
                    ' The fifth segment from the right; for "x-2-1-3-4-y" this is "2".
                    Typ5 = Mid$(Typ4, intPos + 1)

                    ' With exactly four hyphens, as in "2-1-3-4-y", Typ4 is just "2". Mid$ from
                    ' position 1 keeps it whole, so the result matches the key with a prefix.
                    Variablen_Nummer = Typ5

                    ' The four segments are passed on as text, not as numbers. Psi values use a
                    ' larger factor than every other number in this sub: a stored "5000" becomes
                    ' 0.05, not 5.
                    XML_Bauteil_Psi_Wert(Variablen_Nummer, Schicht1, Schicht2, Schicht3) = Wert / 100000


            End Select

        Catch ex As Exception
            ' Only the exception text is shown; the section, key and value are not. The failing
            ' entry has to be found from this message alone. Only the assignment of this one entry
            ' is lost; values handled by other calls are not touched.
            MsgBox(ex.Message)
        End Try
    End Sub


End Class
End Namespace
