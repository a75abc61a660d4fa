' Holds the chain module's shared global state: the SQLite connection, the chosen standard, UI
' caption and error strings, feature names used when editing up to three sprockets, and per-row
' rowDecision flags. It also fills the list of available chain numbers by querying the dimension
' table that matches the chosen standard and chain type. The strings and flags stay Nothing or Add
' until other code assigns them. DbConnection must be configured before
' FillArrayChainSelectionInput runs, and that call replaces ArrayChainSelectionInput with the
' query results.
Option Strict Off
Option Explicit On
Imports SEERCommon
Imports SELISTCTRLXLib
Imports System.Data.SQLite


Namespace Chain
Module modIOVariables

    ''' <summary>
    ''' Created without a connection string, so it must be configured before any query here runs.
    ''' </summary>
    Public DbConnection As New SQLiteConnection
    Public Const SEER_Help_CHM As String = "SEER_Help.chm"
    ''' <summary>
    ''' The same constant is passed to the constructors of dbObj, regObj and regionalObj below.
    ''' </summary>
    Public Const SEER_Password As String = "YOUR_SEER_PASSWORD"
    Public Font_Name As String

    Public Font_Size As Single
    ''' <summary>
    ''' Selects the table family in FillArrayChainSelectionInput, where values 1 to 4 are handled.
    ''' The default 2 picks the chain-type-dependent tables.
    ''' </summary>
    Public StdChoosen As Short = 2
    ''' <summary>
    ''' Arrays declared without a type hold Object under Option Strict Off. This one has indices 0
    ''' to 2.
    ''' </summary>
    Public ArrayChianType(2)
    ''' <summary>
    ''' Starts with 11 slots, but FillArrayChainSelectionInput resizes it to exactly one slot per
    ''' returned row.
    ''' </summary>
    Public ArrayChainSelectionInput(10)
    Public EditFlag As Boolean = False
    ''' <summary>
    ''' Starts at 1, matching the _1/_2/_3 numbering of the sprocket-specific fields below.
    ''' </summary>
    Public CurrentSprocketNumber As Short = 1
    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String
    Public ButtonClose As String
    Public ArrayAdjustCenterDistance(1)
    Public CaptionUpdate As String

    Public ChainsGuideFormCaption As String
    Public groupDesignCriteriaCaption As String
    Public radioBasedOnCenDistCaption As String
    Public radioBasedOnNumChainLinksCaption As String
    Public groupLoadCalculationCaption As String
    Public radioCalculateTorqueCaption As String
    Public radioCalculatePowerCaption As String
    Public radioCalculateSpeedCaption As String

    Public groupDesignMethodCaption As String
    Public radioBasedOnSprocketTeethCaption As String
    Public radioBasedOnTransRatioCaption As String
    Public groupNumberOfChainLinksCaption As String
    Public radioOddEvenCaption As String
    Public radioEvenCaption As String
    Public chkAssemblyRelationCaption As String
    Public strReport As String
    'Status Message
    Public PassCaption As String
    Public FailedCaption As String
    Public ToCaption As String
    Public SprocketCaption As String
    Public ServiceFactorFormCaption As String
    Public lblServiceFactorCaption As String
    Public lblApplicationFactorCaption As String
    Public lbDrivingSprocketCaption As String
    Public lblDrivenSprocketCaption As String
    Public lblLubricationFactorCaption As String
    Public lblTemperatureFactorCaption As String
    Public lblServiceLifeFactorCaption As String
    Public AppFactorStr1 As String
    Public AppFactorStr2 As String
    Public AppFactorStr3 As String
    Public AppFactorStr4 As String
    Public LubriFactorStr1 As String
    Public LubriFactorStr2 As String
    Public LubriFactorStr3 As String
    Public TempFactorStr1 As String
    Public TempFactorStr2 As String
    Public TempFactorStr3 As String
    Public ServiceFactorStr1 As String
    Public ServiceFactorStr2 As String
    Public ServiceFactorStr3 As String


    ''' <summary>
    ''' These helpers are built when the module is first accessed, each receiving SEER_Password.
    ''' </summary>
    Public dbObj As New SEERCommon.SEERDataBaseClass(SEER_Password)
    Public regObj As New SEERCommon.SEERRegistryClass(SEER_Password)
    Public regionalObj As New SEERReginalSetttingsClass(SEER_Password)

    'ERROR RESOURCESTRING

    Public PartFileErr1 As String

    Public errModelCreation As String
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errGeneric As String


    Public EditSprocketNumber As Short
    ''' <summary>
    ''' In VB.NET the trailing As String applies to every name in the list, so all of these are
    ''' Strings. The _for1 to _for3 suffixes give one set of names per sprocket.
    ''' </summary>
    Public EditCutFeatureName1_for1, EditCutFeatureName2_for1, EditToothFeatureName_for1, EditToothPatternName_for1, EditHoleFeatureName_for1, EditSimplyProtFeatureName_for1, EditSimplyCutFeatureName_for1, EditCutFeatureName1_for2, EditCutFeatureName2_for2, EditToothFeatureName_for2, EditToothPatternName_for2, EditHoleFeatureName_for2, EditSimplyProtFeatureName_for2, EditSimplyCutFeatureName_for2, EditCutFeatureName1_for3, EditCutFeatureName2_for3, EditToothFeatureName_for3, EditToothPatternName_for3, EditHoleFeatureName_for3, EditSimplyProtFeatureName_for3, EditSimplyCutFeatureName_for3 As String
    Public AssemblyBeginErr, AnotherEditFileName1, AnotherEditFileName2 As String

    ''' <summary>
    ''' Every rowDecision field starts as Add, the enum's zero value, until other code sets it.
    ''' </summary>
    Public NumberOfTeethInputCol_1 As rowDecision
    Public NumberOfTeethInputCol_2 As rowDecision
    Public NumberOfTeethInputCol_3 As rowDecision

    Public CenterDistanceInputCol_1_2 As rowDecision
    Public CenterDistanceInputCol_1_3 As rowDecision
    Public CenterDistanceInputCol_2_3 As rowDecision

    Public SprocketPCDResultCol_1 As rowDecision
    Public SprocketPCDResultCol_2 As rowDecision
    Public SprocketPCDResultCol_3 As rowDecision

    Public TransmissionRatioResultCol_1 As rowDecision
    Public TransmissionRatioResultCol_2 As rowDecision

    Public CorrectedCenterDistanceResultCol_1 As rowDecision
    Public CorrectedCenterDistanceResultCol_2 As rowDecision
    Public CorrectedCenterDistanceResultCol_3 As rowDecision

    Public CenterDistanceResultCol_1 As rowDecision
    Public CenterDistanceResultCol_2 As rowDecision
    Public CenterDistanceResultCol_3 As rowDecision

    Public NumOfChainLinksResultRow As rowDecision

    Public TransmissionRatioInputCol_1 As rowDecision
    Public TransmissionRatioInputCol_2 As rowDecision

    Public SprocketTeethResultCol_1 As rowDecision
    Public SprocketTeethResultCol_2 As rowDecision
    Public SprocketTeethResultCol_3 As rowDecision

    Public NumOfLinksInputRow As rowDecision

    Public PowerInputRow As rowDecision
    Public SpeedInputRow As rowDecision
    Public TorqueInputRow As rowDecision
    Public AdjustCenterDistanceRow As rowDecision


    ''' <summary>
    ''' Tells the result display whether to add a row, leave it out, add it disabled, or add it
    ''' without a result value.
    ''' </summary>
    Public Enum rowDecision

        Add
        DoNotAdd
        AddButDisabled
        AddButNoResult
    End Enum

    ''' <summary>
    ''' Builds the list of chain numbers. It picks a dimension table from StdChoosen and chainType,
    ''' reads its ChainNo column into a DataSet, and then copies the first column of each row into
    ''' ArrayChainSelectionInput in row order.
    ''' </summary>
    Public Sub FillArrayChainSelectionInput(ByVal chainType As Integer)
        Dim strchainDimension As String = ""
        Dim strSql As String
        Dim dAdapt As SQLiteDataAdapter = New SQLiteDataAdapter
        Dim dSet As New DataSet
        Dim sqlcmd As SQLiteCommand = New SQLiteCommand
        ' Every exception is passed on to the caller, and the array keeps its earlier contents.
        Try
            ' Examples: StdChoosen 2 with chainType 1 reads Chain_DimensionsAH, and with chainType
            ' 5 it falls to Chain_Dimensionsb. StdChoosen 1 and 3 ignore chainType and both read
            ' Chain_Dimensions.
            If StdChoosen = 1 Then
                strchainDimension = "Chain_Dimensions"
            ElseIf StdChoosen = 2 Then
                If chainType = 0 Then
                    strchainDimension = "Chain_DimensionsA"
                ElseIf chainType = 1 Then
                    strchainDimension = "Chain_DimensionsAH"
                Else
                    strchainDimension = "Chain_Dimensionsb"
                End If

            ElseIf StdChoosen = 3 Then
                strchainDimension = "Chain_Dimensions"
            ElseIf StdChoosen = 4 Then
                If chainType = 0 Then
                    strchainDimension = "Chain_DimensionsA"
                ElseIf chainType = 1 Then
                    strchainDimension = "Chain_DimensionsB"
                End If

            End If

            ' The table name is concatenated rather than parameterised. It only ever comes from
            ' the fixed literals above, never from caller text.
            strSql = "Select ChainNo from " & strchainDimension
            sqlcmd.Connection = DbConnection
            sqlcmd.CommandText = strSql
            dAdapt.SelectCommand = sqlcmd
            ' DataAdapter.Fill opens a closed connection itself and returns it to its earlier
            ' state afterwards. The rows land in Tables(0).
            dAdapt.Fill(dSet)

            Dim i As Integer = 0
            ' Each pass grows the array to one slot past the current index before writing it, so
            ' the array always has a spare trailing slot.
            For count As Integer = 0 To dSet.Tables(0).Rows.Count - 1
                ReDim Preserve ArrayChainSelectionInput(i + 1)
                ArrayChainSelectionInput(i) = dSet.Tables(0).Rows(count).Item(0)
                i = i + 1
            Next
            ' Removes the spare slot. With 3 rows the array grows to bounds 1, 2 and 3, then is
            ' trimmed to 2, holding indices 0 to 2. With no rows, i is 0 and ReDim to -1 yields an
            ' empty array.
            ReDim Preserve ArrayChainSelectionInput(i - 1)

        Catch ex As Exception
            Throw
        End Try

    End Sub
End Module
End Namespace
