''' <summary>
''' Defines the input and output records for a compression spring calculation. Advanced_Calculate
''' forwards the input record to CompSpringAdv_Cal.A_CALCULATE and returns the output record it
''' produces. The input record carries design values and also message strings, so the text the
''' calculation can use comes from the caller. Several output members share names with input
''' members, such as txtfreelength, cbowiredia, txtcoils, txtmd, txtod and txtid. The class has no
''' fields.
''' </summary>
Public Class clsCompSpringC

#Region "Structure"
    ''' <summary>
    ''' Input record. Most selection-style members are Double or Short, including chkbuckle,
    ''' cbosafety and cbocoilprocess_1. Only the opt-prefixed members other than optspringdia are
    ''' Boolean, so each member must be set with the type declared here.
    ''' </summary>
    Public Structure Struct_CompSpgInputs
        Dim stdChoosen As Integer
        Dim LOADING As Short
        Dim DESIGN_METHOD As Short
        Dim DESIGN_CRITERIA As Short
        Dim startDia As Double
        Dim endDia As Double
        Dim txtminimumforce As Double
        Dim txtmaximumforce As Double
        Dim txtmodulus As Double
        Dim txtfulllength_1 As Double
        Dim txtprelength_1 As Double
        Dim txtcompression_1 As Double
        Dim txtmaterial As Double
        Dim txtMaterialStrength As Double
        Dim txtmindia As Double
        Dim txtmaxdia As Double
        Dim txtmindfelction As Double
        Dim txtmaxdeflection As Double
        Dim chkbuckle As Double
        Dim cbosafety As Double
        Dim cbomaterial As Double
        Dim cbocoilprocess_1 As Short
        Dim cboendtype_1 As Double
        Dim cbodirection_1 As Double
        Dim cboFatigue_1 As Double
        Dim cboAssemblyInput As Double
        Dim optspringdia As Short
        Dim optspringdia_1_1 As Boolean
        Dim optspringdia_1_2 As Boolean
        Dim optdeflection_1 As Boolean
        Dim optdeflection_2 As Boolean
        Dim txtspringIndex As Double
        Dim optspringindex As Boolean
        Dim optspringindex_1 As Boolean
        Dim txtfreelength As Double
        Dim cbowiredia As Double
        Dim txtcoils As Double
        Dim txtod As Double
        Dim txtmd As Double
        Dim txtid As Double

        'error messages
        Dim ProductTitle As String
        ''' <summary>
        ''' These error strings and ProductTitle are inputs, so the message text reaching the
        ''' calculation is whatever the caller supplies. Any left unassigned are Nothing.
        ''' </summary>
        Dim WireDia_Err As String
        Dim Standard_Err As String
        Dim Load_Err As String
        Dim PermissibleStress_Err As String
        Dim General_Err As String
    End Structure

    Public Structure Struct_CompSpgOutPuts
        ''' <summary>
        ''' stdChoosen is Double here but Integer in the input record.
        ''' </summary>
        Dim stdChoosen As Double
        Dim lblbuckleratio As Boolean
        Dim lblbucklecheck As Double
        Dim lblcompression As Double
        Dim lblprelength As Double
        Dim lblfulllength As Double
        Dim lblsolidlength As Double
        Dim lblfreelength As Double
        Dim lblwirediameter As Double
        Dim lblmeandiameter As Double
        Dim lbloutsidediameter As Double
        Dim lblinsidediameter As Double
        Dim lblspringindex As Double
        Dim lblpitch As Double
        Dim lblactivecoils As Double
        Dim lblcoilspace As Double
        Dim lblendcoils As Double
        Dim lblcoildirection As Double
        Dim lbltotaldeflection As Double
        Dim lblspringconstant As Double
        Dim lblwahlsfactor As Double
        Dim lblprestress As Double
        Dim lblfullstress As Double
        Dim lbltensilestrength As Double
        Dim lblshearstress As Double
        Dim lblpredeflection As Double
        ''' <summary>
        ''' Advanced_Calculate copies nothing from input to output itself, so these same-named
        ''' members hold only what CompSpringAdv_Cal.A_CALCULATE writes into them.
        ''' </summary>
        Dim txtfreelength As Double
        Dim cbowiredia As Double
        Dim txtmd As Double
        Dim txtod As Double
        Dim txtid As Double
        Dim txtspringIndex As Double
        Dim txtcoils As Double
        Dim lblstrengthcheck As Boolean
        Dim lblmaterialcheck As Boolean
        Dim txtcompression_1 As Double
        Dim txtprelength_1 As Double
        Dim txtfulllength_1 As Double
        Dim txtminimumforce As Double
        Dim txtmaximumforce As Double
        Dim FailureString As String
        ''' <summary>
        ''' IsGeometryFailed, like lblstrengthcheck and lblmaterialcheck, stays False if the
        ''' calculation does not set it.
        ''' </summary>
        Dim IsGeometryFailed As Boolean
    End Structure
#End Region

#Region "Public Function"
    ''' <summary>
    ''' The input record is passed ByVal and so is copied. Exceptions from the callee are not caught
    ''' here.
    ''' </summary>
    Public Function Advanced_Calculate(ByVal Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        Advanced_Calculate = CompSpringAdv_Cal.A_CALCULATE(Inputs)
    End Function
#End Region

End Class
