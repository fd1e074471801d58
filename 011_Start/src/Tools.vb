Namespace Start

    ''' <summary>
    ''' All three print options start True, so a new PrintoutSettings prints the calculation
    ''' protocol, the data sheet and the input data until a caller switches one off.
    ''' </summary>
    Public Class PrintoutSettings

        Private Me_printWithCalcProtocol As Boolean = True
        Private Me_printWithDataSheet As Boolean = True
        Private Me_printWithInputData As Boolean = True


        Public Property PrintWithCalcProtocol() As Boolean
            Get
                Return Me_printWithCalcProtocol
            End Get
            Set(ByVal value As Boolean)
                Me_printWithCalcProtocol = value
            End Set
        End Property
        Public Property PrintWithDataSheet() As Boolean
            Get
                Return Me_printWithDataSheet
            End Get
            Set(ByVal value As Boolean)
                Me_printWithDataSheet = value
            End Set
        End Property
        Public Property PrintWithInputData() As Boolean
            Get
                Return Me_printWithInputData
            End Get
            Set(ByVal value As Boolean)
                Me_printWithInputData = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Each constructor fills only its own subset of fields, and the rest keep 0, "" or Nothing.
    ''' Example: an item built from shortname, name and BB2Nummer has Lambda, LambdaY, Dicke and
    ''' Rohdichte all at 0, so any division by one of them needs a check for 0 first.
    ''' </summary>
    Public Class MaterialItem

        Private Me_lambda As Double
        Private Me_lambdaY As Double
        Private Me_Dicke As Double
        Private Me_Rohdichte As Double
        ''' <summary>
        ''' The string fields start as "", so Name, BB2Nummer and Shortname read as "" when a
        ''' constructor skips them. An explicit Nothing argument is still stored as Nothing.
        ''' </summary>
        Private Me_name As String = ""
        Private Me_BB2Nummer As String = ""
        Private Me_shortname As String = ""
        Private Me_pictureMaterial As Bitmap


        ' Constructors
        Public Sub New(ByVal name As String, ByVal lambda As Double, ByVal lambdaY As Double, ByVal PictureMaterial As Bitmap)
            ' This is the only constructor that sets LambdaY and PictureMaterial. Shortname,
            ' Dicke, Rohdichte and BB2Nummer keep their start values.
            Me_name = name
            Me_lambda = lambda
            Me_lambdaY = lambdaY
            Me_pictureMaterial = PictureMaterial
        End Sub
        ''' <summary>
        ''' This overload leaves Dicke and LambdaY at 0 and PictureMaterial at Nothing.
        ''' </summary>
        Public Sub New(ByVal shortname As String, ByVal name As String, ByVal lambda As Double, ByVal Rohdichte As Double)
            Me_shortname = shortname
            Me_name = name
            Me_lambda = lambda
            Me_Rohdichte = Rohdichte
        End Sub
        ''' <summary>
        ''' This is the only constructor that sets Dicke. Here dicke comes before lambda, while in
        ''' the four-argument overload lambda follows name directly. Both are Double, so putting the
        ''' arguments in the wrong order silently swaps thickness and conductivity.
        ''' </summary>
        Public Sub New(ByVal shortname As String, ByVal name As String, ByVal dicke As Double, ByVal lambda As Double, ByVal Rohdichte As Double)
            Me_shortname = shortname
            Me_name = name
            Me_Dicke = dicke
            Me_lambda = lambda
            Me_Rohdichte = Rohdichte
        End Sub
        ''' <summary>
        ''' Only text fields are set here. Every numeric property reads 0 and PictureMaterial is
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal shortname As String, ByVal name As String, ByVal BB2Nummer As String)
            Me_shortname = shortname
            Me_name = name
            Me_BB2Nummer = BB2Nummer
        End Sub


        Public Property Lambda() As Double
            Get
                Return Me_lambda
            End Get
            Set(ByVal value As Double)
                Me_lambda = value
            End Set
        End Property

        Public Property Dicke() As Double
            Get
                Return Me_Dicke
            End Get
            Set(ByVal value As Double)
                Me_Dicke = value
            End Set
        End Property

        Public Property LambdaY() As Double
            Get
                Return Me_lambdaY
            End Get
            Set(ByVal value As Double)
                Me_lambdaY = value
            End Set
        End Property

        Public Property Rohdichte() As Double
            Get
                Return Me_Rohdichte
            End Get
            Set(ByVal value As Double)
                Me_Rohdichte = value
            End Set
        End Property


        Public Property Name() As String
            Get
                Return Me_name
            End Get
            Set(ByVal value As String)
                Me_name = value
            End Set
        End Property

        Public Property BB2Nummer() As String
            Get
                Return Me_BB2Nummer
            End Get
            Set(ByVal value As String)
                Me_BB2Nummer = value
            End Set
        End Property

        Public Property Shortname() As String
            Get
                Return Me_shortname
            End Get
            Set(ByVal value As String)
                Me_shortname = value
            End Set
        End Property

        Public Property PictureMaterial() As Bitmap
            Get
                Return Me_pictureMaterial
            End Get
            Set(ByVal value As Bitmap)
                Me_pictureMaterial = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' The single constructor sets every field. IsAdiabat is kept separately from Temperature and
    ''' Rs, and nothing in this class zeroes or ignores those two values when the flag is True.
    ''' </summary>
    Public Class InputDataBoundary

        Private Me_isAdiabat As Boolean
        Private Me_length As Double
        Private Me_name As String
        Private Me_rs As Double
        Private Me_shortName As String
        Private Me_temp As Double

        ''' <summary>
        ''' The list is created with the object, so InputData_BoundaryGeometryList is never Nothing
        ''' unless a caller assigns Nothing. The getter returns the live list, so adding coordinates
        ''' through it changes this boundary directly.
        ''' </summary>
        Private Me_geometryList As New List(Of GeometryCoordinate)

        ''' <summary>
        ''' Constructor for BoundaryValueClass
        ''' </summary>
        ''' <param name="shortName">Reference key (Short name of boundary e.g. Rse, T_i</param>
        ''' <param name="isAdiabat">If the temperatire e.g. is zero then transmission is zero</param>
        ''' <param name="length">Length of the boundar)ary</param>
        ''' <param name="name">Name of the boundary</param>
        ''' <param name="temp">Temperature of the boundary</param>
        ''' <param name="rs">Thermal resistivity of the boundary</param>
        Public Sub New(ByVal isAdiabat As Boolean, ByVal length As Double, ByVal name As String, ByVal rs As Double, ByVal shortName As String, ByVal temp As Double)
            ' None of the string fields has a "" start value, unlike MaterialItem, so a Nothing
            ' name or shortName passed in stays Nothing.
            Me_isAdiabat = isAdiabat
            Me_length = length
            Me_name = name
            Me_rs = rs
            Me_shortName = shortName
            Me_temp = temp
        End Sub


        ''' <summary>
        ''' Geometry List for Boundary
        ''' </summary>
        Public Property InputData_BoundaryGeometryList As List(Of GeometryCoordinate)
            Get
                Return Me_geometryList
            End Get
            Set(value As List(Of GeometryCoordinate))
                ' The setter swaps only the reference. Anyone still holding the old list keeps
                ' editing a list this object no longer uses.
                Me_geometryList = value
            End Set
        End Property

        ''' <summary>
        ''' Is Adiabate or not?
        ''' </summary>
        Public Property IsAdiabat As Boolean
            Get
                Return Me_isAdiabat
            End Get
            Set(value As Boolean)
                Me_isAdiabat = value
            End Set
        End Property


        ''' <summary>
        ''' Length of the boundary
        ''' </summary>
        Public Property Length As Double
            Get
                Return Me_length
            End Get
            Set(value As Double)
                Me_length = value
            End Set
        End Property


        ''' <summary>
        ''' Name of the boundary
        ''' </summary>
        Public Property Name As String
            Get
                Return Me_name
            End Get
            Set(value As String)
                Me_name = value
            End Set
        End Property


        ''' <summary>
        ''' Thermal resistivity of the boundary
        ''' </summary>
        Public Property Rs As Double
            Get
                Return Me_rs
            End Get
            Set(value As Double)
                Me_rs = value
            End Set
        End Property


        ''' <summary>
        ''' Short name (reference) of the boundary
        ''' </summary>
        Public Property ShortName As String
            Get
                Return Me_shortName
            End Get
            Set(value As String)
                Me_shortName = value
            End Set
        End Property


        ''' <summary>
        ''' Temperature of the boundary
        ''' </summary>
        Public Property Temperature As Double
            Get
                Return Me_temp
            End Get
            Set(value As Double)
                Me_temp = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' This class holds the same U-value fields as UValueItem plus a position list. Neither class
    ''' converts to or updates the other.
    ''' </summary>
    Public Class InputDataUValue
        Private Me_name As String = ""
        Private Me_shortName As String = ""
        Private Me_length As Double
        Private Me_uValue As Double
        ''' <summary>
        ''' The single constructor always overwrites this start value of 1 with the fx argument.
        ''' </summary>
        Private Me_fx As Double = 1
        Private Me_fxName As String = ""
        Private Me_fxLongName As String = ""

        ''' <summary>
        ''' The position list is created with the object and is never Nothing unless a caller
        ''' assigns Nothing. The getter returns the live list.
        ''' </summary>
        Private Me_uValuePositionList As New List(Of GeometryUValuePosition)


        ''' <summary>
        ''' Constructor for U-Value
        ''' </summary>
        ''' <param name="name">Initialize name of U-Value</param>
        ''' <param name="shortName">Initialize short name of U-Value</param>
        ''' <param name="length">Initialize length of position</param>
        ''' <param name="uValue">Initialize U-Value of line</param>
        ''' <param name="fx">Initialize Fx factor of line</param>
        ''' <param name="fxName">Initialize name of Fy factor of line</param>
        ''' <param name="fxLongName">Initialize long name of Fy factor of line</param>
        Public Sub New(ByVal name As String, ByVal shortName As String, ByVal length As Double, ByVal uValue As Double, ByVal fx As Double,
                       ByVal fxName As String, fxLongName As String)
            Me_name = name
            Me_shortName = shortName
            Me_length = length
            Me_uValue = uValue
            Me_fx = fx
            Me_fxName = fxName
            Me_fxLongName = fxLongName
        End Sub


        ''' <summary>
        ''' List with position/geometry
        ''' </summary>
        Public Property InputData_UValueGeometryList As List(Of GeometryUValuePosition)
            Get
                Return Me_uValuePositionList
            End Get
            Set(value As List(Of GeometryUValuePosition))
                Me_uValuePositionList = value
            End Set
        End Property


        ''' <summary>
        ''' Factor for U-Value
        ''' </summary>
        Public Property Fx As Double
            Get
                Return Me_fx
            End Get
            Set(value As Double)
                Me_fx = value
            End Set
        End Property

        ''' <summary>
        ''' Description of factor for U-Value
        ''' </summary>
        Public Property FxLongName As String
            Get
                Return Me_fxLongName
            End Get
            Set(value As String)
                Me_fxLongName = value
            End Set
        End Property

        ''' <summary>
        ''' Name of factor for U-Value
        ''' </summary>
        Public Property FxName As String
            Get
                Return Me_fxName
            End Get
            Set(value As String)
                Me_fxName = value
            End Set
        End Property

        ''' <summary>
        ''' Name of U-Value
        ''' </summary>
        Public Property Name As String
            Get
                Return Me_name
            End Get
            Set(value As String)
                Me_name = value
            End Set
        End Property

        ''' <summary>
        ''' Short name (Reference) of U-Value
        ''' </summary>
        Public Property ShortName As String
            Get
                Return Me_shortName
            End Get
            Set(value As String)
                Me_shortName = value
            End Set
        End Property

        ''' <summary>
        ''' Length of U-Value
        ''' </summary>
        Public Property ValueLength As Double
            Get
                Return Me_length
            End Get
            Set(value As Double)
                Me_length = value
            End Set
        End Property


        ''' <summary>
        ''' U-Value
        ''' </summary>
        Public Property ValueU As Double
            Get
                Return Me_uValue
            End Get
            Set(value As Double)
                Me_uValue = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' The single constructor sets every field except the geometry list, which starts empty.
    ''' Strings have no "" start value, so a Nothing argument stays Nothing.
    ''' </summary>
    Public Class InputDataMaterialArea

        Private Me_lambda As Double
        Private Me_lambdaY As Double
        Private Me_name As String
        Private Me_shortName As String
        Private Me_pictureMaterial As Bitmap

        ''' <summary>
        ''' Coordinates added through InputData_AreaGeometryList go straight into this list, because
        ''' the getter does not copy it.
        ''' </summary>
        Private Me_geometryList As New List(Of GeometryCoordinate)
        ''' <summary>
        ''' Constructor for material area class in geometry
        ''' </summary>
        ''' <param name="shortName">Reference key (shortname)</param>
        ''' <param name="name">Name of the material</param>
        ''' <param name="lambda">Lambda of the material</param>
        ''' <param name="lambdaY">LambdaY of the material</param>
        ''' <param name="PictureMaterial">Picture of the material</param>
        Public Sub New(ByVal shortName As String, name As String, ByVal lambda As Double, ByVal lambdaY As Double, PictureMaterial As Bitmap)

            Me_shortName = shortName
            Me_name = name
            Me_lambda = lambda
            Me_lambdaY = lambdaY
            ' The material picture is stored by reference. The same Bitmap may be shared with the
            ' MaterialItem it came from, so disposing it affects both.
            Me_pictureMaterial = PictureMaterial

        End Sub


        ''' <summary>
        ''' Area/Geometry List for material
        ''' </summary>
        Public Property InputData_AreaGeometryList As List(Of GeometryCoordinate)
            Get
                Return Me_geometryList
            End Get
            Set(value As List(Of GeometryCoordinate))
                Me_geometryList = value
            End Set
        End Property


        ''' <summary>
        ''' Lambda of material
        ''' </summary>
        Public Property Lambda As Double
            Get
                Return Me_lambda
            End Get
            Set(value As Double)
                Me_lambda = value
            End Set
        End Property

        ''' <summary>
        ''' LambdaY of material
        ''' </summary>
        Public Property LambdaY As Double
            Get
                Return Me_lambdaY
            End Get
            Set(value As Double)
                Me_lambdaY = value
            End Set
        End Property

        ''' <summary>
        ''' Name of the material
        ''' </summary>
        Public Property Name As String
            Get
                Return Me_name
            End Get
            Set(value As String)
                Me_name = value
            End Set
        End Property

        ''' <summary>
        ''' Picture of the material
        ''' </summary>
        Public Property PictureMaterial As Bitmap
            Get
                Return Me_pictureMaterial
            End Get
            Set(value As Bitmap)
                Me_pictureMaterial = value
            End Set
        End Property

        ''' <summary>
        ''' Names (reference) of the material
        ''' </summary>
        Public Property ShortName As String
            Get
                Return Me_shortName
            End Get
            Set(value As String)
                Me_shortName = value
            End Set
        End Property


    End Class


    ''' <summary>
    ''' Class for PSI Values Calculation-Table (Tab1 in report service)
    ''' </summary>
    Public Class ResultFValuesClass

        ''' <summary>
        ''' Every value is stored as passed and nothing is derived inside this class. The shortname
        ''' strings have no "" start value, so they may be Nothing if passed so.
        ''' </summary>
        Private Me_convergenzInPerCent As Double
        Private Me_criticalTemperature As Double
        Private Me_minTemperatureInside As Double
        Private Me_minTemperatureOutside As Double
        Private Me_outsideTemperature As Double
        Private Me_roomTemperature As Double
        Private Me_textKindOfHeatflows As String
        Private Me_totalHeatFlowBase As Double
        Private Me_totalHeatFlowConvergence As Double
        Private Me_value_f_Rsi As Double
        Private Me_value_tab1 As Double
        Private Me_str_tab1corr As String
        Private Me_str_tab1mate As String
        Private Me_str_tab1place As String

        ''' <summary>
        ''' The boundary list starts empty and is filled by the caller after construction. It is not
        ''' one of the constructor arguments.
        ''' </summary>
        Private Me_boundaryConditionList As New List(Of BoundaryItem)

        ''' <summary>
        ''' Constructor for result class for f_values
        ''' </summary>
        ''' <param name="convergenzInPerCent">Convergence value in %</param>
        ''' <param name="criticalTemperature">Critical temperature</param>
        ''' <param name="minTemperatureInside">Minimal temperature inside</param>
        ''' <param name="minTemperatureOutside">Minimal temperature outside</param>
        ''' <param name="outsideTemperature">Outside temperature</param>
        ''' <param name="roomTemperature">Room temperature</param>
        ''' <param name="textKindOfHeatflows">Text (name) of heatflow</param>
        ''' <param name="totalHeatFlowBase">Base value of heatflow</param>
        ''' <param name="totalHeatFlowConvergence">Convergence value of heatflow</param>
        ''' <param name="value_f_Rsi">fRsi value</param>
        ''' <param name="Value_Tab1">Critical temperature multiply 2</param>
        ''' <param name="Str_Tab1Corr">Critical temperature shortname</param>
        ''' <param name="Str_Tab1Mate">Minimum temperature at component surface inside shortname </param>
        ''' <param name="Str_Tab1Place">Critical temperature at location shortname</param>
        Public Sub New(ByVal convergenzInPerCent As Double, ByVal criticalTemperature As Double, ByVal minTemperatureInside As Double, ByVal minTemperatureOutside As Double, ByVal outsideTemperature As Double, ByVal roomTemperature As Double, ByVal textKindOfHeatflows As String, ByVal totalHeatFlowBase As Double, ByVal totalHeatFlowConvergence As Double, ByVal value_f_Rsi As Double, ByVal Value_Tab1 As Double, ByVal Str_Tab1Corr As String, ByVal Str_Tab1Mate As String, ByVal Str_Tab1Place As String)

            Me_convergenzInPerCent = convergenzInPerCent
            Me_criticalTemperature = criticalTemperature
            Me_minTemperatureInside = minTemperatureInside
            Me_minTemperatureOutside = minTemperatureOutside
            Me_outsideTemperature = outsideTemperature
            Me_roomTemperature = roomTemperature
            Me_textKindOfHeatflows = textKindOfHeatflows
            Me_totalHeatFlowBase = totalHeatFlowBase
            Me_totalHeatFlowConvergence = totalHeatFlowConvergence
            Me_value_f_Rsi = value_f_Rsi
            ' Value_Tab1 is stored as passed; nothing here computes it from the critical
            ' temperature. Setting CriticalTemperature later leaves Value_Tab1 unchanged, so the
            ' caller must update both together.
            Me_value_tab1 = Value_Tab1
            Me_str_tab1corr = Str_Tab1Corr
            Me_str_tab1mate = Str_Tab1Mate
            Me_str_tab1place = Str_Tab1Place

        End Sub


        ''' <summary>
        ''' List for boundary information
        ''' </summary>
        Public Property BoundaryListFValues As List(Of BoundaryItem)
            Get
                Return Me_boundaryConditionList
            End Get
            Set(value As List(Of BoundaryItem))
                Me_boundaryConditionList = value
            End Set
        End Property


        ''' <summary>
        ''' Convergence vaalue in percent
        ''' </summary>
        Public Property ConvergenzInPerCent As Double
            Get
                Return Me_convergenzInPerCent
            End Get
            Set(value As Double)
                Me_convergenzInPerCent = value
            End Set
        End Property

        ''' <summary>
        ''' Critical temperature
        ''' </summary>
        Public Property CriticalTemperature As Double
            Get
                Return Me_criticalTemperature
            End Get
            Set(value As Double)
                Me_criticalTemperature = value
            End Set
        End Property

        ''' <summary>
        ''' Minimal temperature inside
        ''' </summary>
        Public Property MinTemperatureInside As Double
            Get
                Return Me_minTemperatureInside
            End Get
            Set(value As Double)
                Me_minTemperatureInside = value
            End Set
        End Property

        ''' <summary>
        ''' Minimal temperature outside
        ''' </summary>
        Public Property MinTemperatureOutside As Double
            Get
                Return Me_minTemperatureOutside
            End Get
            Set(value As Double)
                Me_minTemperatureOutside = value
            End Set
        End Property

        ''' <summary>
        ''' Outside temperature
        ''' </summary>
        Public Property OutsideTemperature As Double
            Get
                Return Me_outsideTemperature
            End Get
            Set(value As Double)
                Me_outsideTemperature = value
            End Set
        End Property


        ''' <summary>
        ''' Room temperature
        ''' </summary>
        Public Property RoomTemperature As Double
            Get
                Return Me_roomTemperature
            End Get
            Set(value As Double)
                Me_roomTemperature = value
            End Set
        End Property

        ''' <summary>
        ''' Text (name) of heatflow
        ''' </summary>
        Public Property TextKindOfHeatflows As String
            Get
                Return Me_textKindOfHeatflows
            End Get
            Set(value As String)
                Me_textKindOfHeatflows = value
            End Set
        End Property


        ''' <summary>
        ''' Base value of heatflow
        ''' </summary>
        Public Property TotalHeatFlowBase As Double
            Get
                Return Me_totalHeatFlowBase
            End Get
            Set(value As Double)
                Me_totalHeatFlowBase = value
            End Set
        End Property

        ''' <summary>
        ''' Convergence value of heatflow
        ''' </summary>
        Public Property TotalHeatFlowConvergence As Double
            Get
                Return Me_totalHeatFlowConvergence
            End Get
            Set(value As Double)
                Me_totalHeatFlowConvergence = value
            End Set
        End Property

        ''' <summary>
        ''' fRsi value
        ''' </summary>
        Public Property Value_f_Rsi As Double
            Get
                Return Me_value_f_Rsi
            End Get
            Set(value As Double)
                Me_value_f_Rsi = value
            End Set
        End Property

        ''' <summary>
        ''' Critical temperature * 2
        ''' </summary>
        Public Property Value_Tab1 As Double
            Get
                Return Me_value_tab1
            End Get
            Set(value As Double)
                Me_value_tab1 = value
            End Set
        End Property

        ''' <summary>
        ''' Critical temperature shortname
        ''' </summary>
        Public Property Str_Tab1Corr As String
            Get
                Return Me_str_tab1corr
            End Get
            Set(value As String)
                Me_str_tab1corr = value
            End Set
        End Property

        ''' <summary>
        ''' Minimum temperature at component surface inside shortname
        ''' </summary>
        Public Property Str_Tab1Mate As String
            Get
                Return Me_str_tab1mate
            End Get
            Set(value As String)
                Me_str_tab1mate = value
            End Set
        End Property

        ''' <summary>
        ''' Critical temperature at location shortname
        ''' </summary>
        Public Property Str_Tab1Place As String
            Get
                Return Me_str_tab1place
            End Get
            Set(value As String)
                Me_str_tab1place = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Class for PSI Values Calculation-Table (Tab2 in report service)
    ''' </summary>
    Public Class ResultPsiValuesClass

        ''' <summary>
        ''' This class holds stored values only; Value_Psi, Value_L2D and Value_f_L2D are not
        ''' computed from each other here.
        ''' </summary>
        Private Me_convergenzInPerCent As Double
        Private Me_maxDeltaTemperature As Double
        Private Me_textKindOfHeatflows As String
        Private Me_totalHeatFlowBase As Double
        Private Me_totalHeatFlowConvergence As Double
        Private Me_value_f_L2D As Double
        Private Me_value_L2D As Double
        Private Me_value_Psi As Double
        Private Me_value_Psi_rechn_ers As Double
        Private Me_value_Psi_ref_det As Double
        Private Me_value_Psi_ref_Ers As Double

        ''' <summary>
        ''' The boundary list starts empty and is not part of the constructor. The getter returns
        ''' the live list.
        ''' </summary>
        Private Me_boundaryConditionList As New List(Of BoundaryItem)


        ''' <summary>
        ''' Constructor for result class for Psi values
        ''' </summary>
        ''' <param name="convergenzInPerCent">Convergence value in %</param>
        ''' <param name="maxDeltaTemperature">Max. delta temperature multiply with f_L2D</param>
        ''' <param name="textKindOfHeatflows">Text (name) of heatflow</param>
        ''' <param name="totalHeatFlowBase">Base value of heatflow</param>
        ''' <param name="totalHeatFlowConvergence">Convergence value of heatflow</param>
        ''' <param name="value_f_L2D">f_L2D value</param>
        ''' <param name="value_L2D">L2D value</param>
        ''' <param name="value_Psi">Final psi value</param>
        ''' <param name="value_Psi_rechn_ers">Calculated replacement value</param>
        ''' <param name="value_Psi_ref_det">PSI ref detailed value</param>
        ''' <param name="value_Psi_ref_Ers">PSI ref replacement value (max)</param>
        Public Sub New(ByVal convergenzInPerCent As Double,
                       ByVal maxDeltaTemperature As Double,
                       ByVal textKindOfHeatflows As String,
                       ByVal totalHeatFlowBase As Double,
                       ByVal totalHeatFlowConvergence As Double,
                       ByVal value_f_L2D As Double,
                       ByVal value_L2D As Double,
                       ByVal value_Psi As Double,
                       ByVal value_Psi_rechn_ers As Double,
                       ByVal value_Psi_ref_det As Double,
                       ByVal value_Psi_ref_Ers As Double)

            Me_convergenzInPerCent = convergenzInPerCent
            ' MaxDeltaTemperature is stored as passed and is not computed from Value_f_L2D.
            ' Changing Value_f_L2D later leaves it unchanged.
            Me_maxDeltaTemperature = maxDeltaTemperature
            Me_textKindOfHeatflows = textKindOfHeatflows
            Me_totalHeatFlowBase = totalHeatFlowBase
            Me_totalHeatFlowConvergence = totalHeatFlowConvergence
            Me_value_f_L2D = value_f_L2D
            Me_value_L2D = value_L2D
            Me_value_Psi = value_Psi
            Me_value_Psi_rechn_ers = value_Psi_rechn_ers
            Me_value_Psi_ref_det = value_Psi_ref_det
            Me_value_Psi_ref_Ers = value_Psi_ref_Ers

        End Sub


        ''' <summary>
        ''' List for boundary information
        ''' </summary>
        Public Property BoundaryListPsiValues As List(Of BoundaryItem)
            Get
                Return Me_boundaryConditionList
            End Get
            Set(value As List(Of BoundaryItem))
                Me_boundaryConditionList = value
            End Set
        End Property


        ''' <summary>
        ''' Convergence vaalue in percent
        ''' </summary>
        Public Property ConvergenzInPerCent As Double
            Get
                Return Me_convergenzInPerCent
            End Get
            Set(value As Double)
                Me_convergenzInPerCent = value
            End Set
        End Property


        ''' <summary>
        ''' Max. delta temperature multiply with f_L2D
        ''' </summary>
        Public Property MaxDeltaTemperature As Double
            Get
                Return Me_maxDeltaTemperature
            End Get
            Set(value As Double)
                Me_maxDeltaTemperature = value
            End Set
        End Property

        ''' <summary>
        ''' Text (name) of heatflow
        ''' </summary>
        Public Property TextKindOfHeatflows As String
            Get
                Return Me_textKindOfHeatflows
            End Get
            Set(value As String)
                Me_textKindOfHeatflows = value
            End Set
        End Property


        ''' <summary>
        ''' Base value of heatflow
        ''' </summary>
        Public Property TotalHeatFlowBase As Double
            Get
                Return Me_totalHeatFlowBase
            End Get
            Set(value As Double)
                Me_totalHeatFlowBase = value
            End Set
        End Property

        ''' <summary>
        ''' Convergence value of heatflow
        ''' </summary>
        Public Property TotalHeatFlowConvergence As Double
            Get
                Return Me_totalHeatFlowConvergence
            End Get
            Set(value As Double)
                Me_totalHeatFlowConvergence = value
            End Set
        End Property


        ''' <summary>
        ''' f_L2D value
        ''' </summary>
        Public Property Value_f_L2D As Double
            Get
                Return Me_value_f_L2D
            End Get
            Set(value As Double)
                Me_value_f_L2D = value
            End Set
        End Property

        ''' <summary>
        ''' L2D value
        ''' </summary>
        Public Property Value_L2D As Double
            Get
                Return Me_value_L2D
            End Get
            Set(value As Double)
                Me_value_L2D = value
            End Set
        End Property

        ''' <summary>
        ''' Final psi value
        ''' </summary>
        Public Property Value_Psi As Double
            Get
                Return Me_value_Psi
            End Get
            Set(value As Double)
                Me_value_Psi = value
            End Set
        End Property

        ''' <summary>
        ''' Calculated replacement value
        ''' </summary>
        Public Property Value_Psi_rechn_ers As Double
            Get
                Return Me_value_Psi_rechn_ers
            End Get
            Set(value As Double)
                Me_value_Psi_rechn_ers = value
            End Set
        End Property

        ''' <summary>
        ''' PSI ref detailed value
        ''' </summary>
        Public Property Value_Psi_ref_det As Double
            Get
                Return Me_value_Psi_ref_det
            End Get
            Set(value As Double)
                Me_value_Psi_ref_det = value
            End Set
        End Property

        ''' <summary>
        ''' PSI ref replacement value (max)
        ''' </summary>
        Public Property Value_Psi_ref_Ers As Double
            Get
                Return Me_value_Psi_ref_Ers
            End Get
            Set(value As Double)
                Me_value_Psi_ref_Ers = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Class for module/boundary list
    ''' </summary>
    Public Class ModuleListClass

        ''' <summary>
        ''' Nr is text, so comparing two entries as strings puts "10" before "2". Parse it first
        ''' wherever numeric order matters.
        ''' </summary>
        Private Me_Name As String = ""
        Private Me_Nr As String = ""
        Private Me_Description As String = ""
        Private Me_IsAttachment As Boolean = False
        Private Me_L_mod As Double
        Private Me_L_x As Double
        Private Me_L2D_mod As Double
        Private Me_TypeName As String = ""

        ''' <summary>
        ''' Constructor for module list item
        ''' </summary>
        ''' <param name="Name">Name of module</param>
        ''' <param name="Nr">Number of entry in list</param>
        ''' <param name="Description">Description of module</param>
        ''' <param name="IsAttachment">Is module in attachment list</param>
        ''' <param name="L_mod">Length of main part of geometry for module (cm)</param>
        ''' <param name="L_x">Length of attachment part of geometry for module (cm)</param>
        ''' <param name="L2D_mod">Length of all parts of geometry for module (cm)</param>
        ''' <param name="TypeName">Name of the type</param>
        Public Sub New(ByVal Name As String, ByVal Nr As String, ByVal Description As String,
                       ByVal IsAttachment As Boolean,
                       ByVal L_mod As Double, ByVal L_x As Double, ByVal L2D_mod As Double, ByVal TypeName As String)
            Me_Name = Name
            Me_Nr = Nr
            Me_Description = Description
            Me_IsAttachment = IsAttachment
            Me_L_mod = L_mod
            Me_L_x = L_x
            ' L2D_mod is stored independently and is not recomputed from L_mod and L_x. Changing
            ' either of those through its setter leaves L2D_mod as it was.
            Me_L2D_mod = L2D_mod
            Me_TypeName = TypeName
        End Sub


        ''' <summary>
        ''' Name of module
        ''' </summary>
        Public Property Name() As String
            Get
                Return Me_Name
            End Get
            Set(ByVal value As String)
                Me_Name = value
            End Set
        End Property


        ''' <summary>
        ''' Number of entry in list
        ''' </summary>
        Public Property Nr() As String
            Get
                Return Me_Nr
            End Get
            Set(ByVal value As String)
                Me_Nr = value
            End Set
        End Property


        ''' <summary>
        ''' Description of module
        ''' </summary>
        Public Property Description() As String
            Get
                Return Me_Description
            End Get
            Set(ByVal value As String)
                Me_Description = value
            End Set
        End Property


        ''' <summary>
        ''' Is module in attachment list
        ''' </summary>
        Public Property IsAttachment() As Boolean
            Get
                Return Me_IsAttachment
            End Get
            Set(ByVal value As Boolean)
                Me_IsAttachment = value
            End Set
        End Property


        ''' <summary>
        ''' Length of main part of geometry for module (cm)
        ''' </summary>
        Public Property L_mod() As Double
            Get
                Return Me_L_mod
            End Get
            Set(ByVal value As Double)
                Me_L_mod = value
            End Set
        End Property


        ''' <summary>
        ''' Length of attachment part of geometry for module (cm)
        ''' </summary>
        Public Property L_x() As Double
            Get
                Return Me_L_x
            End Get
            Set(ByVal value As Double)
                Me_L_x = value
            End Set
        End Property


        ''' <summary>
        ''' Length of all parts of geometry for module (cm)
        ''' </summary>
        Public Property L2D_mod() As Double
            Get
                Return Me_L2D_mod
            End Get
            Set(ByVal value As Double)
                Me_L2D_mod = value
            End Set
        End Property

        ''' <summary>
        ''' Name/Type of boundary
        ''' </summary>
        Public Property TypeName() As String
            Get
                Return Me_TypeName
            End Get
            Set(ByVal value As String)
                Me_TypeName = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Class for PSI Values Calculation-Table (Tab7 in report service)
    ''' </summary>
    Public Class PsiValueCalcTableClass

        ''' <summary>
        ''' Nr is kept as text here too, so string ordering puts "10" before "2".
        ''' </summary>
        Private Me_Nr As String = ""
        Private Me_Formula As String = ""
        Private Me_ShortName As String = ""
        Private Me_Value As Double

        ''' <summary>
        ''' Constructor for PsiValueCalcTableClass
        ''' </summary>
        ''' <param name="nr">Number in list</param>
        ''' <param name="formula">Name (text) of formula</param>
        ''' <param name="shortname">Shortname (Reference) of formula</param>
        ''' <param name="value">Value of formula</param>
        Public Sub New(ByVal nr As String, ByVal formula As String, ByVal shortname As String,
                       ByVal value As Double)
            ' All four fields are overwritten, so the "" start values only matter if Nothing is
            ' never passed. A Nothing argument is stored as Nothing.
            Me_Nr = nr
            Me_Formula = formula
            Me_ShortName = shortname
            Me_Value = value
        End Sub


        ''' <summary>
        ''' Number (in list) for formula
        ''' </summary>
        Public Property Nr() As String
            Get
                Return Me_Nr
            End Get
            Set(ByVal value As String)
                Me_Nr = value
            End Set
        End Property


        ''' <summary>
        ''' Name/Text/Formula
        ''' </summary>
        Public Property Formula() As String
            Get
                Return Me_Formula
            End Get
            Set(ByVal value As String)
                Me_Formula = value
            End Set
        End Property


        ''' <summary>
        ''' Shortname (Reference) of formula
        ''' </summary>
        Public Property ShortName() As String
            Get
                Return Me_ShortName
            End Get
            Set(ByVal value As String)
                Me_ShortName = value
            End Set
        End Property


        ''' <summary>
        ''' Value of formula
        ''' </summary>
        Public Property Value() As Double
            Get
                Return Me_Value
            End Get
            Set(ByVal value As Double)
                Me_Value = value
            End Set
        End Property

    End Class


    Public Class UValueItem

        Private Me_name As String = ""
        Private Me_shortName As String = ""
        Private Me_length As Double
        Private Me_uValue As Double
        ''' <summary>
        ''' Fx starts at 1 so that an item built by the psi constructor acts unscaled. The full
        ''' constructor overwrites it with whatever is passed, including 0.
        ''' </summary>
        Private Me_fx As Double = 1
        Private Me_fxName As String = ""
        Private Me_fxLongName As String = ""


        ''' <summary>
        ''' Constructor for U-Value
        ''' </summary>
        ''' <param name="name">Initialize name of U-Value</param>
        ''' <param name="shortName">Initialize short name of U-Value</param>
        ''' <param name="length">Initialize length of position</param>
        ''' <param name="uValue">Initialize U-Value of line</param>
        ''' <param name="fx">Initialize Fx factor of line</param>
        ''' <param name="fxName">Initialize name of Fy factor of line</param>
        ''' <param name="fxLongName">Initialize long name of Fy factor of line</param>
        Public Sub New(ByVal name As String, ByVal shortName As String, ByVal length As Double, ByVal uValue As Double, ByVal fx As Double,
                       ByVal fxName As String, fxLongName As String)
            Me_name = name
            Me_shortName = shortName
            Me_length = length
            Me_uValue = uValue
            Me_fx = fx
            Me_fxName = fxName
            Me_fxLongName = fxLongName
        End Sub

        ''' <summary>
        ''' Constructor for Psi-Value (no length value and no fx factor)
        ''' </summary>
        ''' <param name="name">Name of the value</param>
        ''' <param name="shortName">Reference key of the value</param>
        ''' <param name="uValue">Value (Psi value)</param>
        Public Sub New(ByVal name As String, ByVal shortName As String, ByVal uValue As Double)
            ' This constructor leaves the length at 0, Fx at its start value of 1 and both fx
            ' names at "". A product with Fx therefore keeps the psi value, while a product with
            ' ValueLength comes out as 0. Example: psi 0.05 gives ValueU * Fx = 0.05 but ValueU *
            ' ValueLength = 0.
            Me_name = name
            Me_shortName = shortName
            Me_uValue = uValue
        End Sub


        ''' <summary>
        ''' Factor for U-Value
        ''' </summary>
        Public Property Fx() As Double
            Get
                Return Me_fx
            End Get
            Set(ByVal value As Double)
                Me_fx = value
            End Set
        End Property


        ''' <summary>
        ''' Description of factor for U-Value
        ''' </summary>
        Public Property FxLongName() As String
            Get
                Return Me_fxLongName
            End Get
            Set(ByVal value As String)
                Me_fxLongName = value
            End Set
        End Property


        ''' <summary>
        ''' Name of factor for U-Value
        ''' </summary>
        Public Property FxName() As String
            Get
                Return Me_fxName
            End Get
            Set(ByVal value As String)
                Me_fxName = value
            End Set
        End Property


        ''' <summary>
        ''' Name of U-Value
        ''' </summary>
        Public Property Name() As String
            Get
                Return Me_name
            End Get
            Set(ByVal value As String)
                Me_name = value
            End Set
        End Property


        ''' <summary>
        ''' Short name (Reference) of U-Value
        ''' </summary>
        Public Property ShortName() As String
            Get
                Return Me_shortName
            End Get
            Set(ByVal value As String)
                Me_shortName = value
            End Set
        End Property


        ''' <summary>
        ''' Length of U-Value
        ''' </summary>
        Public Property ValueLength() As Double
            Get
                Return Me_length
            End Get
            Set(ByVal value As Double)
                Me_length = value
            End Set
        End Property


        ''' <summary>
        ''' U-Value
        ''' </summary>
        Public Property ValueU() As Double
            Get
                Return Me_uValue
            End Get
            Set(ByVal value As Double)
                Me_uValue = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' The matrix and the psi line list are created with the object, so neither getter returns
    ''' Nothing unless a caller assigns Nothing. Both getters return the live instances, and changes
    ''' made through them land in this item.
    ''' </summary>
    Public Class L2DCalcItem

        Private Me_l2dMatrix As New L2DMatrixItem

        Private Me_l2dPsiCalcList As New List(Of L2DPsiCalcLine)

        ''' <summary>
        ''' Property for matrix calc
        ''' </summary>
        Public Property L2dMatrix() As L2DMatrixItem
            Get
                Return Me_l2dMatrix
            End Get
            Set(ByVal value As L2DMatrixItem)
                Me_l2dMatrix = value
            End Set
        End Property


        ''' <summary>
        ''' Property for Psi lines
        ''' </summary>
        Public Property L2dPsiCalcList() As List(Of L2DPsiCalcLine)
            Get
                Return Me_l2dPsiCalcList
            End Get
            Set(ByVal value As List(Of L2DPsiCalcLine))
                Me_l2dPsiCalcList = value
            End Set
        End Property


        ''' <summary>
        ''' Unlike the matrix and the psi list, this field has no start value. PictureRoomDefiniton
        ''' is Nothing until it is set, so code that draws it must check for Nothing first.
        ''' </summary>
        Private Me_pictureRoomDefiniton As Bitmap
        ''' <summary>
        ''' Property for room picture
        ''' </summary>
        Public Property PictureRoomDefiniton() As Bitmap
            Get
                Return Me_pictureRoomDefiniton
            End Get
            Set(ByVal value As Bitmap)
                Me_pictureRoomDefiniton = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' The header and the line list share the type L2DMatrixLine but are kept in separate lists,
    ''' and both start empty. A line added to one does not appear in the other.
    ''' </summary>
    Public Class L2DMatrixItem
        ''' <summary>
        ''' Setting L2dMatrixHeader or L2dMatrixLineList replaces the whole list reference, not its
        ''' contents.
        ''' </summary>
        Private Me_header As New List(Of L2DMatrixLine)
        Private Me_lineList As New List(Of L2DMatrixLine)

        ''' <summary>
        ''' Property for matrix header with title and gradient picture
        ''' </summary>
        Public Property L2dMatrixHeader() As List(Of L2DMatrixLine)
            Get
                Return Me_header
            End Get
            Set(ByVal value As List(Of L2DMatrixLine))
                Me_header = value
            End Set
        End Property


        ''' <summary>
        ''' Property for Lines for all rooms
        ''' </summary>
        Public Property L2dMatrixLineList() As List(Of L2DMatrixLine)
            Get
                Return Me_lineList
            End Get
            Set(ByVal value As List(Of L2DMatrixLine))
                Me_lineList = value
            End Set
        End Property

    End Class


    ' Special edition with logo
    Friend Class SpecialEditionClass


        ''' <summary>
        ''' The class is visible only inside this assembly. IsSpecialEdition and WithLogo are
        ''' independent flags that both start False, and nothing here ties printing the logo to the
        ''' edition flag.
        ''' </summary>
        Private Me_isSpecialEdition As Boolean
        ''' <summary>
        ''' The logo starts as an empty 32x32 ARGB bitmap, so PictureLogo is never Nothing unless a
        ''' caller assigns Nothing. The setter only swaps the reference, and disposing the previous
        ''' bitmap is left to whoever created it.
        ''' </summary>
        Private Me_pictureLogo As New System.Drawing.Bitmap(32, 32, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Private Me_withLogo As Boolean


        ''' <summary>
        ''' Property is a special edition or not
        ''' </summary>
        Public Property IsSpecialEdition() As Boolean
            Get
                Return Me_isSpecialEdition
            End Get
            Set(ByVal value As Boolean)
                Me_isSpecialEdition = value
            End Set
        End Property


        ''' <summary>
        ''' Property for saving logo picture
        ''' </summary>
        Public Property PictureLogo() As Bitmap
            Get
                Return Me_pictureLogo
            End Get
            Set(ByVal value As Bitmap)
                Me_pictureLogo = value
            End Set
        End Property


        ''' <summary>
        ''' Property for printing with logo
        ''' </summary>
        Public Property WithLogo() As Boolean
            Get
                Return Me_withLogo
            End Get
            Set(ByVal value As Boolean)
                Me_withLogo = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' DeltaT, L2dValue, Factor and Q are all set by the only constructor. L2dValueMultFactor is
    ''' the single value derived here.
    ''' </summary>
    Public Class L2DRoomToRoomLine
        Private Me_deltaT As Double
        ''' <summary>
        ''' The start value 1 is always overwritten by the only constructor, so a Factor of 0 passed
        ''' there stays 0 and zeroes L2dValueMultFactor.
        ''' </summary>
        Private Me_factor As Double = 1
        Private Me_l2dValue As Double
        Private Me_name As String = ""
        Private Me_q As Double

        ''' <summary>
        ''' Constructor for l2d room to room line
        ''' </summary>
        ''' <param name="Name">Name of list line</param>
        ''' <param name="DeltaT">Delta temperature between a and b</param>
        ''' <param name="Factor">Factor for line</param>
        ''' <param name="L2dValue">L2d of line</param>
        ''' <param name="Q">Total of calced value</param>
        Public Sub New(ByVal Name As String, ByVal DeltaT As Double, ByVal Factor As Double, ByVal L2dValue As Double,
                       ByVal Q As Double)
            Me_name = Name
            Me_deltaT = DeltaT
            Me_factor = Factor
            Me_l2dValue = L2dValue
            ' Q is stored as passed and is not computed from DeltaT and L2dValueMultFactor.
            ' Changing DeltaT, Factor or L2dValue later leaves Q as it was, so the caller has to
            ' keep them consistent.
            Me_q = Q

        End Sub


        ''' <summary>
        ''' Property Name for room to room list line
        ''' </summary>
        Public Property Name() As String
            Get
                Return Me_name
            End Get
            Set(ByVal value As String)
                Me_name = value

            End Set
        End Property


        ''' <summary>
        ''' Property delta temperature between room a and room b
        ''' </summary>
        Public Property DeltaT() As Double
            Get
                Return Me_deltaT
            End Get
            Set(ByVal value As Double)
                Me_deltaT = value

            End Set
        End Property


        ''' <summary>
        ''' Property factor for u-value
        ''' </summary>
        Public Property Factor() As Double
            Get
                Return Me_factor
            End Get
            Set(ByVal value As Double)
                Me_factor = value

            End Set
        End Property


        ''' <summary>
        ''' Property L2d for u-value
        ''' </summary>
        Public Property L2dValue() As Double
            Get
                Return Me_l2dValue
            End Get
            Set(ByVal value As Double)
                Me_l2dValue = value

            End Set
        End Property


        Public ReadOnly Property L2dValueMultFactor() As Double
            Get
                ' Derived on every read and never stored, so it follows any change to Factor or
                ' L2dValue at once. Example: L2dValue 0.80 with Factor 0.5 returns 0.40, and with
                ' Factor 1 it returns L2dValue unchanged.
                Return Me_l2dValue * Me_factor
            End Get
        End Property


        ''' <summary>
        ''' Property for total of value
        ''' </summary>
        Public Property Q() As Double
            Get
                Return Me_q
            End Get
            Set(ByVal value As Double)
                Me_q = value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' This class has a single constructor that sets all four fields. L2dResult is the only derived
    ''' value, and the property names use the spelling Lenght as they stand.
    ''' </summary>
    Public Class L2DUValueLine

        ''' <summary>
        ''' Unlike the factor of L2DRoomToRoomLine, this field has no start value. A caller that
        ''' passes 0 gets an L2dResult of 0.
        ''' </summary>
        Private Me_factor As Double

        Private Me_lenght As Double

        Private Me_name As String = ""

        Private Me_uValue As Double

        ''' <summary>
        ''' Consturctor for L2d u-value line
        ''' </summary>
        ''' <param name="Name">Name of line</param>
        ''' <param name="Factor">Factor for line</param>
        ''' <param name="Lenght">Lenght of line</param>
        ''' <param name="UValue">U-Value of boundary</param>
        Public Sub New(ByVal Name As String, ByVal Factor As Double, ByVal Lenght As Double, ByVal UValue As Double)

            Me_name = Name
            Me_factor = Factor
            Me_lenght = Lenght
            Me_uValue = UValue

        End Sub


        ''' <summary>
        ''' Property factor for u-value
        ''' </summary>
        Public Property Factor() As Double

            Get

                Return Me_factor

            End Get

            Set(ByVal value As Double)

                Me_factor = value

            End Set

        End Property


        ''' <summary>
        ''' L2d result (facor * lenght * U-Value)
        ''' </summary>
        Public ReadOnly Property L2dResult() As Double

            Get

                ' Computed on every read from the three stored fields and never cached, so any
                ' later change to UValue, Lenght or Factor shows up at once. Example: U-value
                ' 0.35, length 1.20 and factor 1 give 0.42, and factor 0.5 gives 0.21. A factor of
                ' 0 makes the result 0 whatever the other two values are.
                Return Me_uValue * Me_lenght * Me_factor

            End Get

        End Property


        ''' <summary>
        ''' Property length of u-value line
        ''' </summary>
        Public Property Lenght() As Double

            Get

                Return Me_lenght

            End Get

            Set(ByVal value As Double)

                Me_lenght = value

            End Set

        End Property


        ''' <summary>
        ''' Propery name of u-value line
        ''' </summary>
        Public Property Name() As String

            Get

                Return Me_name

            End Get

            Set(ByVal value As String)

                Me_name = value

            End Set

        End Property


        ''' <summary>
        ''' Property u-value
        ''' </summary>
        Public Property UValue() As Double

            Get

                Return Me_uValue

            End Get

            Set(ByVal value As Double)

                Me_uValue = value

            End Set

        End Property

    End Class


    ''' <summary>
    ''' The room-to-room list and the u-value list both start empty and are never Nothing unless a
    ''' setter is given Nothing. The stored sums are not kept in step with their contents.
    ''' </summary>
    Public Class L2DPsiCalcLine

        ''' <summary>
        ''' The getter hands out the live list, so callers that add lines modify this object
        ''' directly.
        ''' </summary>
        Private Me_l2dRoomToRoomList As New List(Of L2DRoomToRoomLine)

        Private Me_l2dUValueList As New List(Of L2DUValueLine)

        Private Me_name As String = ""

        Private Me_number As Integer = -1

        Private Me_psiValue As Double

        Private Me_suml2D As Double

        Private Me_sumQ As Double

        Private Me_sumUValue As Double

        ''' <summary>
        ''' Constructor for l2d psi calc line
        ''' </summary>
        ''' <param name="Name">Name of line</param>
        ''' <param name="Number">Number of line</param>
        ''' <param name="PsiValue">Final value for psi</param>
        ''' <param name="Suml2D">Sum of l2d (rechn L2D)</param>
        ''' <param name="SumQ">Sum of Q</param>
        ''' <param name="SumUValue">Sum of u-value line</param>
        Public Sub New(ByVal Name As String, ByVal Number As Integer, ByVal PsiValue As Double, ByVal Suml2D As Double,
                       ByVal SumQ As Double, ByVal SumUValue As Double)

            Me_name = Name
            Me_number = Number
            Me_psiValue = PsiValue
            ' The three sums and PsiValue are stored as passed. Adding or removing entries in
            ' L2dRoomToRoomList or L2dUValueList does not update Suml2D, SumQ, SumUValue or
            ' PsiValue.
            Me_suml2D = Suml2D
            Me_sumQ = SumQ
            Me_sumUValue = SumUValue

        End Sub


        ''' <summary>
        ''' Propery list for room to room value
        ''' </summary>
        Public Property L2dRoomToRoomList() As List(Of L2DRoomToRoomLine)

            Get

                Return Me_l2dRoomToRoomList

            End Get

            Set(ByVal value As List(Of L2DRoomToRoomLine))

                Me_l2dRoomToRoomList = value

            End Set

        End Property


        ''' <summary>
        ''' Property list for u-value
        ''' </summary>
        Public Property L2dUValueList() As List(Of L2DUValueLine)

            Get

                Return Me_l2dUValueList

            End Get

            Set(ByVal value As List(Of L2DUValueLine))

                Me_l2dUValueList = value

            End Set

        End Property


        ''' <summary>
        ''' Property name of line (boundary)
        ''' </summary>
        Public Property Name() As String

            Get

                Return Me_name

            End Get

            Set(ByVal value As String)

                Me_name = value

            End Set

        End Property


        ''' <summary>
        ''' Property number of line
        ''' </summary>
        Public Property Number() As Integer

            Get

                Return Me_number

            End Get

            Set(ByVal value As Integer)

                Me_number = value

            End Set

        End Property


        ''' <summary>
        ''' Property final psi value
        ''' </summary>
        Public Property PsiValue() As Double

            Get

                Return Me_psiValue

            End Get

            Set(ByVal value As Double)

                Me_psiValue = value

            End Set

        End Property


        ''' <summary>
        ''' Property sum of l2d value (rechn L2D)
        ''' </summary>
        Public Property Suml2D() As Double

            Get

                Return Me_suml2D

            End Get

            Set(ByVal value As Double)

                Me_suml2D = value

            End Set

        End Property


        ''' <summary>
        ''' Property total sum of Q
        ''' </summary>
        Public Property SumQ() As Double

            Get

                Return Me_sumQ

            End Get

            Set(ByVal value As Double)

                Me_sumQ = value

            End Set

        End Property


        ''' <summary>
        ''' Property total sum of u-value line
        ''' </summary>
        Public Property SumUValue() As Double

            Get

                Return Me_sumUValue

            End Get

            Set(ByVal value As Double)

                Me_sumUValue = value

            End Set

        End Property

    End Class


    ''' <summary>
    ''' Each matrix line holds a name, eight text cells and a gradient bitmap. Cells are strings, so
    ''' the numbers they hold are already formatted before they arrive here.
    ''' </summary>
    Public Class L2DMatrixLine

        Private Me_name As String = ""

        Private Me_pictureGradientColor As New System.Drawing.Bitmap(32, 32, Drawing.Imaging.PixelFormat.Format32bppArgb)

        ''' <summary>
        ''' This array has exactly eight slots, indexed 0 to 7, and they map one-to-one onto Value1
        ''' to Value8. Because the field is Friend, code in the same assembly can read, write or
        ''' replace the array without going through the properties. If it is replaced by a shorter
        ''' array, the higher ValueN properties throw IndexOutOfRangeException.
        ''' </summary>
        Friend Me_values As String() = {"", "", "", "", "", "", "", ""}

        ''' <summary>
        ''' Constructor for the l2d matrix item line
        ''' </summary>
        ''' <param name="Name">Name of the line</param>
        ''' <param name="Value1">Value 1 of matrix</param>
        ''' <param name="Value2">Value 2 of matrix</param>
        ''' <param name="Value3">Value 3 of matrix</param>
        ''' <param name="Value4">Value 4 of matrix</param>
        ''' <param name="Value5">Value 5 of matrix</param>
        ''' <param name="Value6">Value 6 of matrix</param>
        ''' <param name="Value7">Value 7 of matrix</param>
        ''' <param name="Value8">Value 8 of matrix</param>
        ''' <param name="pictureGradientColor">Picture for gradient</param>
        Public Sub New(ByVal Name As String, ByVal Value1 As String, ByVal Value2 As String, ByVal Value3 As String,
                       ByVal Value4 As String, ByVal Value5 As String, ByVal Value6 As String, ByVal Value7 As String,
                       ByVal Value8 As String, pictureGradientColor As Bitmap)

            Me_name = Name
            ' Every slot is overwritten here, so the "" start values never survive construction. A
            ' Nothing argument is stored as Nothing, not as "".
            Me_values(0) = Value1
            Me_values(1) = Value2
            Me_values(2) = Value3
            Me_values(3) = Value4
            Me_values(4) = Value5
            Me_values(5) = Value6
            Me_values(6) = Value7
            Me_values(7) = Value8
            ' The bitmap is kept by reference and not copied. Disposing it elsewhere also disposes
            ' this line's gradient picture.
            Me_pictureGradientColor = pictureGradientColor

        End Sub


        ''' <summary>
        ''' Property for name (Rxx)
        ''' </summary>
        Public Property Name() As String

            Get

                Return Me_name

            End Get

            Set(ByVal value As String)

                Me_name = value

            End Set

        End Property


        ''' <summary>
        ''' Get or set bitmap picture for gradient 
        ''' </summary>
        Public Property PictureGradientColor() As Bitmap

            Get

                Return Me_pictureGradientColor

            End Get

            Set(ByVal value As Bitmap)

                Me_pictureGradientColor = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 1
        ''' </summary>
        Public Property Value1() As String

            Get

                Return Me_values(0)

            End Get

            Set(ByVal value As String)

                Me_values(0) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 2
        ''' </summary>
        Public Property Value2() As String

            Get

                Return Me_values(1)

            End Get

            Set(ByVal value As String)

                Me_values(1) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 3
        ''' </summary>
        Public Property Value3() As String

            Get

                Return Me_values(2)

            End Get

            Set(ByVal value As String)

                Me_values(2) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 4
        ''' </summary>
        Public Property Value4() As String

            Get

                Return Me_values(3)

            End Get

            Set(ByVal value As String)

                Me_values(3) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 5
        ''' </summary>
        Public Property Value5() As String

            Get

                Return Me_values(4)

            End Get

            Set(ByVal value As String)

                Me_values(4) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 6
        ''' </summary>
        Public Property Value6() As String

            Get

                Return Me_values(5)

            End Get

            Set(ByVal value As String)

                Me_values(5) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 7
        ''' </summary>
        Public Property Value7() As String

            Get

                Return Me_values(6)

            End Get

            Set(ByVal value As String)

                Me_values(6) = value

            End Set

        End Property


        ''' <summary>
        ''' Property Value of Matrix 8
        ''' </summary>
        Public Property Value8() As String

            Get

                Return Me_values(7)

            End Get

            Set(ByVal value As String)

                Me_values(7) = value

            End Set

        End Property

    End Class


    ''' <summary>
    ''' Text Protocol
    ''' </summary>
    Public Class ProtocolText
        ''' <summary>
        ''' The start value "" is always overwritten by the only constructor. A Nothing argument
        ''' leaves Line as Nothing.
        ''' </summary>
        Private Me_line As String = ""

        ''' <summary>
        ''' Constructor for text protocol line
        ''' </summary>
        ''' <param name="l">Text line</param>
        Public Sub New(ByVal l As String)
            Me_line = l
        End Sub


        ''' <summary>
        ''' Property for line text
        ''' </summary>
        Public Property Line() As String
            Get
                Return Me_line
            End Get
            Set(ByVal value As String)
                Me_line = value
            End Set
        End Property

    End Class

End Namespace
