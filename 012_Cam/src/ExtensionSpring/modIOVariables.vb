Imports SEERCommon

Namespace ExtensionSpring
''' <summary>
''' Module-level state shared across the program; every field here is global and is not reset
''' between designs.
''' </summary>
Module modIOVariables
    ''' <summary>
    ''' The upper bound is 33, so there are 34 slots, indexed 0 to 33.
    ''' </summary>
    Public ArrayMaterial(33) As String

    ''' <summary>
    ''' AddRow is 0, the default value of an enum field, so each flag below means AddRow until it is
    ''' assigned.
    ''' </summary>
    Public Enum AddRowAsPerGuide 'IOCHANGES
        AddRow = 0
        DoNotAddRow = 1
    End Enum

    'File Path Related Constants
    Public Const SEER_Help_CHM As String = "SEER_Help.chm"

    ''' <summary>
    ''' Passed to SEERRegistryClass when GetParFileName reads the install directory.
    ''' </summary>
    Public Const SEER_Password As String = "<REGISTRY_PASSWORD>"

    'File Path Related Variables
    Public dbObj As SEERDataBaseClass

    Public regionalObj As SEERReginalSetttingsClass
    ''' <summary>
    ''' Picks which wire diameter list fillWireDia loads: 1 and 3 use their own table per material,
    ''' and 2 and 4 use a diameter range read from spring_material.
    ''' </summary>
    Public stdChoosen As Short


    Public Font_Name As String
    Public Font_Size As Single
    Public ButtonClose As String
    ' Failure Form

    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String

    'Check for Form is in Edit Mode
    Public EditFlag As Boolean

    'Geometry Modeler related Error Variables - Public Access
    Public AssemblyBeginErr As String
    Public PartFileErr1 As String
    Public PartFileErr2 As String

    'Toolbar-Scrren Sketch related Tooltip variable
    Public GeneralParametersTooltip1 As String

    'Error Messages
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errCalculation_1 As String
    Public errCalculation_2 As String
    Public errCalculation_3 As String
    Public errCalculation_4 As String
    Public errGeneric As String

    'Variable contains the information for which row to be added. used in client-load-after-calculation when GUIDE is ON
    Public GuideOkClickedFlag As Short
    ''' <summary>
    ''' These flags are read when the Guide is on, after a calculation, to decide which rows to add.
    ''' Unset flags hold AddRow.
    ''' </summary>
    Public OutsideDiameterFlag As AddRowAsPerGuide
    Public MeanDiameterFlag As AddRowAsPerGuide
    Public InsideDiameterFlag As AddRowAsPerGuide
    Public MinInsideDiameterFlag As AddRowAsPerGuide
    Public MaxOutsideDiameterFlag As AddRowAsPerGuide
    Public MinimumDeflectionFlag As AddRowAsPerGuide
    Public MaximumDeflectionFlag As AddRowAsPerGuide
    Public LengthAtAppliedLoadFlag As AddRowAsPerGuide
    Public LengthAtPreloadFlag As AddRowAsPerGuide
    Public WorkingDeflectionFlag As AddRowAsPerGuide
    Public SpringIndexFlag As AddRowAsPerGuide
    Public WireDiaFlag As AddRowAsPerGuide
    Public MinimumForceFlag As AddRowAsPerGuide ' IOCHANGES
    Public MaximumForceFlag As AddRowAsPerGuide ' IOCHANGES
    Public HookTypeFlag As AddRowAsPerGuide ' IOCHANGES
    Public TotalCoilsFlag As AddRowAsPerGuide ' IOCHANGES
    Public FreelengthFlag As AddRowAsPerGuide ' IOCHANGES
    Public HookHeightFlag As AddRowAsPerGuide ' IOCHANGES
    Public AssemblyDimensionsInputsFlag As AddRowAsPerGuide ' 12.12 IOCHANGES

    'Common Button Captions
    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String ' Assign English Caption in Project Property
    Public ButtonGenerate As String

    'Common StatusBar-Update Captions
    Public CaptionUpdate As String ' Assign English Caption in Project Property

    'Guide-Screen Captions
    Public GuideformCaption As String
    Public GuideFrameSpringCondition As String
    Public GuideOptionSpringCondition_1 As String
    Public GuideOptionSpringCondition_2 As String
    Public GuideFrameDesignCriteria As String
    Public GuideOptionDesignCriteria_1 As String
    Public GuideOptionDesignCriteria_2 As String
    Public GuideOptionDesignCriteria_3 As String
    Public GuideFrameDesignMethod As String
    Public GuideOptionDesignMethod_1 As String
    Public GuideOptionDesignMethod_2 As String
    Public GuideOptionDesignMethod_3 As String
    Public GuideOptionDesignMethod_4 As String
    Public GuideOptionDesignMethod_5 As String
    Public GuideFrameSpringDimensions As String
    Public GuideOptionSpringDimensions_1 As String
    Public GuideOptionSpringDimensions_2 As String
    Public GuideFrameDiameterInputs As String
    Public GuideOptionDiameter_1 As String
    Public GuideOptionDiameter_2 As String
    Public GuideOptionDiameter_3 As String
    Public GuideFrameOutParameters As String
    Public GuideOptionOutParameters_1 As String
    Public GuideOptionOutParameters_2 As String
    Public GuideOptionOutParameters_3 As String

    'Material Screen Captions
    Public MaterialformCaption As String
    Public MateriallblMaterial As String
    Public MaterialModulusOfElasticity As String
    Public MaterialDensity As String
    Public MaterialDensityUnit As String
    Public MaterialModOFElasticityUnit As String
    Public MaterialAllowTortionalStress As String
    Public MaterialAllowTortionalStressUnit As String

    'Hook Type Screen Captions
    Public HookTypeFormCaption As String
    Public HookTypelblCaption As String
    Public HookTypeOkClickedFlag As Short

    'Model Visible or Invisible Flag, 1st time it will be invisible
    Public ModelGenerateClicked As Short

    'Create Model Screen Captions
    Public CreateModelformCaption As String
    Public CreateModelFrameModeler As String
    Public CreateModelOptionView1 As String
    Public CreateModelOptionView2 As String

    'Set flag to keep track of whether new, open, or no document was clicked on StartForm
    Public MyStartDocType As Short

    '**********************************************************************'
    'Function GetParFileName: Gets .Par file name as per Hook Type selected
    '**********************************************************************'
    Public Function GetParFileName(ByRef directionFlag As Short, ByRef HookTypeFlag As Short) As String

        ' With a direction other than 1 or 2, or a hook type other than 1 to 5, nothing is
        ' appended and only the directory is returned.
        Dim fileName As String
        Dim regObj As New SEERRegistryClass(SEER_Password)

        fileName = regObj.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.SeerDirectory)

        ' For example, directionFlag 1 with HookTypeFlag 2 gives "<dir>\SEER_ESpring_F_R.par".
        If (directionFlag = 1) Then 'Right Hand Coil                

            If (HookTypeFlag = 1) Then
                fileName += "\SEER_ESpring_AB_R.par"
            End If

            If (HookTypeFlag = 2) Then
                fileName += "\SEER_ESpring_F_R.par"
            End If

            If (HookTypeFlag = 3) Then
                fileName += "\SEER_ESpring_NS_R.par"
            End If

            If (HookTypeFlag = 4) Then
                fileName += "\SEER_ESpring_D_R.par"
            End If

            If (HookTypeFlag = 5) Then
                fileName += "\SEER_ESpring_LI_R.par"
            End If
        End If

        If (directionFlag = 2) Then 'Left Hand Coil                

            If (HookTypeFlag = 1) Then
                fileName += "\SEER_ESpring_AB_L.par"
            End If

            If (HookTypeFlag = 2) Then
                fileName += "\SEER_ESpring_F_L.par"
            End If

            If (HookTypeFlag = 3) Then
                fileName += "\SEER_ESpring_NS_L.par"
            End If

            If (HookTypeFlag = 4) Then
                fileName += "\SEER_ESpring_D_L.par"
            End If

            If (HookTypeFlag = 5) Then
                fileName += "\SEER_ESpring_LI_L.par"
            End If

        End If

        GetParFileName = fileName
    End Function

End Module
End Namespace
