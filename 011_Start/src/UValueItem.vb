' Holds the values for one U-value entry as eleven independent fields. The single constructor
' stores each field, and a property of the same name reads or writes it. Nothing is computed,
' checked or linked between fields.
Namespace Start
Public Class UValueItem
    ''' <summary>
    ''' Every initializer in this list, such as 10.0 for Me_temperature_tx or 0.99 for Me_valueUser,
    ''' is replaced because the only constructor assigns all eleven fields. None of them serves as a
    ''' default for callers.
    ''' </summary>
    Private Me_alphaF As Double = 0.0
    Private Me_alpha As Double = 0.0                'Gamma-Wert, wird in Viga errechnet (nur informativ)
    Private Me_asi As Double = 0.0                  'Bezeichnung: "asi" in Headerbezeichnung
    Private Me_fakte As Double = 0.0                'Bezeichnung: "fakte" in Headerbezeichnung
    Private Me_factb As Double = 0.0                'Bezeichnung: "factb" in Headerbezeichnung
    Private Me_fi_UValueCalculation As Double = 0.0 'Wert per kalkulation mit alpha
    Private Me_l2d_vom As Boolean = False
    Private Me_position As Integer = 0
    Private Me_temperature_tx As Double = 10.0
    Private Me_type As Integer = 1
    Private Me_valueUser As Double = 0.99           'Wert wird vom User vorgegeben

    ''' <summary>
    ''' Six Double parameters come in a row, from alphaF through fi_UValueCalculation, so swapped
    ''' arguments still compile and silently land in the wrong fields. Named arguments make the
    ''' mapping visible.
    ''' </summary>
    Public Sub New(alphaF As Double, alpha As Double, asi As Double, fakte As Double, factb As Double, fi_UValueCalculation As Double, l2d_vom As Boolean, position As Integer, temperature_tx As Double, type As Integer, valueUser As Double)
        Me_alphaF = alphaF
        Me_alpha = alpha
        Me_asi = asi
        Me_fakte = fakte
        Me_factb = factb
        Me_fi_UValueCalculation = fi_UValueCalculation
        Me_l2d_vom = l2d_vom
        Me_position = position
        Me_temperature_tx = temperature_tx
        Me_type = type
        Me_valueUser = valueUser
    End Sub
    Public Property alphaF As Double
        Get
            Return Me_alphaF
        End Get
        Set(value As Double)
            Me_alphaF = value
        End Set
    End Property
    Public Property alpha As Double
        Get
            Return Me_alpha
        End Get
        Set(value As Double)
            Me_alpha = value
        End Set
    End Property
    Public Property asi As Double
        Get
            Return Me_asi
        End Get
        Set(value As Double)
            Me_asi = value
        End Set
    End Property
    Public Property fakte As Double
        Get
            Return Me_fakte
        End Get
        Set(value As Double)
            Me_fakte = value
        End Set
    End Property
    Public Property factb As Double
        Get
            Return Me_factb
        End Get
        Set(value As Double)
            Me_factb = value
        End Set
    End Property
    Public Property fi_UValueCalculation As Double
        Get
            Return Me_fi_UValueCalculation
        End Get
        Set(value As Double)
            Me_fi_UValueCalculation = value
        End Set
    End Property
    ''' <summary>
    ''' l2d_vom is the only Boolean here. It is stored as given and affects no other value in this
    ''' class.
    ''' </summary>
    Public Property l2d_vom As Boolean
        Get
            Return Me_l2d_vom
        End Get
        Set(value As Boolean)
            Me_l2d_vom = value
        End Set
    End Property
    Public Property position As Integer
        Get
            Return Me_position
        End Get
        Set(value As Integer)
            Me_position = value
        End Set
    End Property
    Public Property temperature_tx As Double
        Get
            Return Me_temperature_tx
        End Get
        Set(value As Double)
            Me_temperature_tx = value
        End Set
    End Property
    ''' <summary>
    ''' type and position are plain Integers accepted without any range check.
    ''' </summary>
    Public Property type As Integer
        Get
            Return Me_type
        End Get
        Set(value As Integer)
            Me_type = value
        End Set
    End Property
    Public Property valueUser As Double
        Get
            Return Me_valueUser
        End Get
        Set(value As Double)
            Me_valueUser = value
        End Set
    End Property
End Class
End Namespace
