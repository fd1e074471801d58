' Plain data holders that collect values and hand them on as one bundle. Class_Druck owns three
' lists, one each of Class_Druck_Bauteil, Class_Druck_Normen and Class_Druck_Berechnungen, and
' Class_Druck_Inhaltsverzeichnis pairs a label with a page number. No type here computes,
' validates or sorts anything: every member stores what a constructor or setter was given and
' returns it unchanged. Callers fill the lists by adding entries or by swapping in a whole list,
' and readers see entries in the order they were added. Each entry class declares only
' constructors with parameters, so entries can only be created with their values supplied.
Namespace Start
''' <summary>
''' Has no access modifier, so it is Friend and visible only inside this assembly. It gets the
''' implicit parameterless constructor because it declares none.
''' </summary>
Class Class_Druck

    ''' <summary>
    ''' All three lists start empty rather than Nothing, so a fresh instance can take Add calls at
    ''' once and can be enumerated without a null check.
    ''' </summary>
    Private Bauteil_Liste As New List(Of Class_Druck_Bauteil)
    Private Normen_Liste As New List(Of Class_Druck_Normen)
    Private Berechnungen_Liste As New List(Of Class_Druck_Berechnungen)

    ''' <summary>
    ''' The getter hands out the stored list itself, not a copy, so Add or Remove on the result
    ''' changes this object's data. The setter keeps the caller's reference, so later edits to that
    ''' list show up here. Assigning Nothing makes the getter return Nothing from then on.
    ''' </summary>
    Property BauteilListe() As List(Of Class_Druck_Bauteil)
        Get
            Return Bauteil_Liste
        End Get
        Set(ByVal value As List(Of Class_Druck_Bauteil))
            Bauteil_Liste = value
        End Set
    End Property
    Property NormenListe() As List(Of Class_Druck_Normen)
        Get
            Return Normen_Liste
        End Get
        Set(ByVal value As List(Of Class_Druck_Normen))
            Normen_Liste = value
        End Set
    End Property
    Property BerechnungenListe() As List(Of Class_Druck_Berechnungen)
        Get
            Return Berechnungen_Liste
        End Get
        Set(ByVal value As List(Of Class_Druck_Berechnungen))
            Berechnungen_Liste = value
        End Set
    End Property


End Class

#Region "Inhaltsverzeichnis"
''' <summary>
''' Also Friend by default. Each instance is one label and page-number pair; nothing links it to
''' Class_Druck or to the other entry types.
''' </summary>
Class Class_Druck_Inhaltsverzeichnis

    Private Inhalt_Bezeichnung As String
    Private Inhalt_Seitennummer As Integer

    ''' <summary>
    ''' Both values are stored as given. No check stops an empty label, a zero page number or a
    ''' negative page number.
    ''' </summary>
    Sub New(ByVal Bezeichnung As String, ByVal Nummer As Integer)

        Inhalt_Bezeichnung = Bezeichnung
        Inhalt_Seitennummer = Nummer

    End Sub

    ''' <summary>
    ''' The getter returns its result by assigning to the property name, a Visual Basic idiom the
    ''' other getters in this document also use.
    ''' </summary>
    Property Bezeichnung() As String
        Get
            Bezeichnung = Inhalt_Bezeichnung
        End Get
        Set(value As String)
            Inhalt_Bezeichnung = value
        End Set
    End Property

    Property Seitennummer() As Integer
        Get
            Seitennummer = Inhalt_Seitennummer
        End Get
        Set(value As Integer)
            Inhalt_Seitennummer = value
        End Set
    End Property

End Class
#End Region

#Region "Bauteil"
''' <summary>
''' Stores 29 private fields, all exposed through matching read/write properties. The first
''' constructor sets every field. The second sets only seven, so the rest keep their type defaults:
''' Nothing for strings and bitmaps, 0 for Integer and Single, False for Boolean.
''' </summary>
Public Class Class_Druck_Bauteil

    Private m_Bezeichnung As String
    Private m_GUID As String
    Private m_Kennung As String
    Private m_Lage As String
    Private m_Quelle As Integer
    Private m_Aktiv As Boolean
    Private m_Name As String
    Private m_Position As String
    Private m_Art As Integer
    Private m_Art_Text As String
    Private m_Wert As Single
    Private m_Laenge As Single
    Private m_Verlust As Single
    Private m_Abschnitt_Beiblatt_2 As Integer
    Private m_Abschnitt_Beiblatt_2_Nummer As String
    Private m_Abschnitt_Beiblatt_2_Text As String
    Private m_Wert_A_B As Single
    Private m_Hauptvariante As Boolean
    Private m_Variante_1 As Boolean
    Private m_Variante_2 As Boolean
    Private m_Variante_3 As Boolean
    Private m_Variante_4 As Boolean
    Private m_Gleichwertigkeit_Art As Integer
    Private m_Bauelement_Typ As Integer
    Private m_Bauelement_Referenzwert_Ersatz As Single
    Private m_Bauelement_Referenzwert_Detailliert As Single
    Private m_Kategorie_Beiblatt As String
    ''' <summary>
    ''' The two Bitmap fields hold references to System.Drawing objects and are not cloned.
    ''' Disposing a bitmap elsewhere leaves this entry pointing at a disposed image.
    ''' </summary>
    Private m_Systembild As Bitmap
    Private m_Systembild_2 As Bitmap

    ''' <summary>
    ''' Arguments bind by position, and long runs of parameters share a type. Passing Laenge's value
    ''' where Wert goes still compiles, because both are Single, and silently swaps the two numbers.
    ''' The same risk applies to the five adjacent Boolean flags and to the string parameters.
    ''' </summary>
    Sub New(ByVal Bezeichnung As String, ByVal GUID As String, ByVal Kennung As String, ByVal Lage As String, ByVal Quelle As Integer, ByVal Aktiv As Boolean, ByVal Name As String, ByVal Position As String, ByVal Art As Integer,
            ByVal Art_Text As String, ByVal Wert As Single, ByVal Laenge As Single, ByVal Verlust As Single, ByVal Abschnitt_Beiblatt_2 As Integer, ByVal Abschnitt_Beiblatt_2_Nummer As String,
            ByVal Abschnitt_Beiblatt_2_Text As String, ByVal Wert_A_B As Single, ByVal Hauptvariante As Boolean, ByVal Variante_1 As Boolean, ByVal Variante_2 As Boolean, ByVal Variante_3 As Boolean, ByVal Variante_4 As Boolean, ByVal Gleichwertigkeit_Art As Integer,
            ByVal Bauelement_Typ As Integer, ByVal Bauelement_Referenzwert_Ersatz As Single, ByVal Bauelement_Referenzwert_Detailliert As Single, ByVal Kategorie_Beiblatt As String, ByVal Systembild As Bitmap, ByVal Systembild_2 As Bitmap)

        m_Bezeichnung = Bezeichnung
        m_GUID = GUID
        m_Kennung = Kennung
        m_Lage = Lage
        m_Quelle = Quelle
        m_Aktiv = Aktiv
        m_Name = Name
        m_Position = Position
        m_Art = Art
        m_Art_Text = Art_Text
        m_Wert = Wert
        m_Laenge = Laenge
        m_Verlust = Verlust
        m_Abschnitt_Beiblatt_2 = Abschnitt_Beiblatt_2
        m_Abschnitt_Beiblatt_2_Nummer = Abschnitt_Beiblatt_2_Nummer
        m_Abschnitt_Beiblatt_2_Text = Abschnitt_Beiblatt_2_Text
        m_Wert_A_B = Wert_A_B
        m_Hauptvariante = Hauptvariante
        m_Variante_1 = Variante_1
        m_Variante_2 = Variante_2
        m_Variante_3 = Variante_3
        m_Variante_4 = Variante_4
        m_Gleichwertigkeit_Art = Gleichwertigkeit_Art
        m_Bauelement_Typ = Bauelement_Typ
        m_Bauelement_Referenzwert_Ersatz = Bauelement_Referenzwert_Ersatz
        m_Bauelement_Referenzwert_Detailliert = Bauelement_Referenzwert_Detailliert
        m_Kategorie_Beiblatt = Kategorie_Beiblatt
        m_Systembild = Systembild
        m_Systembild_2 = Systembild_2

    End Sub

    ''' <summary>
    ''' Short form for entries that need only identity and type data. For example, an entry built
    ''' here reads Kennung = Nothing, Quelle = 0, Wert = 0.0, Hauptvariante = False and Systembild =
    ''' Nothing. Code that reads those properties must therefore accept the defaults.
    ''' </summary>
    Sub New(ByVal Bezeichnung As String, ByVal GUID As String, ByVal Aktiv As Boolean, ByVal Name As String, ByVal Position As String, ByVal Art As Integer, ByVal Art_Text As String)

        m_Bezeichnung = Bezeichnung
        m_GUID = GUID
        m_Aktiv = Aktiv
        m_Name = Name
        m_Position = Position
        m_Art = Art
        m_Art_Text = Art_Text

    End Sub

    ''' <summary>
    ''' Every property in this class is a direct pass-through to its field. Setting a value has no
    ''' side effect and does not update any other field.
    ''' </summary>
    Public Property Bezeichnung() As String
        Get
            Bezeichnung = m_Bezeichnung
        End Get
        Set(ByVal value As String)
            m_Bezeichnung = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            GUID = m_GUID
        End Get
        Set(ByVal value As String)
            m_GUID = value
        End Set
    End Property

    Public Property Kennung() As String
        Get
            Kennung = m_Kennung
        End Get
        Set(ByVal value As String)
            m_Kennung = value
        End Set
    End Property

    Public Property Lage() As String
        Get
            Lage = m_Lage
        End Get
        Set(ByVal value As String)
            m_Lage = value
        End Set
    End Property

    ''' <summary>
    ''' Quelle is a bare Integer with no enumeration or range check; any value, including negatives,
    ''' is stored as passed.
    ''' </summary>
    Public Property Quelle() As Integer
        Get
            Quelle = m_Quelle
        End Get
        Set(ByVal value As Integer)
            m_Quelle = value
        End Set
    End Property

    Public Property Aktiv() As Boolean
        Get
            Aktiv = m_Aktiv
        End Get
        Set(ByVal value As Boolean)
            m_Aktiv = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property Position() As String
        Get
            Position = m_Position
        End Get
        Set(ByVal value As String)
            m_Position = value
        End Set
    End Property

    ''' <summary>
    ''' Art and Art_Text are stored separately, so changing one does not update the other. Keeping
    ''' the number and its text consistent is left to the caller.
    ''' </summary>
    Public Property Art() As Integer
        Get
            Art = m_Art
        End Get
        Set(ByVal value As Integer)
            m_Art = value
        End Set
    End Property

    Public Property Art_Text() As String
        Get
            Art_Text = m_Art_Text
        End Get
        Set(ByVal value As String)
            m_Art_Text = value
        End Set
    End Property

    ''' <summary>
    ''' Wert, Laenge and Verlust are Single, which keeps about seven significant digits. A value
    ''' such as 1234.5678 is stored as roughly 1234.568.
    ''' </summary>
    Public Property Wert() As Single
        Get
            Wert = m_Wert
        End Get
        Set(ByVal value As Single)
            m_Wert = value
        End Set
    End Property

    Public Property Laenge() As Single
        Get
            Laenge = m_Laenge
        End Get
        Set(ByVal value As Single)
            m_Laenge = value
        End Set
    End Property

    Public Property Verlust() As Single
        Get
            Verlust = m_Verlust
        End Get
        Set(ByVal value As Single)
            m_Verlust = value
        End Set
    End Property

    ''' <summary>
    ''' The section number, its Nummer string and its Text are three independent fields; nothing
    ''' derives one from another or checks that they agree.
    ''' </summary>
    Public Property Abschnitt_Beiblatt_2() As Integer
        Get
            Abschnitt_Beiblatt_2 = m_Abschnitt_Beiblatt_2
        End Get
        Set(ByVal value As Integer)
            m_Abschnitt_Beiblatt_2 = value
        End Set
    End Property

    Public Property Abschnitt_Beiblatt_2_Nummer() As String
        Get
            Abschnitt_Beiblatt_2_Nummer = m_Abschnitt_Beiblatt_2_Nummer
        End Get
        Set(ByVal value As String)
            m_Abschnitt_Beiblatt_2_Nummer = value
        End Set
    End Property

    Public Property Abschnitt_Beiblatt_2_Text() As String
        Get
            Abschnitt_Beiblatt_2_Text = m_Abschnitt_Beiblatt_2_Text
        End Get
        Set(ByVal value As String)
            m_Abschnitt_Beiblatt_2_Text = value
        End Set
    End Property

    Public Property Wert_A_B() As Single
        Get
            Wert_A_B = m_Wert_A_B
        End Get
        Set(ByVal value As Single)
            m_Wert_A_B = value
        End Set
    End Property

    ''' <summary>
    ''' Hauptvariante and Variante_1 to Variante_4 are independent flags. Nothing prevents several
    ''' from being True at once or all from being False.
    ''' </summary>
    Public Property Hauptvariante() As Boolean
        Get
            Hauptvariante = m_Hauptvariante
        End Get
        Set(ByVal value As Boolean)
            m_Hauptvariante = value
        End Set
    End Property

    Public Property Variante_1() As Boolean
        Get
            Variante_1 = m_Variante_1
        End Get
        Set(ByVal value As Boolean)
            m_Variante_1 = value
        End Set
    End Property

    Public Property Variante_2() As Boolean
        Get
            Variante_2 = m_Variante_2
        End Get
        Set(ByVal value As Boolean)
            m_Variante_2 = value
        End Set
    End Property

    Public Property Variante_3() As Boolean
        Get
            Variante_3 = m_Variante_3
        End Get
        Set(ByVal value As Boolean)
            m_Variante_3 = value
        End Set
    End Property

    Public Property Variante_4() As Boolean
        Get
            Variante_4 = m_Variante_4
        End Get
        Set(ByVal value As Boolean)
            m_Variante_4 = value
        End Set
    End Property

    ''' <summary>
    ''' Gleichwertigkeit_Art and Bauelement_Typ are unchecked Integers; their allowed values are not
    ''' fixed anywhere in this class.
    ''' </summary>
    Public Property Gleichwertigkeit_Art() As Integer
        Get
            Gleichwertigkeit_Art = m_Gleichwertigkeit_Art
        End Get
        Set(ByVal value As Integer)
            m_Gleichwertigkeit_Art = value
        End Set
    End Property

    Public Property Bauelement_Typ() As Integer
        Get
            Bauelement_Typ = m_Bauelement_Typ
        End Get
        Set(ByVal value As Integer)
            m_Bauelement_Typ = value
        End Set
    End Property

    ''' <summary>
    ''' The two reference values are stored side by side. Neither is computed from the other or from
    ''' Wert.
    ''' </summary>
    Public Property Bauelement_Referenzwert_Ersatz() As Single
        Get
            Bauelement_Referenzwert_Ersatz = m_Bauelement_Referenzwert_Ersatz
        End Get
        Set(ByVal value As Single)
            m_Bauelement_Referenzwert_Ersatz = value
        End Set
    End Property

    Public Property Bauelement_Referenzwert_Detailliert() As Single
        Get
            Bauelement_Referenzwert_Detailliert = m_Bauelement_Referenzwert_Detailliert
        End Get
        Set(ByVal value As Single)
            m_Bauelement_Referenzwert_Detailliert = value
        End Set
    End Property

    Public Property Kategorie_Beiblatt() As String
        Get
            Kategorie_Beiblatt = m_Kategorie_Beiblatt
        End Get
        Set(ByVal value As String)
            m_Kategorie_Beiblatt = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same Bitmap instance each time, so drawing on the result alters the image held
    ''' by this entry.
    ''' </summary>
    Public Property Systembild() As Bitmap
        Get
            Systembild = m_Systembild
        End Get
        Set(ByVal value As Bitmap)
            m_Systembild = value
        End Set
    End Property

    Public Property Systembild_2() As Bitmap
        Get
            Systembild_2 = m_Systembild_2
        End Get
        Set(ByVal value As Bitmap)
            m_Systembild_2 = value
        End Set
    End Property

End Class
#End Region

#Region "Normen"
''' <summary>
''' Holds a short label and a long text, both stored as given; Nothing or empty strings are
''' accepted.
''' </summary>
Public Class Class_Druck_Normen

    Private m_Bezeichnung As String
    Private m_Langtext As String

    Sub New(ByVal Bezeichnung As String, ByVal Langtext As String)

        m_Bezeichnung = Bezeichnung
        m_Langtext = Langtext

    End Sub

    Public Property Bezeichnung() As String
        Get
            Bezeichnung = m_Bezeichnung
        End Get
        Set(ByVal value As String)
            m_Bezeichnung = value
        End Set
    End Property

    Public Property Langtext() As String
        Get
            Langtext = m_Langtext
        End Get
        Set(ByVal value As String)
            m_Langtext = value
        End Set
    End Property
End Class
#End Region

#Region "Berechnungen"
''' <summary>
''' Holds one calculation line as four independent values: Bemerkung, Variable, Formel and Ergebnis.
''' </summary>
Public Class Class_Druck_Berechnungen

    Private m_Bemerkung As String
    Private m_Variable As String
    Private m_Formel As String
    Private m_Ergebnis As Single

    ''' <summary>
    ''' Formel is kept as text and never evaluated, and nothing checks that Ergebnis matches it. The
    ''' caller must compute the result and pass both in.
    ''' </summary>
    Sub New(ByVal Bemerkung As String, ByVal Variable As String, ByVal Formel As String, ByVal Ergebnis As Single)

        m_Bemerkung = Bemerkung
        m_Variable = Variable
        m_Formel = Formel
        m_Ergebnis = Ergebnis

    End Sub

    Public Property Bemerkung() As String
        Get
            Bemerkung = m_Bemerkung
        End Get
        Set(ByVal value As String)
            m_Bemerkung = value
        End Set
    End Property

    Public Property Variable() As String
        Get
            Variable = m_Variable
        End Get
        Set(ByVal value As String)
            m_Variable = value
        End Set
    End Property

    Public Property Formel() As String
        Get
            Formel = m_Formel
        End Get
        Set(ByVal value As String)
            m_Formel = value
        End Set
    End Property

    ''' <summary>
    ''' Ergebnis is a Single, so results keep about seven significant digits.
    ''' </summary>
    Public Property Ergebnis() As Single
        Get
            Ergebnis = m_Ergebnis
        End Get
        Set(ByVal value As Single)
            m_Ergebnis = value
        End Set
    End Property

End Class
#End Region

End Namespace
