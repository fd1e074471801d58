' Lets the user pick one or more .C1WB XML files, reads each file's records into a local array,
' lists them with a preview picture, and copies the checked records into the global
' VB_Waermebruecke array. The constructor stores the mode, target GUID and file name. Load
' allocates the arrays and starts Timer1, whose tick opens the file dialog. For each file,
' Daten_einlesen streams the XML and hands every text value, together with the current position
' counters, to Daten_XML_einlesen. The picReader array is indexed by file and the Waermebruecke
' array by record number, and both are shared by every method. Datei_speichern copies the checked
' records, exports their pictures as PNG files to VB_Version.TempPfad and then clears both arrays.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Partial Public Class Form_Waermebruecke_einlesen

    ''' <summary>
    ''' Holds one reader per opened file, indexed by the file's 0-based position in the dialog's
    ''' FileNames. Each record's Bilddatei selects the reader, so pictures are always read from the
    ''' companion file of the record's own source file.
    ''' </summary>
    Private picReader() As PictureReader
    ''' <summary>
    ''' Holds the parsed records, indexed by the record number from Datensatz_Nummer_Ebene_1. That
    ''' number starts at 1, so the list, the preview and the save loop all address these records
    ''' from index 1 upward.
    ''' </summary>
    Private Waermebruecke() As VarWaermebruecke

    ''' <summary>
    ''' Sets the mode. With 0, several files can be picked and checked records go into free slots.
    ''' With 1 or 2, only one file can be picked and the slot whose GUID equals Laden_GuidID is
    ''' overwritten. Mode 2 also skips the count message and saves and closes as soon as reading
    ''' ends.
    ''' </summary>
    Private Laden_Art As Integer
    Private Laden_FileName As String
    Private Laden_GuidID As String
    ''' <summary>
    ''' Counts heatDetail elements across all files read in this session. ListView_fuellen lists
    ''' records 1 to this count.
    ''' </summary>
    Private Anzahl_Datensaetze As Integer = 0
    ''' <summary>
    ''' The parser state starts here. Datensatz_Typ holds the name of the element whose text comes
    ''' next, and Datensatz_Wert holds that text. The Bereich fields hold the section names at
    ''' nesting levels 1 to 3.
    ''' </summary>
    Private Datensatz_Typ As String = ""
    Private Datensatz_Wert As String = ""
    Private Datensatz_Bereich_Ebene_1 As String = ""
    Private Datensatz_Bereich_Ebene_2 As String = ""
    Private Datensatz_Bereich_Ebene_3 As String = ""
    ''' <summary>
    ''' Running 1-based positions at each nesting level. They are declared Single but only ever
    ''' counted up by 1 or reset to 0.
    ''' </summary>
    Private Datensatz_Nummer_Ebene_1 As Single = 0
    Private Datensatz_Nummer_Ebene_2 As Single = 0
    Private Datensatz_Nummer_Ebene_3 As Single = 0
    ''' <summary>
    ''' These three counters number the lines inside L2dPsiCalcList, L2dRoomToRoomList and
    ''' L2dUValueList, separately from the level counters.
    ''' </summary>
    Private Datensatz_Nummer_PsiCalcLine As Single = 0
    Private Datensatz_Nummer_RoomToRoomLine As Single = 0
    Private Datensatz_Nummer_UValueLine As Single = 0
    ''' <summary>
    ''' Holds the value of the last attribute of the current heatDetail element. It is passed along
    ''' with every value of that record.
    ''' </summary>
    Private Detail_Name As String = ""


    ''' <summary>
    ''' Art is the load mode, GuidID is the slot to replace in modes 1 and 2, and FileName presets
    ''' the dialog. If styling or labelling throws, a message is shown and the rest of the set-up is
    ''' skipped.
    ''' </summary>
    Public Sub New(ByVal Art As Integer,
                    ByVal GuidID As String,
                    ByVal FileName As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        GC.Collect()
        ' Waiting between the two collections lets pending finalizers run, so the second Collect
        ' can reclaim objects those finalizers released.
        GC.WaitForPendingFinalizers()
        GC.Collect()
        ' These are stored before the Try block, so a failure while styling still leaves mode,
        ' GUID and file name available to Load and to the timer.
        Laden_Art = Art
        Laden_GuidID = GuidID
        Laden_FileName = FileName
        Try
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)     'Optische Klasse Form
            GroupBoxStyle(VB_Version.Optik, Group_Uebersicht)
            GroupBoxStyle(VB_Version.Optik, Group_Details)
            ' Each entry's ItemData equals its position (0, 1, 2). Daten_fuellen finds the entry
            ' by this data value, so the values must match the Berechnung_Art codes used there.
            Me.Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_0))
            VB6.SetItemData(Me.Combo_Berechnungsart, 0, 0)
            Me.Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_1))
            VB6.SetItemData(Me.Combo_Berechnungsart, 1, 1)
            Me.Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_2))
            VB6.SetItemData(Me.Combo_Berechnungsart, 2, 2)
            Me.Text = MySprache(My.Settings.Beschriftung_Waermebruecken_einlesen)
            Me.Group_Uebersicht.Text = MySprache(My.Settings.Beschriftung_Waermebruecken)
            Me.Group_Details.Text = MySprache(My.Settings.Beschriftung_Details)
            Me.Label_Bezeichnung.Text = MySprache(My.Settings.Beschriftung_Bezeichnung)
            Me.Label_Berechnungsart.Text = MySprache(My.Settings.Beschriftung_Berechnungsart)
            Me.Label_Position.Text = MySprache(My.Settings.Beschriftung_Position)
            Me.Label_Positionsbezeichnung.Text = MySprache(My.Settings.Beschriftung_Positionsbezeichnung)
            Me.Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)
            Me.Button_Speichern.Text = MySprache(My.Settings.Beschriftung_Waermebruecke_importieren)
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Resets the parser state, so numbering starts from 0 for this form instance, and allocates
    ''' the record array with all its nested lists. Only then does it start the timer that opens the
    ''' file dialog.
    ''' </summary>
    Private Sub Form_Waermebruecken_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Anzahl_Datensaetze = 0
            Datensatz_Typ = ""
            Datensatz_Wert = ""
            Datensatz_Bereich_Ebene_1 = ""
            Datensatz_Bereich_Ebene_2 = ""
            Datensatz_Bereich_Ebene_3 = ""
            Datensatz_Nummer_Ebene_1 = 0
            Datensatz_Nummer_Ebene_2 = 0
            Datensatz_Nummer_Ebene_3 = 0
            Datensatz_Nummer_PsiCalcLine = 0
            Datensatz_Nummer_RoomToRoomLine = 0
            Datensatz_Nummer_UValueLine = 0
            Detail_Name = ""
            ' Bounds 0 to 200 give 201 slots. Files at index above 200, or records numbered above
            ' 200, fall outside these arrays.
            ReDim picReader(200)
            ReDim Waermebruecke(200)
            Dim Each_ObO As Single
            Dim Wbr As Single
            ' The nested lists are sized here because Datei_speichern walks InputDataAreaList and
            ' MaterialList from 0 to 100 and L2dMatrixLineList from 0 to 10. Smaller arrays would
            ' make those loops throw.
            For Wbr = 0 To 200
                With Waermebruecke(Wbr)
                    ' Every slot starts with section 0, number "-" and this section text as
                    ' defaults.
                    .Abschnitt_Beiblatt_2 = 0
                    .Abschnitt_Beiblatt_2_Nummer = "-"
                    .Abschnitt_Beiblatt_2_Text = "Sonstige Details"
                    ReDim .ModuleList(20)
                    ReDim .MaterialList(100)
                    ReDim .PsiValueCalcTable(20)
                    ReDim .BoundaryListPsiValues(100)
                    ReDim .InputDataUValueList(20)
                    ReDim .InputDataAreaList(100)
                    ' Each of the 101 area entries gets its own GeometryList of 101 entries. The
                    ' boundary entries below get the same.
                    For Each_ObO = 0 To 100
                        With .InputDataAreaList(Each_ObO)
                            ReDim .GeometryList(100)
                        End With
                    Next
                    ReDim .InputDataBoundaryList(100)
                    For Each_ObO = 0 To 100
                        With .InputDataBoundaryList(Each_ObO)
                            ReDim .GeometryList(100)
                        End With
                    Next
                    ' For the L2d part, 11 matrix lines and 11 psi calculation lines are
                    ' allocated, and each psi line gets room-to-room and U-value lists of 11
                    ' entries.
                    With .L2dCalculation
                        With .l2dMatrix
                            ReDim .L2dMatrixLineList(10)
                        End With
                        ReDim .l2dPsiCalcList(10)
                        For Each_ObO = 0 To 10
                            With .l2dPsiCalcList(Each_ObO)
                                ReDim .L2dRoomToRoomList(10)
                                ReDim .L2dUValueList(10)
                            End With
                        Next
                    End With
                    ReDim .Katalog_UValueList(2)
                    ReDim .Katalog_MaterialList(10)
                End With
            Next Wbr
            ' The tick is delivered by the message loop, so the file dialog opens only after Load
            ' has returned and the form is shown.
            Timer1.Start()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Stopping the timer first makes it fire once. The modal dialog runs its own message loop,
    ''' which would otherwise deliver further ticks and reopen the dialog.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Timer1.Stop()
            Datei_einlesen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The form closes after the copy whether or not anything was checked.
    ''' </summary>
    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click
        Datei_speichern()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks the ListView and handles each checked item, whose Tag is the record number. It copies
    ''' that record into VB_Waermebruecke, gives it a new GUID and sets Aktiv and all five Variante
    ''' flags. It then reads each referenced picture through the record's PictureReader, writes it
    ''' as PNG to TempPfad and replaces the reference with the new file name. Exceptions stop the
    ''' remaining copies and show a message.
    ''' </summary>
    Private Sub Datei_speichern()
        Try
            Select Case Laden_Art
                Case 0 'Mehrfach
                    For Each Wbr As ListViewItem In ListView.Items
                        If Wbr.Checked = True Then
                            ' Scans slots 1 to 200 and uses the first one whose GUID is empty. The
                            ' Exit For at the end means each checked record takes exactly one
                            ' slot. If no slot is free, the record is not copied and no message is
                            ' shown.
                            For Bbr = 1 To 200
                                With VB_Waermebruecke(Bbr)
                                    If .GUID = "" Then
                                        VB_Waermebruecke(Bbr) = Waermebruecke(Wbr.Tag)
                                        'Bilder speichern
                                        .GUID = System.Guid.NewGuid.ToString
                                        .Aktiv = True
                                        .Variante_0 = True
                                        .Variante_1 = True
                                        .Variante_2 = True
                                        .Variante_3 = True
                                        .Variante_4 = True
                                        .L2dCalculation.Auswahl_PsiValue = 1
                                        ' GetPicture is called with the names still stored in
                                        ' SystemPictures, which come from the source file. This
                                        ' has to happen before those names are overwritten a few
                                        ' lines below.
                                        Dim Bild_Waermedurchgang = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureBoundary)
                                        Dim Bild_Temperaturverteilung = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureGradient)
                                        Dim Bild_Schraffierung = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureHatched)
                                        Dim Bild_Waermeflussvektoren = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureHeatFlow)
                                        Dim Bild_Isothermen = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureIsotherm)
                                        Dim Bild_TemTable = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureTemTable)
                                        ' For example, a GUID g gives the file
                                        ' "g.PictureBoundary.Png" in TempPfad.
                                        Bild_Waermedurchgang.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureBoundary.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Temperaturverteilung.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureGradient.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Schraffierung.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHatched.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Waermeflussvektoren.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHeatFlow.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Isothermen.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureIsotherm.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_TemTable.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureTemTable.Png"), Drawing.Imaging.ImageFormat.Png)
                                        ' From here on the references hold only the bare file name
                                        ' of the PNG written to TempPfad, not the name inside the
                                        ' picture file.
                                        .SystemPictures.PictureBoundary = .GUID & ".PictureBoundary.Png"
                                        .SystemPictures.PictureGradient = .GUID & ".PictureGradient.Png"
                                        .SystemPictures.PictureHatched = .GUID & ".PictureHatched.Png"
                                        .SystemPictures.PictureHeatFlow = .GUID & ".PictureHeatFlow.Png"
                                        .SystemPictures.PictureIsotherm = .GUID & ".PictureIsotherm.Png"
                                        .SystemPictures.PictureTemTable = .GUID & ".PictureTemTable.Png"
                                        ' Inside this With, .GUID is the area entry's own GUID,
                                        ' not the record's. For example, entry 4 with GUID a is
                                        ' saved as "a.4.PictureMaterial.Png". Entries with an
                                        ' empty PictureMaterial are skipped.
                                        For Each_ObO = 0 To 100
                                            With VB_Waermebruecke(Bbr).InputDataAreaList(Each_ObO)
                                                If .PictureMaterial <> "" Then
                                                    Dim Bild_Material = picReader(VB_Waermebruecke(Bbr).Bilddatei).GetPicture(.PictureMaterial)
                                                    Bild_Material.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & "." & Each_ObO & ".PictureMaterial.Png"), Drawing.Imaging.ImageFormat.Png)
                                                    .PictureMaterial = .GUID & "." & Each_ObO & ".PictureMaterial.Png"
                                                End If
                                            End With
                                        Next
                                        ' MaterialList entries follow the same scheme: the entry's
                                        ' own GUID plus its index.
                                        For Each_ObO = 0 To 100
                                            With VB_Waermebruecke(Bbr).MaterialList(Each_ObO)
                                                If .PictureMaterial <> "" Then
                                                    Dim Bild_Material = picReader(VB_Waermebruecke(Bbr).Bilddatei).GetPicture(.PictureMaterial)
                                                    Bild_Material.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & "." & Each_ObO & ".PictureMaterial.Png"), Drawing.Imaging.ImageFormat.Png)
                                                    .PictureMaterial = .GUID & "." & Each_ObO & ".PictureMaterial.Png"
                                                End If
                                            End With
                                        Next
                                        ' The L2d room picture and the matrix header picture are
                                        ' exported only when a reference is set. Their names use
                                        ' the record's GUID with a fixed suffix.
                                        If .L2dCalculation.Picture <> "" Then
                                            Dim Bild_l2dData = picReader(.Bilddatei).GetPicture(.L2dCalculation.Picture)
                                            Bild_l2dData.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".l2dRoomDefinition.Png"), Drawing.Imaging.ImageFormat.Png)
                                            .L2dCalculation.Picture = .GUID & ".l2dRoomDefinition.Png"
                                        End If
                                        If .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture <> "" Then
                                            Dim Bild_l2dMatrixHeader = picReader(.Bilddatei).GetPicture(.L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture)
                                            Bild_l2dMatrixHeader.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".L2dMatrixHeader.Png"), Drawing.Imaging.ImageFormat.Png)
                                            .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture = .GUID & ".L2dMatrixHeader.Png"
                                        End If
                                        For Each_ObO = 0 To 10
                                            With VB_Waermebruecke(Bbr).L2dCalculation.l2dMatrix.L2dMatrixLineList(Each_ObO)
                                                If .Picture <> "" Then
                                                    Dim Bild_l2dMatrixLine = picReader(VB_Waermebruecke(Bbr).Bilddatei).GetPicture(.Picture)
                                                    Bild_l2dMatrixLine.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & "." & Each_ObO & ".l2dMatrixLine.Png"), Drawing.Imaging.ImageFormat.Png)
                                                    .Picture = .GUID & "." & Each_ObO & ".l2dMatrixLine.Png"
                                                End If
                                            End With
                                        Next
                                        Exit For
                                    End If
                                End With
                            Next Bbr
                        End If
                    Next Wbr
                ' Modes 1 and 2 overwrite the slot whose GUID equals Laden_GuidID with the checked
                ' record.
                Case 1, 2 'Einzeln
                    For Each Wbr As ListViewItem In ListView.Items
                        If Wbr.Checked = True Then
                            For Bbr = 1 To 200
                                With VB_Waermebruecke(Bbr)
                                    If .GUID = Laden_GuidID Then
                                        ' The label, position name, position number and length
                                        ' formula of the slot being replaced are kept. Every other
                                        ' field comes from the imported record.
                                        Dim Kopie_Bezeichnung = .Bezeichnung
                                        Dim Kopie_Position_Name = .Generell.PositionName
                                        Dim Kopie_Position_Num = .Generell.PositionNum
                                        Dim Kopie_Laenge = .Laenge_Formel
                                        VB_Waermebruecke(Bbr) = Waermebruecke(Wbr.Tag)
                                        ' After this line the slot no longer carries Laden_GuidID,
                                        ' so a further checked record in the same loop does not
                                        ' match this slot again.
                                        .GUID = System.Guid.NewGuid.ToString
                                        .Bezeichnung = Kopie_Bezeichnung
                                        .Generell.PositionName = Kopie_Position_Name
                                        .Generell.PositionNum = Kopie_Position_Num
                                        .Laenge_Formel = Kopie_Laenge
                                        .Aktiv = True
                                        .Variante_0 = True
                                        .Variante_1 = True
                                        .Variante_2 = True
                                        .Variante_3 = True
                                        .Variante_4 = True
                                        .L2dCalculation.Auswahl_PsiValue = 1
                                        ' Pictures are exported and references renamed in the same
                                        ' order as in mode 0, reading each one before its name is
                                        ' replaced.
                                        Dim Bild_Waermedurchgang = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureBoundary)
                                        Dim Bild_Temperaturverteilung = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureGradient)
                                        Dim Bild_Schraffierung = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureHatched)
                                        Dim Bild_Waermeflussvektoren = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureHeatFlow)
                                        Dim Bild_Isothermen = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureIsotherm)
                                        Dim Bild_TemTable = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureTemTable)
                                        Bild_Waermedurchgang.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureBoundary.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Temperaturverteilung.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureGradient.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Schraffierung.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHatched.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Waermeflussvektoren.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHeatFlow.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_Isothermen.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureIsotherm.Png"), Drawing.Imaging.ImageFormat.Png)
                                        Bild_TemTable.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureTemTable.Png"), Drawing.Imaging.ImageFormat.Png)
                                        .SystemPictures.PictureBoundary = .GUID & ".PictureBoundary.Png"
                                        .SystemPictures.PictureGradient = .GUID & ".PictureGradient.Png"
                                        .SystemPictures.PictureHatched = .GUID & ".PictureHatched.Png"
                                        .SystemPictures.PictureHeatFlow = .GUID & ".PictureHeatFlow.Png"
                                        .SystemPictures.PictureIsotherm = .GUID & ".PictureIsotherm.Png"
                                        .SystemPictures.PictureTemTable = .GUID & ".PictureTemTable.Png"
                                        ' Area material pictures use the entry's own GUID and
                                        ' index, as in mode 0.
                                        For Each_ObO = 0 To 100
                                            With VB_Waermebruecke(Bbr).InputDataAreaList(Each_ObO)
                                                If .PictureMaterial <> "" Then
                                                    Dim Bild_Material = picReader(VB_Waermebruecke(Bbr).Bilddatei).GetPicture(.PictureMaterial)
                                                    Bild_Material.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & "." & Each_ObO & ".PictureMaterial.Png"), Drawing.Imaging.ImageFormat.Png)
                                                    .PictureMaterial = .GUID & "." & Each_ObO & ".PictureMaterial.Png"
                                                End If
                                            End With
                                        Next
                                        If .L2dCalculation.Picture <> "" Then
                                            Dim Bild_l2dData = picReader(.Bilddatei).GetPicture(.L2dCalculation.Picture)
                                            Bild_l2dData.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".l2dRoomDefinition.Png"), Drawing.Imaging.ImageFormat.Png)
                                            .L2dCalculation.Picture = .GUID & ".l2dRoomDefinition.Png"
                                        End If
                                        If .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture <> "" Then
                                            Dim Bild_l2dMatrixHeader = picReader(.Bilddatei).GetPicture(.L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture)
                                            Bild_l2dMatrixHeader.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".L2dMatrixHeader.Png"), Drawing.Imaging.ImageFormat.Png)
                                            .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture = .GUID & ".L2dMatrixHeader.Png"
                                        End If
                                        For Each_ObO = 0 To 10
                                            With VB_Waermebruecke(Bbr).L2dCalculation.l2dMatrix.L2dMatrixLineList(Each_ObO)
                                                If .Picture <> "" Then
                                                    Dim Bild_l2dMatrixLine = picReader(VB_Waermebruecke(Bbr).Bilddatei).GetPicture(.Picture)
                                                    Bild_l2dMatrixLine.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & "." & Each_ObO & ".l2dMatrixLine.Png"), Drawing.Imaging.ImageFormat.Png)
                                                    .Picture = .GUID & "." & Each_ObO & ".l2dMatrixLine.Png"
                                                End If
                                            End With
                                        Next
                                        Exit For
                                    End If
                                End With
                            Next Bbr
                        End If
                    Next Wbr
            End Select
            ' Reallocating resets both arrays to 201 default entries and drops the parsed records
            ' and readers. The nested lists are not reallocated, and both callers close the form
            ' right afterwards.
            ReDim Waermebruecke(200)
            ReDim picReader(200)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the open dialog according to the mode and, for each chosen file with a companion
    ''' picture file, creates a PictureReader and parses the XML. It then fills the list, reports
    ''' the record count in modes 0 and 1, and previews record 1. Any exception ends this method
    ''' without a message.
    ''' </summary>
    Private Sub Datei_einlesen()
        Try
            Dim DatenEinlesen As New OpenFileDialog
            ' Presets the dialog with the file name given to the constructor.
            DatenEinlesen.FileName = Laden_FileName
            DatenEinlesen.CheckFileExists = True
            DatenEinlesen.CheckPathExists = True
            DatenEinlesen.DereferenceLinks = True
            Select Case Laden_Art
                Case 0
                    DatenEinlesen.Multiselect = True
                    DatenEinlesen.Title = MySprache(My.Settings.Meldung_mehrere_Laden)
                Case 1, 2
                    DatenEinlesen.Multiselect = False
                    DatenEinlesen.Title = MySprache(My.Settings.Meldung_eine_Laden)
            End Select
            DatenEinlesen.RestoreDirectory = True
            DatenEinlesen.ShowHelp = False
            DatenEinlesen.ShowReadOnly = False
            DatenEinlesen.ReadOnlyChecked = False
            DatenEinlesen.ValidateNames = True
            ' Only *.C1WB files are offered. The filter label comes from the language settings.
            DatenEinlesen.DefaultExt = "C1WB"
            DatenEinlesen.Filter = MySprache(My.Settings.Beschriftung_Waermebrueckenberechnung) & "|*.C1WB"
            If DatenEinlesen.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Einlesen serves as both the picReader index and the Bilddatei passed to the
                ' parser, which links each record to its own file's reader.
                For Einlesen = 0 To DatenEinlesen.FileNames.GetUpperBound(0)
                    'Zugehörige Bilddateien einlesen
                    If IO.File.Exists(DatenEinlesen.FileNames(Einlesen) & "pic") Then
                        picReader(Einlesen) = New PictureReader(DatenEinlesen.FileNames(Einlesen) & "pic")
                        Daten_einlesen(DatenEinlesen.FileNames(Einlesen), Einlesen)
                    Else
                        MsgBox(MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_1) & " " & DatenEinlesen.FileNames(Einlesen) & " " & MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_2) & vbCr & vbCr & MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_3) & vbCr & MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_4), vbCritical, MySprache(My.Settings.Meldung_Fehler))
                    End If
                Next Einlesen
                ' The list is filled once, after all files are read, so it shows the records of
                ' every file in record-number order.
                ListView_fuellen()
                Select Case Laden_Art
                    Case 0, 1
                        MsgBox(MySprache(My.Settings.Meldung_Datensatz_gefunden_1) & " " & Anzahl_Datensaetze & " " & MySprache(My.Settings.Meldung_Datensatz_gefunden_2), vbInformation, MySprache(My.Settings.Beschriftung_Hinweis))
                End Select
                ' The preview appears only when at least one record was read, and it always shows
                ' record 1.
                If Anzahl_Datensaetze > 0 Then
                    Daten_fuellen(1)
                End If
            End If
            ' This check sits outside the OK branch, so mode 2 saves and closes even after Cancel.
            ' The list is then empty, so nothing is copied.
            Select Case Laden_Art
                Case 2
                    Datei_speichern()
                    Me.Close()
            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Streams the XML in document order. Each start element updates the context fields, and each
    ''' non-empty text node passes the current context, the value, Bilddatei and the file path to
    ''' Daten_XML_einlesen. End elements are ignored, so a context stays until the next matching
    ''' start element. Parse errors end reading of this file without a message, and records counted
    ''' up to that point stay counted.
    ''' </summary>
    Private Sub Daten_einlesen(ByVal Datei As String, ByVal Bilddatei As Integer)
        'Werte in der Datei einlesen und in die Tabelle eintragen
        Try
            ' With XmlResolver set to Nothing, external references such as DTDs are not fetched.
            Dim Daten As System.Xml.XmlReader = New System.Xml.XmlTextReader(Datei) With {.XmlResolver = Nothing}
            With Daten
                While .Read
                    Select Case .NodeType
                        Case System.Xml.XmlNodeType.Element
                            Select Case .Name
                                ' A Version element changes no context. Its text is still passed
                                ' on under the previous Datensatz_Typ.
                                Case "Version"
                                Case "heatDetail"
                                    ' Record numbers are never reset between files. For example,
                                    ' file A with 2 heatDetail elements gives records 1 and 2 with
                                    ' Bilddatei 0, and file B with 3 gives records 3 to 5 with
                                    ' Bilddatei 1.
                                    Datensatz_Nummer_Ebene_1 += 1
                                    Anzahl_Datensaetze += 1
                                    If .AttributeCount > 0 Then
                                        ' Each attribute overwrites Detail_Name, so the value of
                                        ' the last attribute wins.
                                        While .MoveToNextAttribute
                                            Detail_Name = .Value
                                        End While
                                    End If
                                Case "Generell"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                Case "SystemPictures"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                Case "ResultsPsiValueCalculation"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                Case "ResultsFValueCalculation"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                Case "ProtocolTextList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                ' Starting a list resets the lower counters, so the entries of
                                ' each list are numbered from 1.
                                Case "InputData_AreaList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                Case "Inputdata_BoundaryList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                Case "Inputdata_UValueList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                Case "ModuleList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                Case "MaterialList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                Case "UValueList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                ' Record-level elements count up level 2 and restart level 3.
                                ' Area, Boundary, BoundaryListPsiValues, PsiValueCalcTable and
                                ' Module also set Datensatz_Typ to their own name, but UValue and
                                ' Material do not. For example, InputData_AreaList, then Area,
                                ' then Coord gives level-2 number 1 and level-3 number 1.
                                Case "Area"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                    Datensatz_Typ = .Name
                                Case "Boundary"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                    Datensatz_Typ = .Name
                                Case "UValue"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                Case "BoundaryListPsiValues"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                    Datensatz_Typ = .Name
                                Case "PsiValueCalcTable"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                    Datensatz_Typ = .Name
                                Case "Module"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                    Datensatz_Typ = .Name
                                Case "Material"
                                    Datensatz_Bereich_Ebene_2 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                ' Coord, uValPos and Item are numbered within the current level-2
                                ' entry.
                                Case "Coord"
                                    Datensatz_Bereich_Ebene_3 = .Name
                                    Datensatz_Nummer_Ebene_3 += 1
                                Case "uValPos"
                                    Datensatz_Bereich_Ebene_3 = .Name
                                    Datensatz_Nummer_Ebene_3 += 1
                                Case "Item"
                                    Datensatz_Bereich_Ebene_3 = .Name
                                    Datensatz_Nummer_Ebene_3 += 1
                                ' L2dCalculation resets level 2, so the following L2dMatrixLine
                                ' elements are numbered from 1 through Datensatz_Nummer_Ebene_2.
                                Case "L2dCalculation"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 = 0
                                    Datensatz_Nummer_Ebene_3 = 0
                                ' The matrix header sets only the section name and leaves all
                                ' counters as they are.
                                Case "L2dMatrixHeader"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                Case "L2dMatrixLine"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_Ebene_2 += 1
                                    Datensatz_Nummer_Ebene_3 = 0
                                ' Psi calculation lines, room-to-room lines and U-value lines each
                                ' have their own counter. Each list element resets its counter and
                                ' each line element adds 1, so room-to-room and U-value numbering
                                ' restarts whenever a new list of that kind begins.
                                Case "L2dPsiCalcList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_PsiCalcLine = 0
                                Case "L2dPsiCalcLine"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_PsiCalcLine += 1
                                Case "L2dRoomToRoomList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_RoomToRoomLine = 0
                                Case "L2dRoomToRoomLine"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_RoomToRoomLine += 1
                                Case "L2dUValueList"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_UValueLine = 0
                                Case "L2dUValueLine"
                                    Datensatz_Bereich_Ebene_1 = .Name
                                    Datensatz_Nummer_UValueLine += 1
                                ' Any other element is taken as a field name. For example,
                                ' <Name>X</Name> sets Datensatz_Typ to "Name", and the following
                                ' text node passes "X".
                                Case Else
                                    If .Name <> "" Then
                                        Datensatz_Typ = .Name
                                    End If
                            End Select
                        Case System.Xml.XmlNodeType.Text
                            ' Elements without text never trigger a call. Datensatz_Typ then keeps
                            ' the name until the next element changes it.
                            If .Value <> "" Then
                                Datensatz_Wert = .Value
                                Daten_XML_einlesen(
                                Detail_Name,
                                Datensatz_Nummer_Ebene_1,
                                Datensatz_Nummer_Ebene_2,
                                Datensatz_Nummer_Ebene_3,
                                Datensatz_Nummer_PsiCalcLine,
                                Datensatz_Nummer_RoomToRoomLine,
                                Datensatz_Nummer_UValueLine,
                                Datensatz_Bereich_Ebene_1,
                                Datensatz_Bereich_Ebene_2,
                                Datensatz_Bereich_Ebene_3,
                                Datensatz_Typ,
                                Datensatz_Wert,
                                Bilddatei,
                                Datei)
                            End If
                    End Select
                End While
                ' Closing the reader releases the file before the next file is opened.
                .Close()
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows record Nummer (1 to Anzahl_Datensaetze) in the detail area: its text fields, its
    ''' calculation type as the combo selection, and four of its pictures, read from the record's
    ''' own PictureReader. Errors show the message and the stack trace.
    ''' </summary>
    Private Sub Daten_fuellen(ByVal Nummer As Integer)
        'Eingelesene Tabelle an Position Lage in die Maske übertragen
        Try
            Dim Berechnung_Art As Integer
            Dim InputData_MultiLayer As Boolean = True
            With Waermebruecke(Nummer)
                Text_Bezeichnung.Text = .Bezeichnung
                Text_Position.Text = .Generell.PositionNum
                Text_Positionsbezeichnung.Text = .Generell.PositionName
                Text_Bemerkung_1.Text = .Generell.Remark1
                Text_Bemerkung_2.Text = .Generell.Remark2
                Text_Bemerkung_3.Text = .Generell.Remark3
                Text_Bemerkung_4.Text = .Generell.Remark4
                ' The codes are: psiValue without multiple temperatures gives 0, psiValue with
                ' them gives 1, and fValue gives 2. Any other CalcType leaves the code at 0, which
                ' selects the first entry.
                Select Case .CalcType
                    Case "psiValue"
                        Select Case .CalcWithMultiTemp
                            Case False
                                Berechnung_Art = 0
                            Case True
                                Berechnung_Art = 1
                        End Select
                    Case "fValue"
                        Berechnung_Art = 2
                End Select
                ' Matching on ItemData instead of position keeps the selection right even if the
                ' combo entries were reordered.
                For Wbr = 0 To Combo_Berechnungsart.Items.Count - 1
                    If VB6.GetItemData(Combo_Berechnungsart, Wbr) = Berechnung_Art Then
                        Combo_Berechnungsart.SelectedIndex = Wbr
                    End If
                Next
                ' Pictures are fetched anew on every call. If the record's reader slot is empty,
                ' this throws and the error ends up in the message box.
                Dim Bild_Waermedurchgang = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureBoundary)
                UltraPictureBox1.Image = Bild_Waermedurchgang
                Dim Bild_Schraffierung = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureHatched)
                UltraPictureBox2.Image = Bild_Schraffierung
                Dim Bild_Temperaturverteilung = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureGradient)
                UltraPictureBox3.Image = Bild_Temperaturverteilung
                Dim Bild_Isothermen = picReader(.Bilddatei).GetPicture(.SystemPictures.PictureIsotherm)
                UltraPictureBox4.Image = Bild_Isothermen
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a decimal string to Double. When Decimaltrennzeichen is 0, dots become commas
    ''' first, so "0.035" becomes "0,035". Otherwise the text stays as it is. The implicit
    ''' String-to-Double conversion then follows the current culture.
    ''' </summary>
    Public Function ReplaceX(ByVal Wert As String) As Double
        Select Case VB_Version.Decimaltrennzeichen
            Case 0 : Return Replace(Wert, ".", ",")
            Case Else : Return Replace(Wert, ".", ".")
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the list from records 1 to Anzahl_Datensaetze. Each record gets its hatched picture
    ''' as icon and a label made of the localized caption plus the record number.
    ''' </summary>
    Private Sub ListView_fuellen()
        Try
            ListView.Items.Clear()
            ImageList1.Images.Clear()
            For Wbr = 1 To Anzahl_Datensaetze
                ' In step k the picture is added at ImageList index k-1, which is exactly the
                ' index ListView_Eintrag gives the item (Nummer - 1).
                Dim Bild_Schraffierung = picReader(Waermebruecke(Wbr).Bilddatei).GetPicture(Waermebruecke(Wbr).SystemPictures.PictureHatched)
                ImageList1.Images.Add(Bild_Schraffierung)
                ' Every entry starts checked, so saving imports all records unless the user
                ' unchecks some.
                ListView_Eintrag(MySprache(My.Settings.Beschriftung_Waermebruecke) & " " & Wbr, Wbr, True)
            Next Wbr
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tag holds the record number. Datei_speichern and the selection handler use it to index
    ''' Waermebruecke.
    ''' </summary>
    Private Sub ListView_Eintrag(ByVal Name As String, ByVal Nummer As Integer, ByVal Aktiv As Boolean)
        'Trägt das Bauteil mit Name und Nummer in die ListBox ein
        'und setzt den Wert "Aktiv" entsprechend dem Parameter über das Kontrollfeld.
        Try
            Dim Eintragen = New ListViewItem(Name, Nummer - 1)
            With Eintragen
                .Checked = Aktiv
                .Tag = Nummer
            End With
            ListView.Items.Add(Eintragen)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each selected record is shown in turn, so with several selected the last one stays visible.
    ''' Errors from the preview are ignored.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged
        If ListView.SelectedItems IsNot Nothing AndAlso ListView.SelectedItems.Count > 0 Then
            For Each Ausgewaehlt As ListViewItem In ListView.SelectedItems
                Try
                    Daten_fuellen(Ausgewaehlt.Tag)
                Catch ex As Exception
                End Try
            Next Ausgewaehlt
        End If
    End Sub

End Class
End Namespace
