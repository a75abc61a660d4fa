' Holds the program-wide state of the compression-spring part: interface text such as captions and
' error messages, font settings, the chosen standard, and the flags that decide which rows the
' guide adds. None of the text gets a value here, so each string is Nothing until it is assigned,
' and forms such as frmCreateModel read them when they load. The two database-side objects are
' built when the module is first used, and each is given the same password constant.
Imports SEERModel.Variables
Imports SEERModel
Imports System.math
Imports SEERCommon

Namespace CompressionSpring
Module modIOVariables

    Public Const SEER_Help_CHM As String = "SEER_Help.chm"
	Public Const SEER_Password As String = "<SEER_PASSWORD>"
	Public Font_Name As String
	''' <summary>
	''' Font_Name and Font_Size must be set before any form calls Mapstrings, because a Font with
	''' size 0 cannot be created.
	''' </summary>
	Public Font_Size As Single
	Public ButtonClose As String
	Public DisplayFailureFormCaption As String
	Public DisplayFailureFormListBoxHeading As String
    Public dbObj As New SEERDataBaseClass(SEER_Password)
    Public regionalObj As New SEERReginalSetttingsClass(SEER_Password)
    ''' <summary>
    ''' Selects the diameter source in fillWireDia; only the values 1 to 4 lead to a query.
    ''' </summary>
    Public stdChoosen As Short
	Public EditFlag As Boolean
	
	Public AssemblyBeginErr As String
	Public PartFileErr1 As String
	Public PartFileErr2 As String
	
	Public errDatabase As String
	Public errParFile As String
	Public errUserPath As String
	
	'Errors added
	Public errCalculation_1 As String
	Public errCalculation_2 As String
	Public errCalculation_3 As String
	Public errCalculation_4 As String
	Public errGeneric As String
	
	'User constraint
	Public GuideOkClickedFlag As Short
	
	
	
	''' <summary>
	''' AddRow is 0, so every flag below starts as AddRow until it is set to DoNotAddRow.
	''' </summary>
	Public Enum AddRowAsPerGuide
		AddRow
		DoNotAddRow
		
		
	End Enum
	
	Public FatigueFlag As AddRowAsPerGuide
	Public LengthAtAppliedLoadFlag As AddRowAsPerGuide
	Public LengthAtPreloadFlag As AddRowAsPerGuide
	Public RequiredCompressionFlag As AddRowAsPerGuide
	Public OutsideDiameterFlag As AddRowAsPerGuide
	Public MeanDiameterFlag As AddRowAsPerGuide
	Public InsideDiameterFlag As AddRowAsPerGuide
	Public MinInsideDiameterFlag As AddRowAsPerGuide
	Public MaxOutsideDiameterFlag As AddRowAsPerGuide
	Public MinimumDeflectionFlag As AddRowAsPerGuide
	Public MaximumDeflectionFlag As AddRowAsPerGuide
	Public AssemblyDimensionsInputsFlag As AddRowAsPerGuide

	Public PreloadFlag As AddRowAsPerGuide
	
	Public AppliedLoadFlag As AddRowAsPerGuide
	Public WireDiaFlag As AddRowAsPerGuide
	Public UnloadedLengthFlag As AddRowAsPerGuide
	
	Public SpringIndexFlag As AddRowAsPerGuide
	
	Public ActiveCoilFlag As AddRowAsPerGuide

    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String
    'Update Variables
    Public CaptionUpdate As String

    Public GuideformCaption As String
    Public GuideFrameLoading As String
    Public GuideChkBuckleCheck As String
    Public GuideOptionLoading_1 As String
    Public GuideOptionLoading_2 As String
    Public GuideFrameDesignCriteria As String
    Public GuideOptionDesignCriteria_1 As String
    Public GuideOptionDesignCriteria_2 As String
    Public GuideOptionDesignCriteria_3 As String
    Public GuideFrameSpringCostraint As String
    Public GuideOptionSpringCostraint_1 As String
    Public GuideOptionSpringCostraint_2 As String
    Public GuideOptionSpringCostraint_3 As String
    Public GuideFrameDiameterInputs As String
    Public GuideOptionDiameter_1 As String
    Public GuideOptionDiameter_2 As String
    Public GuideOptionDiameter_3 As String
    Public GuideFrameSpringDimensions As String
    Public GuideOptionSpringDimensions_1 As String
    Public GuideOptionSpringDimensions_2 As String
    Public MaterialformCaption As String
    Public MateriallblMaterial As String
    Public MaterialModulusOfElasticity As String
    Public MaterialDensity As String
    Public MaterialModofElasticityUnit As String
    Public MaterialDensityUnit As String
    Public MaterialTensileStrength As String
    Public MaterialTensileStrengthUnit As String
    Public CreateModelformCaption As String
    Public CreateModelFrameModeler As String
    Public CreateModelOptionView1 As String
    Public CreateModelOptionView2 As String
    Public CreateModelbtnGenerate As String
    ''' <summary>
    ''' Stays Nothing until an array is assigned, so reading an element before then throws.
    ''' </summary>
    Public ArrayMaterial() As String
    Public MyStartDocType As Short
	
End Module
End Namespace
