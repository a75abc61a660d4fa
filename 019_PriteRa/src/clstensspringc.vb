''' <summary>
''' Groups tension spring calculation inputs and results into two structures and forwards the
''' calculation to PriteRa.TensSpringAdv_Cal. A caller fills Struct_TensSpgInputs with flags,
''' dimensions, forces, option states and message texts. It passes that structure by value to
''' Advanced_Calculate and gets back the Struct_TensSpgOutputs produced by
''' TensSpringAdv_Cal.A_CALCULATE. The class keeps no fields, so each call depends only on its
''' argument and the calculation module.
''' </summary>
Public Class clsTensSpringC

    ''' <summary>
    ''' Fields declared with Dim inside a Structure are public. Unset numeric fields stay 0,
    ''' Booleans stay False and strings stay Nothing.
    ''' </summary>
    Structure Struct_TensSpgInputs
        'Variables/controls for Geometry Parameters
        Dim stdChoosen As Integer
        ''' <summary>
        ''' The G_ fields are Short flags that stay 0 when the caller leaves them unset.
        ''' </summary>
        Dim G_SSC As Short
        Dim G_DT As Short
        Dim G_DAD As Short
        Dim G_SI As Short
        Dim G_ST As Short
        Dim G_IAD As Short
        Dim G_DSD As Short
        Dim G_SL As Short
        Dim G_DI As Short

        Dim endDia As Double
        Dim startDia As Double
        Dim Reduction_InitialTension As Double
        Dim txtminimumforce As Double
        Dim txtmaximumforce As Double
        Dim txtmodulus As Double
        Dim txtcompression_1 As Double
        Dim txtprelength_1 As Double
        Dim cbosafety As Double
        Dim txtmaterial As Double
        Dim txtMaterialStrength As Double
        Dim txtminDeflection As Double
        Dim txtmaxDeflection As Double
        Dim txtmindia As Double
        Dim txtmaxdia As Double
        Dim cbomaterial As Double
        Dim cbodirection_1 As Double
        Dim cbocoilprocess_1 As Double
        ''' <summary>
        ''' The option groups are held as separate Booleans, so nothing here forces exactly one of
        ''' optprestress_0 and optprestress_1, or of the three optspringdia_1 fields, to be True.
        ''' All of them start as False.
        ''' </summary>
        Dim optprestress_0 As Boolean
        Dim optprestress_1 As Boolean
        Dim optspringdia_1_0 As Boolean
        Dim optspringdia_1_1 As Boolean
        Dim optspringdia_1_2 As Boolean
        Dim txtprelength As Double
        Dim txtWorkStrk As Double
        Dim txtfulllength As Double
        Dim Guide_txtmininsidedia As Double
        Dim Guide_txtmaxouterdia As Double
        Dim txtod As Double
        Dim txtmd As Double
        Dim txtid As Double
        ''' <summary>
        ''' cboHookTypeListIndex (Short) and cboHookType (Double, below) are independent fields, and
        ''' setting one does not update the other.
        ''' </summary>
        Dim cboHookTypeListIndex As Short
        Dim cbowiredia As Double
        Dim txtfreelength As Double
        Dim txtspringindex As Double
        Dim txtTotCoils As Double
        Dim cboHookType As Double
        Dim txtHookH As Double
        Dim ProductTitle As String
        'Err String
        Dim WireDia_Err As String 'str_WireDiaErr
        Dim Standard_Err As String 'str_StandardErr
        Dim Load_Err As String 'str_LoadErr
        Dim PermissibleStress_Err As String 'str_PermissibleStressErr
        Dim General_Err As String 'str_GenericErr


    End Structure


    ''' <summary>
    ''' lblstrengthcheck (Double) and lblSprChkRes (Boolean) are both present as separate fields.
    ''' The txt fields repeat names from the inputs but are filled in this result copy only.
    ''' </summary>
    Structure Struct_TensSpgOutputs

        Dim stdChoosen As Double
        Dim lblhookheight As Double
        Dim lblhookform As Double
        Dim lblstrengthcheck As Double
        Dim lblfreelength As Double
        Dim lblwirediameter As Double
        Dim lblmeandiameter As Double
        Dim lbloutsidediameter As Double
        Dim lblinsidediameter As Double
        Dim lblspringindex As Double
        Dim lblactivecoils As Double
        Dim lblcoildirection As Double
        Dim lblcompression As Double
        Dim lblprelength As Double
        Dim lblfulllength As Double
        Dim lblcoillength As Double
        Dim lblpredeflection As Double
        Dim lbltotaldeflection As Double
        Dim lblspringconstant As Double
        Dim lblfreestress As Double
        Dim lblinitialtension As Double
        Dim lblwahlsfactor As Double
        Dim lblprestress As Double
        Dim lblfullstress As Double
        Dim lbltensilestrength As Double
        Dim lblshearstress As Double
        Dim prepTensSpringCalResults As Short
        Dim cboHookType As Double
        Dim lblSprChkRes As Boolean
        Dim cbowiredia As Double
        Dim txtfreelength As Double
        Dim txtod As Double
        Dim txtmd As Double
        Dim txtid As Double
        Dim txtspringindex As Double
        Dim txtTotCoils As Double
        Dim txtHookH As Double
        Dim txtHookHF As Double
        Dim txtfulllength As Double
        Dim txtIniTension As Double
        Dim txtFrStateStr As Double
        Dim txtTheThrPitch As Double
        Dim lblWCorFact As Double
        Dim lblSprConst As Double
        Dim lblLenCoiledPart As Double
        Dim lblLimitSprLen As Double
        Dim lblPreSprDefl As Double
        Dim lblTotSprDefl As Double
        Dim lblDeflLimitState As Double
        Dim lblSprLimitForce As Double
        Dim lblPreLoadStress As Double
        Dim lblFullLoadStr As Double
        Dim txtAllTS As Double
        Dim txtprelength As Double
        Dim txtWorkStrk As Double
        Dim txtminimumforce As Double
        Dim txtmaximumforce As Double
        Dim FailureString As String
        Dim IsGeometryFail As Boolean


    End Structure


    ''' <summary>
    ''' The structure is passed ByVal, so TensSpringAdv_Cal works on a copy. Unlike clsSpurGearC,
    ''' this class offers no routine to reset the calculation module.
    ''' </summary>
    Public Function Advanced_Calculate(ByVal inputs As Struct_TensSpgInputs) As Struct_TensSpgOutputs

        Advanced_Calculate = PriteRa.TensSpringAdv_Cal.A_CALCULATE(inputs)

    End Function

End Class
