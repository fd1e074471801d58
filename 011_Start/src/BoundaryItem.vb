' Holds one boundary record as seven independent values, each fixed at construction and
' reassignable through a matching property. No value is checked, derived or kept consistent with
' another, so IsAdiabat and HeatFlow_q, for example, can hold any combination.
Namespace Start
Public Class BoundaryItem
    Private Me_heatFlow_q As Double
    Private Me_isAdiabat As Boolean
    Private Me_length As Double
    Private Me_number As Integer
    Private Me_rs As Double
    Private Me_temp As Double
    Private Me_typ As String
    ''' <summary>
    ''' There is no parameterless constructor, so every caller must supply all seven values in this
    ''' order. Each value is stored exactly as given, including a Typ of Nothing.
    ''' </summary>
    Public Sub New(heatFlow_q As Double, isAdiabat As Boolean, length As Double, number As Integer, rs As Double, temp As Double, typ As String)
        Me_heatFlow_q = heatFlow_q
        Me_isAdiabat = isAdiabat
        Me_length = length
        Me_number = number
        Me_rs = rs
        Me_temp = temp
        Me_typ = typ
    End Sub
    Public Property HeatFlow_q As Double
        Get
            Return Me_heatFlow_q
        End Get
        Set(value As Double)
            Me_heatFlow_q = value
        End Set
    End Property
    Public Property IsAdiabat As Boolean
        Get
            Return Me_isAdiabat
        End Get
        Set(value As Boolean)
            Me_isAdiabat = value
        End Set
    End Property
    Public Property Length As Double
        Get
            Return Me_length
        End Get
        Set(value As Double)
            Me_length = value
        End Set
    End Property
    Public Property Number As Integer
        Get
            Return Me_number
        End Get
        Set(value As Integer)
            Me_number = value
        End Set
    End Property
    Public Property Rs As Double
        Get
            Return Me_rs
        End Get
        Set(value As Double)
            Me_rs = value
        End Set
    End Property
    ''' <summary>
    ''' Temperature reads and writes Me_temp. The property name and the constructor parameter temp
    ''' differ from each other, which matters when searching for uses.
    ''' </summary>
    Public Property Temperature As Double
        Get
            Return Me_temp
        End Get
        Set(value As Double)
            Me_temp = value
        End Set
    End Property
    Public Property Typ As String
        Get
            Return Me_typ
        End Get
        Set(value As String)
            Me_typ = value
        End Set
    End Property
End Class
End Namespace
