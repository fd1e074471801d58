' Gathers the data kept for one calculated position into a single object: general text fields, six
' bitmaps, a PDF string, two groups of table values, and lists of input data, results and modules.
' Two constructors fill the shared general and picture fields, then different subsets. The first
' sets PDF, Gleichwertigkeit, Referenz and Kategorie, the second sets every GWN_ field, and both
' set Verlust. Any field a constructor does not set keeps its declared initial value. The lists,
' the L2DCalcItem and the PrintoutSettings are created together with the object.
Imports System.Drawing

Namespace Start
''' <summary>
''' The class has no access modifier, so it is Friend and visible only inside its own assembly,
''' while the other data classes here are Public.
''' </summary>
Class PsiThermItem
    ''' <summary>
    ''' Both constructors assign this field, so the initial value 1 is replaced on every
    ''' construction.
    ''' </summary>
    Private Me_isoStepDistance As Double = 1
    ''' <summary>
    ''' This field backs ValuePsiLenght. The spelling lenght is used in the field, in both
    ''' constructor parameters and in the property, so searches must use that spelling.
    ''' </summary>
    Private Me_lenght As Double
    Private Me_positionName As String = ""
    Private Me_positionNum As String = ""
    Private Me_remark1 As String = ""
    Private Me_remark2 As String = ""
    Private Me_remark3 As String = ""
    Private Me_remark4 As String = ""
    ''' <summary>
    ''' The Integer and its Nummer and Text strings are three independent fields, and nothing keeps
    ''' them consistent.
    ''' </summary>
    Private Me_Abschnitt_Beiblatt_2 As Integer = 0
    Private Me_Abschnitt_Beiblatt_2_Nummer As String = ""
    Private Me_Abschnitt_Beiblatt_2_Text As String = ""
    ''' <summary>
    ''' These fields are set in both constructors from the passed Bitmaps. A caller
    ''' passing Nothing leaves the picture property Nothing.
    ''' </summary>
    Private Me_pictureBoundary As Bitmap
    Private Me_pictureGradient As Bitmap
    Private Me_pictureHatched As Bitmap
    Private Me_pictureHeatFlow As Bitmap
    Private Me_pictureIsotherm As Bitmap
    Private Me_pictureTemTable As Bitmap
    ''' <summary>
    ''' From here on the initial values matter. The first constructor leaves every GWN_ field at
    ''' these values, and the second leaves Me_PDF, Me_Gleichwertigkeit, Me_Referenz and
    ''' Me_Kategorie at them, so an unset value cannot be told apart from a deliberately empty or
    ''' zero one.
    ''' </summary>
    Private Me_PDF As String = ""
    Private Me_Gleichwertigkeit As String = ""
    ''' <summary>
    ''' Referenz and Verlust are Single, unlike the Double length and step distance, so values moved
    ''' between them keep only about seven significant digits.
    ''' </summary>
    Private Me_Referenz As Single = 0
    Private Me_Kategorie As String = ""
    ''' <summary>
    ''' Me_Verlust is the only table field that both constructors set, so it is filled whichever
    ''' table group the caller supplies.
    ''' </summary>
    Private Me_Verlust As Single = 0
    Private Me_GWN_Verzeichnis As String = ""
    Private Me_GWN_Art As Integer = 0
    Private Me_GWN_Gliederung_1 As String = ""
    Private Me_GWN_Gliederung_2 As String = ""
    Private Me_GWN_Gliederung_3 As String = ""
    Private Me_GWN_Bauteilname_1 As String = ""
    Private Me_GWN_Bauteilname_2 As String = ""
    Private Me_GWN_Bauteilname_3 As String = ""
    Private Me_GWN_Bauteilname_4 As String = ""
    Private Me_GWN_Abschnitt_1 As String = ""
    Private Me_GWN_Abschnitt_2 As String = ""
    Private Me_GWN_Abschnitt_3 As String = ""
    Private Me_GWN_Abschnitt_4 As String = ""
    Private Me_GWN_Ausfuehrung_1 As String = ""
    Private Me_GWN_Ausfuehrung_2 As String = ""
    Private Me_GWN_Ausfuehrung_3 As String = ""
    Private Me_GWN_Bemerkung As String = ""
    ''' <summary>
    ''' GWN_Bauelement_Typ, GWN_Art and GWN_Randbedingung are plain Integers with no range check, so
    ''' any value passed in is kept.
    ''' </summary>
    Private Me_GWN_Bauelement_Typ As Integer = 0
    ''' <summary>
    ''' The three Bauelement reference values and the two Kategorie_B values below are separate
    ''' Singles. None of them is computed from another here.
    ''' </summary>
    Private Me_GWN_Bauelement_Referenzwert_Ersatz As Single = 0
    Private Me_GWN_Bauelement_Referenzwert_Detailliert As Single = 0
    Private Me_GWN_Bauelement_Referenzwert_Korrekturwert As Single = 0
    Private Me_GWN_Kategorie_Beiblatt As String = ""
    Private Me_GWN_Kategorie_B As String = ""
    Private Me_GWN_Kategorie_B_Referenzwert_Ersatz As Single = 0
    Private Me_GWN_Kategorie_B_Referenzwert_Detailliert As Single = 0
    Private Me_GWN_Randbedingung As Integer = 0
    Private Me_GWN_Gleichwertigkeit As String = ""
    Private Me_GWN_Wert_A_B As Single = 0

    ''' <summary>
    ''' Each list is created together with the object, so its getter returns an empty list, not
    ''' Nothing, until a setter assigns Nothing.
    ''' </summary>
    Private Me_inputDataAreaList As New List(Of InputDataMaterialArea)
    Private Me_inputDataBoundaryList As New List(Of InputDataBoundary)
    '--> Rückgabedaten aus PsiTherm
    Private Me_inputDataUValueList As New List(Of InputDataUValue)
    Private Me_matList As New List(Of MaterialItem)
    Private Me_protocolTextList As New List(Of ProtocolText)
    Private Me_uValueList As New List(Of UValueItem)
    '<--- Rückgabedaten aus PsiTherm 
    Private Me_resultsFValueCalc As New List(Of ResultFValuesClass)
    Private Me_resultsPsiCalc As New List(Of ResultPsiValuesClass)
    ''' <summary>
    ''' Nothing in this class ties PsiValueCalcTable to ModuleList by length or order.
    ''' </summary>
    Private Me_PsiValueCalcTable As New List(Of PsiValueCalcTableClass)
    Private Me_ModuleList As New List(Of ModuleListClass)
    ''' <summary>
    ''' L2DCalcItem and PrintoutSettings are built eagerly with their parameterless constructors, so
    ''' L2dCalculation and OutputControl can be used right after construction.
    ''' </summary>
    Private Me_l2dCalculation As New L2DCalcItem()
    Private Me_settings As New PrintoutSettings
    Private Me_specialEditionInfo As New SpecialEditionClass
    ''' <summary>
    ''' This overload has twenty-two parameters, matched by position. Several neighbours share a
    ''' type, such as the four remarks and the six Bitmaps, so swapped arguments still compile and
    ''' land in the wrong fields; named arguments make the mapping visible.
    ''' </summary>
    Public Sub New(isoStepDistance As Double, lenght As Double, positionName As String, positionNum As String, remark1 As String, remark2 As String, remark3 As String, remark4 As String, Abschnitt_Beiblatt_2 As Integer, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String,
                   PictureBoundary As Bitmap, PictureGradient As Bitmap, PictureHatched As Bitmap, PictureHeatFlow As Bitmap, PictureIsotherm As Bitmap, PictureTemTable As Bitmap, PDF As String,
                   Gleichwertigkeit As String, Referenz As Single, Kategorie As String, Verlust As Single)
        Me_isoStepDistance = isoStepDistance
        Me_lenght = lenght
        Me_positionName = positionName
        Me_positionNum = positionNum
        Me_remark1 = remark1
        Me_remark2 = remark2
        Me_remark3 = remark3
        Me_remark4 = remark4
        Me_Abschnitt_Beiblatt_2 = Abschnitt_Beiblatt_2
        Me_Abschnitt_Beiblatt_2_Nummer = Abschnitt_Beiblatt_2_Nummer
        Me_Abschnitt_Beiblatt_2_Text = Abschnitt_Beiblatt_2_Text
        Me_pictureBoundary = PictureBoundary
        Me_pictureGradient = PictureGradient
        Me_pictureHatched = PictureHatched
        Me_pictureHeatFlow = PictureHeatFlow
        Me_pictureIsotherm = PictureIsotherm
        Me_pictureTemTable = PictureTemTable
        Me_PDF = PDF
        Me_Gleichwertigkeit = Gleichwertigkeit
        Me_Referenz = Referenz
        Me_Kategorie = Kategorie
        Me_Verlust = Verlust
    End Sub
    ''' <summary>
    ''' Both overloads share their first seventeen parameters and differ afterwards, and the
    ''' compiler chooses between them by the count and types of the rest. This one takes forty-six
    ''' arguments and puts Verlust second to last, whereas the first overload puts it last.
    ''' </summary>
    Public Sub New(isoStepDistance As Double, lenght As Double, positionName As String, positionNum As String, remark1 As String, remark2 As String, remark3 As String, remark4 As String, Abschnitt_Beiblatt_2 As Integer, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String,
                PictureBoundary As Bitmap, PictureGradient As Bitmap, PictureHatched As Bitmap, PictureHeatFlow As Bitmap, PictureIsotherm As Bitmap, PictureTemTable As Bitmap,
                   GWN_Verzeichnis As String, GWN_Art As Integer, GWN_Gliederung_1 As String, GWN_Gliederung_2 As String, GWN_Gliederung_3 As String, GWN_Bauteilname_1 As String, GWN_Bauteilname_2 As String, GWN_Bauteilname_3 As String, GWN_Bauteilname_4 As String,
                   GWN_Abschnitt_1 As String, GWN_Abschnitt_2 As String, GWN_Abschnitt_3 As String, GWN_Abschnitt_4 As String,
                   GWN_Ausfuehrung_1 As String, GWN_Ausfuehrung_2 As String, GWN_Ausfuehrung_3 As String,
                   GWN_Bemerkung As String, GWN_Bauelement_Typ As Integer, GWN_Bauelement_Referenzwert_Ersatz As Single, GWN_Bauelement_Referenzwert_Detailliert As Single, GWN_Bauelement_Referenzwert_Korrekturwert As Single,
                   GWN_Kategorie_Beiblatt As String, GWN_Kategorie_B As String, GWN_Kategorie_B_Referenzwert_Ersatz As Single, GWN_Kategorie_B_Referenzwert_Detailliert As Single, GWN_Randbedingung As Integer, GWN_Gleichwertigkeit As String, Verlust As Single, GWN_Wert_A_B As Single)

        ' This block matches the first seventeen assignments of the other constructor, so any new
        ' general or picture field must be added to both.
        Me_isoStepDistance = isoStepDistance
        Me_lenght = lenght
        Me_positionName = positionName
        Me_positionNum = positionNum
        Me_remark1 = remark1
        Me_remark2 = remark2
        Me_remark3 = remark3
        Me_remark4 = remark4
        Me_Abschnitt_Beiblatt_2 = Abschnitt_Beiblatt_2
        Me_Abschnitt_Beiblatt_2_Nummer = Abschnitt_Beiblatt_2_Nummer
        Me_Abschnitt_Beiblatt_2_Text = Abschnitt_Beiblatt_2_Text
        Me_pictureBoundary = PictureBoundary
        Me_pictureGradient = PictureGradient
        Me_pictureHatched = PictureHatched
        Me_pictureHeatFlow = PictureHeatFlow
        Me_pictureIsotherm = PictureIsotherm
        Me_pictureTemTable = PictureTemTable
        Me_GWN_Verzeichnis = GWN_Verzeichnis
        Me_GWN_Art = GWN_Art
        Me_GWN_Gliederung_1 = GWN_Gliederung_1
        Me_GWN_Gliederung_2 = GWN_Gliederung_2
        Me_GWN_Gliederung_3 = GWN_Gliederung_3
        Me_GWN_Bauteilname_1 = GWN_Bauteilname_1
        Me_GWN_Bauteilname_2 = GWN_Bauteilname_2
        Me_GWN_Bauteilname_3 = GWN_Bauteilname_3
        Me_GWN_Bauteilname_4 = GWN_Bauteilname_4
        Me_GWN_Abschnitt_1 = GWN_Abschnitt_1
        Me_GWN_Abschnitt_2 = GWN_Abschnitt_2
        Me_GWN_Abschnitt_3 = GWN_Abschnitt_3
        Me_GWN_Abschnitt_4 = GWN_Abschnitt_4
        Me_GWN_Ausfuehrung_1 = GWN_Ausfuehrung_1
        Me_GWN_Ausfuehrung_2 = GWN_Ausfuehrung_2
        Me_GWN_Ausfuehrung_3 = GWN_Ausfuehrung_3
        Me_GWN_Bemerkung = GWN_Bemerkung
        Me_GWN_Bauelement_Typ = GWN_Bauelement_Typ
        Me_GWN_Bauelement_Referenzwert_Ersatz = GWN_Bauelement_Referenzwert_Ersatz
        Me_GWN_Bauelement_Referenzwert_Detailliert = GWN_Bauelement_Referenzwert_Detailliert
        Me_GWN_Bauelement_Referenzwert_Korrekturwert = GWN_Bauelement_Referenzwert_Korrekturwert
        Me_GWN_Kategorie_Beiblatt = GWN_Kategorie_Beiblatt
        Me_GWN_Kategorie_B = GWN_Kategorie_B
        Me_GWN_Kategorie_B_Referenzwert_Ersatz = GWN_Kategorie_B_Referenzwert_Ersatz
        Me_GWN_Kategorie_B_Referenzwert_Detailliert = GWN_Kategorie_B_Referenzwert_Detailliert
        Me_GWN_Randbedingung = GWN_Randbedingung
        ' Me_GWN_Gleichwertigkeit is set here while Me_Gleichwertigkeit keeps its empty initial
        ' value; the first constructor does the reverse.
        Me_GWN_Gleichwertigkeit = GWN_Gleichwertigkeit
        Me_Verlust = Verlust
        Me_GWN_Wert_A_B = GWN_Wert_A_B
    End Sub
#Region "Backgrounddata - Properties"

#Region "Properties: General"

    ''' <summary>
    ''' From here on each getter returns its field and each setter overwrites it, with no
    ''' validation, conversion or change notification.
    ''' </summary>
    Public Property IsoStepDistance() As Double
        Get
            Return Me_isoStepDistance
        End Get
        Set(value As Double)
            Me_isoStepDistance = value
        End Set
    End Property
    Public Property ValuePsiLenght() As Double
        Get
            Return Me_lenght
        End Get
        Set(value As Double)
            Me_lenght = value
        End Set
    End Property
    Public Property PositionName() As String
        Get
            Return Me_positionName
        End Get
        Set(value As String)
            Me_positionName = value
        End Set
    End Property
    Public Property PositionNum() As String
        Get
            Return Me_positionNum
        End Get
        Set(value As String)
            Me_positionNum = value
        End Set
    End Property
    Public Property Remark1() As String
        Get
            Return Me_remark1
        End Get
        Set(value As String)
            Me_remark1 = value
        End Set
    End Property
    Public Property Remark2() As String
        Get
            Return Me_remark2
        End Get
        Set(value As String)
            Me_remark2 = value
        End Set
    End Property
    Public Property Remark3() As String
        Get
            Return Me_remark3
        End Get
        Set(value As String)
            Me_remark3 = value
        End Set
    End Property
    Public Property Remark4() As String
        Get
            Return Me_remark4
        End Get
        Set(value As String)
            Me_remark4 = value
        End Set
    End Property
    Public Property Abschnitt_Beiblatt_2() As Integer
        Get
            Return Me_Abschnitt_Beiblatt_2
        End Get
        Set(value As Integer)
            Me_Abschnitt_Beiblatt_2 = value
        End Set
    End Property
    Public Property Abschnitt_Beiblatt_2_Nummer() As String
        Get
            Return Me_Abschnitt_Beiblatt_2_Nummer
        End Get
        Set(value As String)
            Me_Abschnitt_Beiblatt_2_Nummer = value
        End Set
    End Property
    Public Property Abschnitt_Beiblatt_2_Text() As String
        Get
            Return Me_Abschnitt_Beiblatt_2_Text
        End Get
        Set(value As String)
            Me_Abschnitt_Beiblatt_2_Text = value
        End Set
    End Property

#End Region

#Region "Properties: Picture"

    ''' <summary>
    ''' The getter returns the stored Bitmap reference itself, so drawing on or disposing the
    ''' returned image affects what this object holds. The setter does not dispose the Bitmap it
    ''' replaces.
    ''' </summary>
    Public Property PictureBoundary() As Bitmap
        Get
            Return Me_pictureBoundary
        End Get
        Set(value As Bitmap)
            Me_pictureBoundary = value
        End Set
    End Property
    Public Property PictureGradient() As Bitmap
        Get
            Return Me_pictureGradient
        End Get
        Set(value As Bitmap)
            Me_pictureGradient = value
        End Set
    End Property
    Public Property PictureHatched() As Bitmap
        Get
            Return Me_pictureHatched
        End Get
        Set(value As Bitmap)
            Me_pictureHatched = value
        End Set
    End Property
    Public Property PictureHeatFlow() As Bitmap
        Get
            Return Me_pictureHeatFlow
        End Get
        Set(value As Bitmap)
            Me_pictureHeatFlow = value
        End Set
    End Property
    Public Property PictureIsotherm() As Bitmap
        Get
            Return Me_pictureIsotherm
        End Get
        Set(value As Bitmap)
            Me_pictureIsotherm = value
        End Set
    End Property
    Public Property PictureTemTable() As Bitmap
        Get
            Return Me_pictureTemTable
        End Get
        Set(value As Bitmap)
            Me_pictureTemTable = value
        End Set
    End Property

#End Region

#Region "Properties: PDF"

    ''' <summary>
    ''' PDF is set only by the first constructor. Objects built with the second constructor read an
    ''' empty string here until it is assigned.
    ''' </summary>
    Public Property PDF() As String
        Get
            Return Me_PDF
        End Get
        Set(value As String)
            Me_PDF = value
        End Set
    End Property

#End Region

#Region "Properties: GLT-Tabelle"

    ''' <summary>
    ''' Gleichwertigkeit, Referenz and Kategorie are filled only by the first constructor. After the
    ''' second constructor they read as an empty string, 0 and an empty string.
    ''' </summary>
    Public Property Gleichwertigkeit As String
        Get
            Return Me_Gleichwertigkeit
        End Get
        Set(value As String)
            Me_Gleichwertigkeit = value
        End Set
    End Property
    Public Property Referenz As Single
        Get
            Return Me_Referenz
        End Get
        Set(value As Single)
            Me_Referenz = value
        End Set
    End Property
    Public Property Kategorie As String
        Get
            Return Me_Kategorie
        End Get
        Set(value As String)
            Me_Kategorie = value
        End Set
    End Property
    ''' <summary>
    ''' Verlust is the one property in this region that both constructors set.
    ''' </summary>
    Public Property Verlust As Single
        Get
            Return Me_Verlust
        End Get
        Set(value As Single)
            Me_Verlust = value
        End Set
    End Property

#End Region

#Region "Properties: GWN-Tabelle"

    ''' <summary>
    ''' Each GWN_ property is filled only by the second constructor. After the first constructor
    ''' they read as empty strings or 0 until assigned.
    ''' </summary>
    Public Property GWN_Verzeichnis() As String
        Get
            Return Me_GWN_Verzeichnis
        End Get
        Set(value As String)
            Me_GWN_Verzeichnis = value
        End Set
    End Property
    Public Property GWN_Art() As Integer
        Get
            Return Me_GWN_Art
        End Get
        Set(value As Integer)
            Me_GWN_Art = value
        End Set
    End Property
    Public Property GWN_Gliederung_1() As String
        Get
            Return Me_GWN_Gliederung_1
        End Get
        Set(value As String)
            Me_GWN_Gliederung_1 = value
        End Set
    End Property
    Public Property GWN_Gliederung_2() As String
        Get
            Return Me_GWN_Gliederung_2
        End Get
        Set(value As String)
            Me_GWN_Gliederung_2 = value
        End Set
    End Property
    Public Property GWN_Gliederung_3() As String
        Get
            Return Me_GWN_Gliederung_3
        End Get
        Set(value As String)
            Me_GWN_Gliederung_3 = value
        End Set
    End Property
    Public Property GWN_Bauteilname_1() As String
        Get
            Return Me_GWN_Bauteilname_1
        End Get
        Set(value As String)
            Me_GWN_Bauteilname_1 = value
        End Set
    End Property
    Public Property GWN_Bauteilname_2() As String
        Get
            Return Me_GWN_Bauteilname_2
        End Get
        Set(value As String)
            Me_GWN_Bauteilname_2 = value
        End Set
    End Property
    Public Property GWN_Bauteilname_3() As String
        Get
            Return Me_GWN_Bauteilname_3
        End Get
        Set(value As String)
            Me_GWN_Bauteilname_3 = value
        End Set
    End Property
    Public Property GWN_Bauteilname_4() As String
        Get
            Return Me_GWN_Bauteilname_4
        End Get
        Set(value As String)
            Me_GWN_Bauteilname_4 = value
        End Set
    End Property
    Public Property GWN_Abschnitt_1() As String
        Get
            Return Me_GWN_Abschnitt_1
        End Get
        Set(value As String)
            Me_GWN_Abschnitt_1 = value
        End Set
    End Property
    Public Property GWN_Abschnitt_2() As String
        Get
            Return Me_GWN_Abschnitt_2
        End Get
        Set(value As String)
            Me_GWN_Abschnitt_2 = value
        End Set
    End Property
    Public Property GWN_Abschnitt_3() As String
        Get
            Return Me_GWN_Abschnitt_3
        End Get
        Set(value As String)
            Me_GWN_Abschnitt_3 = value
        End Set
    End Property
    Public Property GWN_Abschnitt_4() As String
        Get
            Return Me_GWN_Abschnitt_4
        End Get
        Set(value As String)
            Me_GWN_Abschnitt_4 = value
        End Set
    End Property
    Public Property GWN_Ausfuehrung_1() As String
        Get
            Return Me_GWN_Ausfuehrung_1
        End Get
        Set(value As String)
            Me_GWN_Ausfuehrung_1 = value
        End Set
    End Property
    Public Property GWN_Ausfuehrung_2() As String
        Get
            Return Me_GWN_Ausfuehrung_2
        End Get
        Set(value As String)
            Me_GWN_Ausfuehrung_2 = value
        End Set
    End Property
    Public Property GWN_Ausfuehrung_3() As String
        Get
            Return Me_GWN_Ausfuehrung_3
        End Get
        Set(value As String)
            Me_GWN_Ausfuehrung_3 = value
        End Set
    End Property
    Public Property GWN_Bemerkung() As String
        Get
            Return Me_GWN_Bemerkung
        End Get
        Set(value As String)
            Me_GWN_Bemerkung = value
        End Set
    End Property
    Public Property GWN_Bauelement_Typ() As Integer
        Get
            Return Me_GWN_Bauelement_Typ
        End Get
        Set(value As Integer)
            Me_GWN_Bauelement_Typ = value
        End Set
    End Property
    ''' <summary>
    ''' The Ersatz, Detailliert and Korrekturwert values are independent, and setting one does not
    ''' recompute or check the others.
    ''' </summary>
    Public Property GWN_Bauelement_Referenzwert_Ersatz() As Single
        Get
            Return Me_GWN_Bauelement_Referenzwert_Ersatz
        End Get
        Set(value As Single)
            Me_GWN_Bauelement_Referenzwert_Ersatz = value
        End Set
    End Property
    Public Property GWN_Bauelement_Referenzwert_Detailliert() As Single
        Get
            Return Me_GWN_Bauelement_Referenzwert_Detailliert
        End Get
        Set(value As Single)
            Me_GWN_Bauelement_Referenzwert_Detailliert = value
        End Set
    End Property
    Public Property GWN_Bauelement_Referenzwert_Korrekturwert() As Single
        Get
            Return Me_GWN_Bauelement_Referenzwert_Korrekturwert
        End Get
        Set(value As Single)
            Me_GWN_Bauelement_Referenzwert_Korrekturwert = value
        End Set
    End Property
    Public Property GWN_Kategorie_Beiblatt() As String
        Get
            Return Me_GWN_Kategorie_Beiblatt
        End Get
        Set(value As String)
            Me_GWN_Kategorie_Beiblatt = value
        End Set
    End Property
    Public Property GWN_Kategorie_B() As String
        Get
            Return Me_GWN_Kategorie_B
        End Get
        Set(value As String)
            Me_GWN_Kategorie_B = value
        End Set
    End Property
    Public Property GWN_Kategorie_B_Referenzwert_Ersatz() As Single
        Get
            Return Me_GWN_Kategorie_B_Referenzwert_Ersatz
        End Get
        Set(value As Single)
            Me_GWN_Kategorie_B_Referenzwert_Ersatz = value
        End Set
    End Property
    Public Property GWN_Kategorie_B_Referenzwert_Detailliert() As Single
        Get
            Return Me_GWN_Kategorie_B_Referenzwert_Detailliert
        End Get
        Set(value As Single)
            Me_GWN_Kategorie_B_Referenzwert_Detailliert = value
        End Set
    End Property
    ''' <summary>
    ''' Like GWN_Art and GWN_Bauelement_Typ, this Integer is accepted without any range check.
    ''' </summary>
    Public Property GWN_Randbedingung() As Integer
        Get
            Return Me_GWN_Randbedingung
        End Get
        Set(value As Integer)
            Me_GWN_Randbedingung = value
        End Set
    End Property
    Public Property GWN_Gleichwertigkeit() As String
        Get
            Return Me_GWN_Gleichwertigkeit
        End Get
        Set(value As String)
            Me_GWN_Gleichwertigkeit = value
        End Set
    End Property
    ''' <summary>
    ''' GWN_Wert_A_B comes only from the last parameter of the second constructor.
    ''' </summary>
    Public Property GWN_Wert_A_B() As Single
        Get
            Return Me_GWN_Wert_A_B
        End Get
        Set(value As Single)
            Me_GWN_Wert_A_B = value
        End Set
    End Property
#End Region

#End Region


#Region "GeoInputData - Properties"

    'Eingabedatensatz Bereiche
    Public Property InputData_AreaList() As List(Of InputDataMaterialArea)
        Get
            ' The getter returns the held list itself, so items a caller adds or removes through
            ' it change this object directly.
            Return Me_inputDataAreaList
        End Get
        Set(value As List(Of InputDataMaterialArea))
            ' The setter stores the given reference without copying it. Later changes to that list
            ' show up here, and assigning Nothing makes the getter return Nothing.
            Me_inputDataAreaList = value
        End Set
    End Property
    'Eingabedatensatz Randbedingung
    Public Property InputData_BoundaryList() As List(Of InputDataBoundary)
        Get
            Return Me_inputDataBoundaryList
        End Get
        Set(value As List(Of InputDataBoundary))
            Me_inputDataBoundaryList = value
        End Set
    End Property

    'Eingabedatensatz U-Werte
    Public Property InputData_UValueList() As List(Of InputDataUValue)
        Get
            Return Me_inputDataUValueList
        End Get
        Set(value As List(Of InputDataUValue))
            Me_inputDataUValueList = value
        End Set
    End Property

    ''' <summary>
    ''' MaterialList, ProtocolTextList and UValueList follow the same rule: they start empty, the
    ''' getter shares the list, and the setter replaces it whole.
    ''' </summary>
    Public Property MaterialList() As List(Of MaterialItem)
        Get
            Return Me_matList
        End Get
        Set(value As List(Of MaterialItem))
            Me_matList = value
        End Set
    End Property

    Public Property ProtocolTextList() As List(Of ProtocolText)
        Get
            Return Me_protocolTextList
        End Get
        Set(value As List(Of ProtocolText))
            Me_protocolTextList = value
        End Set
    End Property

    Public Property UValueList() As List(Of UValueItem)
        Get
            Return Me_uValueList
        End Get
        Set(value As List(Of UValueItem))
            Me_uValueList = value
        End Set
    End Property

#End Region

#Region "CalculationResults - Properties"

    ''' <summary>
    ''' The result lists behave like the input lists: the getter exposes the held list and the
    ''' setter swaps in the caller's list.
    ''' </summary>
    Public Property ResultsFValueCalculation() As List(Of ResultFValuesClass)
        Get
            Return Me_resultsFValueCalc
        End Get
        Set(value As List(Of ResultFValuesClass))
            Me_resultsFValueCalc = value
        End Set
    End Property
    Public Property ResultsPsiValueCalculation() As List(Of ResultPsiValuesClass)
        Get
            Return Me_resultsPsiCalc
        End Get
        Set(value As List(Of ResultPsiValuesClass))
            Me_resultsPsiCalc = value
        End Set
    End Property

    'Tabelle wird passen zu den Modulen gefüllt
    Public Property PsiValueCalcTable() As List(Of PsiValueCalcTableClass)
        Get
            ' Code that reads this table side by side with ModuleList must keep the two aligned
            ' itself, because nothing here checks their lengths.
            Return Me_PsiValueCalcTable
        End Get
        Set(value As List(Of PsiValueCalcTableClass))
            Me_PsiValueCalcTable = value
        End Set
    End Property

    Public Property ModuleList() As List(Of ModuleListClass)
        Get
            Return Me_ModuleList
        End Get
        Set(value As List(Of ModuleListClass))
            Me_ModuleList = value
        End Set
    End Property


    Public Property L2dCalculation() As L2DCalcItem
        Get
            ' The getter returns the L2DCalcItem created with this object until a setter replaces
            ' it, possibly with Nothing.
            Return Me_l2dCalculation
        End Get
        Set(value As L2DCalcItem)
            Me_l2dCalculation = value
        End Set
    End Property

#End Region

#Region "Settings - Properties"

    Public Property OutputControl() As PrintoutSettings
        Get
            ' Replacing OutputControl swaps the whole PrintoutSettings object rather than copying
            ' values into the existing one.
            Return Me_settings
        End Get
        Set(value As PrintoutSettings)
            Me_settings = value
        End Set
    End Property
#End Region

End Class
End Namespace
