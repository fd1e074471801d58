' Keeps a position and a direction as three Doubles, with no validation or unit handling.
Namespace Start
Public Class GeometryUValuePosition

    Private Me_direction As Double
    Private Me_xPos As Double
    Private Me_yPos As Double
    ''' <summary>
    ''' The argument order is xPos, yPos, direction, which differs from the field order. Positional
    ''' calls must follow this signature.
    ''' </summary>
    Public Sub New(xPos As Double, yPos As Double, direction As Double)
        Me_xPos = xPos
        Me_yPos = yPos
        Me_direction = direction
    End Sub
    Public Property Direction As Double
        Get
            Return Me_direction
        End Get
        Set(value As Double)
            Me_direction = value
        End Set
    End Property
    Public Property XPos As Double
        Get
            Return Me_xPos
        End Get
        Set(value As Double)
            Me_xPos = value
        End Set
    End Property
    Public Property YPos As Double
        Get
            Return Me_yPos
        End Get
        Set(value As Double)
            Me_yPos = value
        End Set
    End Property
End Class
End Namespace
