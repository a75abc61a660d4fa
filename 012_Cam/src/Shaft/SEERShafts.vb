Imports SEERCommon

Namespace Shaft
''' <summary>
''' Holds one shaft model in three 1-based fixed arrays (sections, supports and loads), each with
''' its own count of live entries. Index 0 of each array is never filled.
''' </summary>
Friend Class SEERShafts
    Private mUOM As New SEERUnitOfMeasureClass("DTSEERV19") 'dim mUOM to get the sections of the uom class

    ''' <summary>
    ''' The declared bounds are inclusive, so slots 1 to 25 hold sections. The capacity checks in
    ''' AddSection, AddSupport and AddLoad use 25, 4 and 15 to match these bounds.
    ''' </summary>
    Private mSection1(25) As ShaftsSections 'dim mSection1 to get the  array of 25 sections of the shaft.
    Private mCount As Short
    Private mSupports(4) As ShaftsSupports 'dim mSupports to get the  array of support objects mSupports.
    Private mSupportCount As Short
    Private mLoads(15) As ShaftsLoads 'dim mLoads to get the  array of support objects mLoads.
    Private mLoadCount As Short
    ''' <summary>
    ''' After a section is added or removed, this holds the last section's length. Each AddSupport
    ''' takes 0.001 off it before use, and each RemoveSupport adds 0.001 back.
    ''' </summary>
    Private newSupportDistance As Double 'this new double variable newSupportDistance is supposed to calculate the length of the supports.
    ''' <summary>
    ''' Start distance for the next added load; it is reset to 0 after every add or remove.
    ''' </summary>
    Private newLoadDistance As Double 'this new double variable newLoadDistance is supposed to calculate the length of the loads.
    Private mSelectedLoadIndex As Short 'this new Short variable mSelectedLoadIndex is supposed to calculate the loads in the selected index of loads list.
    Private mLoadElementIndex As Short 'this new Short variable mLoadElementIndex is supposed to calculate the loads in the selected index of elements of loads.
    Private mSelectedSupportIndex As Short 'this new Short variable mselectedSupportIndex is supposed to calculate the Supports in the selected index of supports list.
    Private mSupportElementIndex As Short 'this new Short variable mSupportElementIndex is supposed to calculate the Supports in the selected index of elements of supports list.


    ''' <summary>
    ''' Indexed directly with no bounds check; the live entries are 1 to Count.
    ''' </summary>
    Default Public Property Section1(ByVal cindex As Short) As ShaftsSections 'dim a new property of array of sections for shaft.
        Get
            Section1 = mSection1(cindex)
        End Get
        Set(ByVal Value As ShaftsSections)
            mSection1(cindex) = Value
        End Set
    End Property

    ''' <summary>The section at cindex under the names the form uses (the default property).</summary>
    Public Property Item(ByVal cindex As Short) As ShaftsSections
        Get
            Return mSection1(cindex)
        End Get
        Set(ByVal Value As ShaftsSections)
            mSection1(cindex) = Value
        End Set
    End Property
    Public ReadOnly Property Section(ByVal cindex As Short) As ShaftsSections
        Get
            Return mSection1(cindex)
        End Get
    End Property
    Public Function getSection(ByVal cindex As Short) As ShaftsSections
        Return mSection1(cindex)
    End Function

    ''' <summary>
    ''' Setting Count neither creates nor clears sections, so it must stay within 1 to 25 for the
    ''' add, remove and loop code.
    ''' </summary>
    Public Property Count() As Short 'dim a new property value of counts of sections for shaft.
        Get
            Count = mCount
        End Get
        Set(ByVal Value As Short)
            mCount = Value
        End Set
    End Property

    Public Property Supports(ByVal cindex As Short) As ShaftsSupports 'dim a new property of array of supports for shaft.
        Get
            Supports = mSupports(cindex)
        End Get
        Set(ByVal Value As ShaftsSupports)
            mSupports(cindex) = Value
        End Set
    End Property

    Public Property SupportCount() As Short 'dim a new property of support values.
        Get
            SupportCount = mSupportCount
        End Get
        Set(ByVal Value As Short)
            mSupportCount = Value
        End Set
    End Property

    Public Property Loads(ByVal cindex As Short) As ShaftsLoads 'dim a new property of array of loads for shaft.
        Get
            Loads = mLoads(cindex)
        End Get
        Set(ByVal Value As ShaftsLoads)
            mLoads(cindex) = Value
        End Set
    End Property
    Public Property LoadCount() As Short 'dim a new property of counts for loads.
        Get
            LoadCount = mLoadCount
        End Get
        Set(ByVal Value As Short)
            mLoadCount = Value
        End Set
    End Property

    ReadOnly Property UOM() As SEERUnitOfMeasureClass 'read the unit of measure object mUOM for shaft..
        Get
            UOM = mUOM
        End Get
    End Property

    ''' <summary>
    ''' Creates an object in every slot up to each capacity before the sample data goes in, so later
    ''' code can write into existing support objects.
    ''' </summary>
    Public Sub New() 'dim a new shaft of counts initially for loads, supports, and sections.
        Dim cIndex As Short

        'dimension the shaft sections
        For cIndex = 1 To 25
            mSection1(cIndex) = New ShaftsSections
        Next

        'dimension the supports
        For cIndex = 1 To 4
            mSupports(cIndex) = New ShaftsSupports
        Next

        'dimension the loads
        For cIndex = 1 To 15
            mLoads(cIndex) = New ShaftsLoads
        Next

        'fill the shaft with the test data
        mCount = 6

        'section 1 - keyway section at the end of the shaft
        mSection1(1).SectionType = ShaftsSections.SectionTypes.shaftKeyway
        mSection1(1).Diameter = 0.022
        mSection1(1).Length = 0.034
        mSection1(1).KeywayWidth = 0.008
        mSection1(1).KeywayDepth = 0.0099
        mSection1(1).KeywayLength = 0.028
        mSection1(1).DistanceFromEdge = 0.003
        mSection1(1).FeatureSide = True

        'section 2 -  locknut with 2 grooves
        mSection1(2).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove
        mSection1(2).Diameter = 0.028
        mSection1(2).Length = 0.02
        mSection1(2).GrooveWidth = 0.005
        mSection1(2).GrooveDepth = 0.002
        mSection1(2).ActiveGrooveLength = 0.007
        mSection1(2).Radius = 0.002
        mSection1(2).ActiveLength = 0.013
        mSection1(2).ThreadLength = 0.006
        mSection1(2).FeatureSide = False

        'section 3 - simple cylinder for the supporting of locknut
        mSection1(3).SectionType = ShaftsSections.SectionTypes.shaftSimple
        mSection1(3).Diameter = 0.034
        mSection1(3).Length = 0.008

        'section 4 - simple cylinder with shoulder
        mSection1(4).SectionType = ShaftsSections.SectionTypes.shaftSimple
        mSection1(4).Diameter = 0.04
        mSection1(4).Length = 0.006

        'section 5 - simple-keyway at the end of the shaft
        mSection1(5).SectionType = ShaftsSections.SectionTypes.shaftKeyway
        mSection1(5).Diameter = 0.03
        mSection1(5).Length = 0.04
        mSection1(5).KeywayWidth = 0.008
        mSection1(5).KeywayDepth = 0.0099
        mSection1(5).KeywayLength = 0.028
        mSection1(5).DistanceFromEdge = 0.003
        mSection1(5).FeatureSide = False

        'section track-ring groove at the end of the shaft
        mSection1(6).SectionType = ShaftsSections.SectionTypes.shaftRingGroove
        mSection1(6).Diameter = 0.025
        mSection1(6).Length = 0.012
        mSection1(6).LengthN = 0.0018
        mSection1(6).GrooveWidth = 0.0012
        mSection1(6).GrooveDiameter = 0.021
        mSection1(6).ActiveLength = 0.009
        mSection1(6).FeatureSide = True


        'Fill the shaft with default support data1
        mSupportCount = 2

        'support1 fixed
        mSupports(1).ElementNumber = 1
        ' Support 1 starts at distance 0 on element 1 and is the only axially rigid support.
        mSupports(1).SupportDistance = 0
        mSupports(1).AxiallyRigid = True

        '1 support #2 is a radial support
        newSupportDistance = mSection1(6).Length

        'support2 fixed
        mSupports(2).ElementNumber = 6
        ' Support 2 sits at the end of section 6, so its distance equals that section's length,
        ' 0.012.
        mSupports(2).SupportDistance = newSupportDistance
        mSupports(2).AxiallyRigid = False

        'Fill the shaft with default load data
        mLoadCount = 1

        'load1 as radial one
        mLoads(1).ElementNumber = 3
        ' Section 3 is 0.008 long, so 0.004 puts the load at its middle.
        mLoads(1).loadDistance = 0.004
        newLoadDistance = 0
    End Sub
    Public Property SelectedLoadIndex() As Short 'dim a new property of selected index for loads.
        Get
            SelectedLoadIndex = mSelectedLoadIndex
        End Get
        Set(ByVal Value As Short)
            mSelectedLoadIndex = Value
        End Set
    End Property

    Public Property LoadElementIndex() As Short 'dim a new property of element index selection for loads.
        Get
            LoadElementIndex = mLoadElementIndex
        End Get
        Set(ByVal Value As Short)
            mLoadElementIndex = Value
        End Set
    End Property

    Public Property SelectedSupportIndex() As Short 'dim a new property of the selection of the support index.
        Get
            SelectedSupportIndex = mSelectedSupportIndex
        End Get
        Set(ByVal Value As Short)
            mSelectedSupportIndex = Value
        End Set
    End Property

    Public Property SupportElementIndex() As Short 'dim a new property of the selection of the support element index.
        Get
            SupportElementIndex = mSupportElementIndex
        End Get
        Set(ByVal Value As Short)
            mSupportElementIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserts a plain section (0.028 diameter, 0.026 long) before section cSection when cToSide is
    ''' 0, or after it when cToSide is 1. Returns 1 on success and -2 when 25 sections already
    ''' exist. Any other cToSide returns 0 and leaves the sections unchanged.
    ''' </summary>
    Public Function AddSection(ByVal cSection As Short, ByVal cToSide As Short) As Short 'function to add additional sections to shaft.
        'create a space for a new section on the correct side of the selected section
        If mCount < 25 Then 'if m count is less than 25 then do the following
            Dim cElement As Short
            Select Case cToSide
                ' The shift walks from the top down so each slot is copied before it is
                ' overwritten. For example, with 6 sections and cSection 3, slots 7 to 4 take 6 to
                ' 3, and slot 3 gets the new section.
                Case 0
                    'create space for the new element
                    For cElement = mCount + 1 To cSection + 1 Step -1
                        mSection1(cElement) = Nothing
                        mSection1(cElement) = mSection1(cElement - 1)
                    Next

                    'create the new section
                    mSection1(cSection) = Nothing
                    mSection1(cSection) = New ShaftsSections
                    mSection1(cSection).SectionType = ShaftsSections.SectionTypes.shaftSimple
                    mSection1(cSection).Diameter = 0.028
                    mSection1(cSection).Length = 0.026
                    mCount = mCount + 1
                    AddSection = 1
                ' Same shift, but it stops one slot higher so the new section lands at cSection +
                ' 1.
                Case 1
                    'create space for the new element
                    For cElement = mCount + 1 To cSection + 2 Step -1
                        mSection1(cElement) = Nothing
                        mSection1(cElement) = mSection1(cElement - 1)
                    Next

                    'create the new section
                    mSection1(cSection + 1) = Nothing
                    mSection1(cSection + 1) = New ShaftsSections
                    mSection1(cSection + 1).SectionType = ShaftsSections.SectionTypes.shaftSimple
                    mSection1(cSection + 1).Diameter = 0.028
                    mSection1(cSection + 1).Length = 0.026
                    mCount = mCount + 1
                    AddSection = 1
            End Select
            ' This runs for any cToSide, so the next AddSupport always starts from the current
            ' last section's length.
            newSupportDistance = mSection1(mCount).Length 'assign the length of the support.
        Else
            AddSection = -2 'else it will take the value as -2
        End If
    End Function

    ''' <summary>
    ''' Removes section cSection by shifting the later sections down. Returns -2 rather than remove
    ''' the only section. Supports and loads keep their element numbers.
    ''' </summary>
    Public Function RemoveSection(ByVal cSection As Short) As Short 'function to remove a section from shaft.
        If mCount > 1 Then 'if m count is more than 1 then do the following
            Dim cElement As Short
            'move the sections down the list
            For cElement = cSection To mCount - 1
                mSection1(cElement) = Nothing
                mSection1(cElement) = mSection1(cElement + 1)
            Next
            'nullify the last one created
            mSection1(mCount) = Nothing
            mCount = mCount - 1
            RemoveSection = 1
            newSupportDistance = mSection1(mCount).Length
        Else
            RemoveSection = -2
        End If
    End Function

    ''' <summary>
    ''' Adds a non-rigid support on the last section, 0.001 before the previous added position, then
    ''' re-sorts. Returns -2 once 4 supports exist. For example, a last section of length 0.012
    ''' gives 0.011, then 0.010 for a second add.
    ''' </summary>
    Public Function AddSupport() As Short 'if support count is less than 4 then do the following
        If mSupportCount < 4 Then
            newSupportDistance = newSupportDistance - 0.001
            ' A fresh object is created, so this slot works even after RemoveSupport has set it to
            ' Nothing.
            mSupports(mSupportCount + 1) = New ShaftsSupports
            mSupports(mSupportCount + 1).ElementNumber = mCount
            mSupports(mSupportCount + 1).SupportDistance = newSupportDistance
            mSupports(mSupportCount + 1).AxiallyRigid = False
            mSupportCount = mSupportCount + 1
            ArrangeSupportsAscendingOrder()
            AddSupport = 1
        Else
            AddSupport = -2
        End If
    End Function

    ''' <summary>
    ''' Never goes below 2 supports and returns -2 instead. If the rigid support is removed,
    ''' rigidity passes to whichever support sorts first.
    ''' </summary>
    Public Function RemoveSupport(ByVal cindex As Short) As Short 'if support count is more than 2 then execute the following function
        If mSupportCount > 2 Then
            Dim cElement As Short
            Dim flgFixedSupport As Boolean
            ' This is read before the shift, because slot cindex holds the next support
            ' afterwards.
            If mSupports(cindex).AxiallyRigid Then
                flgFixedSupport = True
            Else
                flgFixedSupport = False
            End If
            For cElement = cindex To SupportCount - 1
                mSupports(cElement) = Nothing
                mSupports(cElement) = mSupports(cElement + 1)
            Next
            mSupports(mSupportCount) = Nothing
            mSupportCount = mSupportCount - 1
            ArrangeSupportsAscendingOrder()
            ' Undoes one 0.001 step of AddSupport.
            newSupportDistance = newSupportDistance + 0.001
            If flgFixedSupport Then mSupports(1).AxiallyRigid = True
            RemoveSupport = 1
        Else
            RemoveSupport = -2
        End If
    End Function

    ''' <summary>
    ''' New loads start on element 1 at newLoadDistance and are not re-sorted here. Returns -2 at 15
    ''' loads.
    ''' </summary>
    Public Function AddLoad() As Short 'adds any loads to the function if load count is less than 15
        If mLoadCount < 15 Then
            ' A fresh object is created, so this slot works even after RemoveLoad has set it to
            ' Nothing.
            mLoads(mLoadCount + 1) = New ShaftsLoads
            mLoads(mLoadCount + 1).ElementNumber = 1
            mLoads(mLoadCount + 1).loadDistance = newLoadDistance
            mLoadCount = mLoadCount + 1
            newLoadDistance = 0
            AddLoad = 1
        Else
            AddLoad = -2
        End If
    End Function

    ''' <summary>
    ''' Keeps at least one load and returns -2 otherwise.
    ''' </summary>
    Public Function RemoveLoad(ByVal cindex As Short) As Short 'removes a load from the function if load count is more than 1
        If mLoadCount > 1 Then
            Dim cElement As Short
            For cElement = cindex To mLoadCount - 1
                mLoads(cElement) = Nothing
                mLoads(cElement) = mLoads(cElement + 1)
            Next

            mLoads(mLoadCount) = Nothing
            mLoadCount = mLoadCount - 1
            ArrangeLoadsAscendingOrder()
            newLoadDistance = 0
            RemoveLoad = 1
        Else
            RemoveLoad = -2
        End If
    End Function

    ''' <summary>
    ''' Orders supports by element number, then by distance within the same element. The first pass
    ''' exchange-sorts on element number. The second pass only swaps pairs that share an element,
    ''' and those pairs are already grouped together, so the result is sorted on both keys.
    ''' </summary>
    Public Sub ArrangeSupportsAscendingOrder() 'if support count is less or equal to support count then it will add ascending order with a for loop.
        Dim cElement1, cElement2 As Short
        Dim ctempSups As ShaftsSupports
        For cElement1 = 1 To mSupportCount
            For cElement2 = cElement1 + 1 To mSupportCount
                If mSupports(cElement1).ElementNumber > mSupports(cElement2).ElementNumber Then
                    ctempSups = mSupports(cElement1)
                    mSupports(cElement1) = mSupports(cElement2)
                    mSupports(cElement2) = ctempSups
                End If
            Next
        Next

        For cElement1 = 1 To mSupportCount
            For cElement2 = cElement1 + 1 To mSupportCount
                If mSupports(cElement1).ElementNumber = mSupports(cElement2).ElementNumber Then
                    If mSupports(cElement1).SupportDistance > mSupports(cElement2).SupportDistance Then
                        ctempSups = mSupports(cElement1)
                        mSupports(cElement1) = mSupports(cElement2)
                        mSupports(cElement2) = ctempSups
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same two-key order for loads: element number first, then loadDistance.
    ''' </summary>
    Public Sub ArrangeLoadsAscendingOrder() 'if load count is less or equal to load count then it will add ascending order with a for loop.
        Dim cElement1, cElement2 As Short
        Dim ctempLoads As ShaftsLoads
        For cElement1 = 1 To mLoadCount
            For cElement2 = cElement1 + 1 To mLoadCount
                If mLoads(cElement1).ElementNumber > mLoads(cElement2).ElementNumber Then
                    ctempLoads = mLoads(cElement1)
                    mLoads(cElement1) = mLoads(cElement2)
                    mLoads(cElement2) = ctempLoads
                End If
            Next
        Next

        For cElement1 = 1 To mLoadCount
            For cElement2 = cElement1 + 1 To mLoadCount
                If mLoads(cElement1).ElementNumber = mLoads(cElement2).ElementNumber Then
                    If mLoads(cElement1).loadDistance > mLoads(cElement2).loadDistance Then
                        ctempLoads = mLoads(cElement1)
                        mLoads(cElement1) = mLoads(cElement2)
                        mLoads(cElement2) = ctempLoads
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Each loop keeps only the flag of the last support, so exactly one of the two blocks below
    ''' runs. If the last support is rigid, every support other than cindex is cleared. If it is
    ''' not, every support other than cindex is made rigid. Support cindex itself is never changed.
    ''' </summary>
    Public Sub CheckSupportsAxiallyRigid(ByVal cindex As Short)
        'counts du es supports and checks if any on is rigid
        Dim cCount1 As Short = 0
        Dim cCount2 As Short = 0
        Dim cElement As Short
        For cElement = 1 To mSupportCount
            If mSupports(cElement).AxiallyRigid Then
                cCount1 = 1
            Else
                cCount1 = -1
            End If
        Next

        For cElement = 1 To mSupportCount
            If Not mSupports(cElement).AxiallyRigid Then
                cCount2 = 2
            Else
                cCount2 = -1
            End If
        Next

        If cCount1 = 1 Then
            For cElement = 1 To mSupportCount
                If cElement <> cindex Then
                    If mSupports(cElement).AxiallyRigid Then
                        mSupports(cElement).AxiallyRigid = False
                    End If
                End If
            Next
        End If

        If cCount2 = 2 Then
            For cElement = 1 To mSupportCount
                If cElement <> cindex Then
                    If Not mSupports(cElement).AxiallyRigid Then
                        mSupports(cElement).AxiallyRigid = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when the torques of all loads sum to exactly zero, and -1 otherwise. The test is
    ''' exact: 10 and -10 give 1, but a sum left slightly off zero by rounding gives -1.
    ''' </summary>
    Public Function CheckTorque() As Short 'this function checks the torque of the loads with a variable
        Dim ctorque As Double = 0
        Dim cElement As Short
        For cElement = 1 To mLoadCount
            ctorque = ctorque + mLoads(cElement).Torque
        Next
        If ctorque = 0 Then
            CheckTorque = 1
        Else
            CheckTorque = -1
        End If
    End Function
End Class
End Namespace
