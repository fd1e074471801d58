' Stores a named, numbered point as a pair of Double coordinates. Each property reads or replaces
' one field, with no checking.
Namespace Start
Public Class GeometryCoordinate
    Private Me_name As String
    Private Me_number As Integer
    Private Me_xCoord As Double
    Private Me_yCoord As Double
    ''' <summary>
    ''' Parameters x and y go into Me_xCoord and Me_yCoord, which are exposed as XCoord and YCoord.
    ''' Name stays Nothing if a caller passes Nothing.
    ''' </summary>
    Public Sub New(name As String, number As Integer, x As Double, y As Double)
        Me_name = name
        Me_number = number
        Me_xCoord = x
        Me_yCoord = y
    End Sub

    Public Property Name As String
        Get
            Return Me_name
        End Get
        Set(value As String)
            Me_name = value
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
    Public Property XCoord As Double
        Get
            Return Me_xCoord
        End Get
        Set(value As Double)
            Me_xCoord = value
        End Set
    End Property
    Public Property YCoord As Double
        Get
            Return Me_yCoord
        End Get
        Set(value As Double)
            Me_yCoord = value
        End Set
    End Property

End Class
End Namespace
