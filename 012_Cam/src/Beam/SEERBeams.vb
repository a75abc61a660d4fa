' Holds the beam model that the beam form edits: one cross-section, up to two supports and up to
' fifteen loads, plus three material constants. Supports and loads sit in fixed arrays used from
' index 1 up to their count, with slot 0 left spare. The add and remove methods shift entries and
' update the counts; support changes and load removals then re-sort by distance so index 1 holds
' the nearest entry. Material setters ignore values that are not positive. ResolveSupports and
' CheckTorque let callers test the configuration before any calculation runs.
Option Explicit On

Namespace Beam
Class SEERBeams
    ' common member to save info for creating drawing
    Private mSection1 As BeamSections
    ''' <summary>
    ''' Indices 0 to 2 exist, but only 1 to mSupportCount are used, so at most two supports fit.
    ''' </summary>
    Private mSupports(2) As BeamSupports
    Private mSupportCount As Short
    ''' <summary>
    ''' Indices 0 to 15 exist; loads live in 1 to mLoadCount, so at most fifteen fit.
    ''' </summary>
    Private mLoads(15) As BeamLoads
    Private mLoadCount As Short
    ''' <summary>
    ''' Starts at 0, drops by 0.001 on each AddSupport and rises by 0.001 on each RemoveSupport, so
    ''' repeated adds get distinct positions; the first add places a support at -0.001.
    ''' </summary>
    Private newSupportDistance As Double
    ''' <summary>
    ''' Starts at 0 and rises by 0.001 after each AddLoad, so the first added load sits at 0 and the
    ''' next at 0.001; RemoveLoad lowers it again.
    ''' </summary>
    Private newLoadDistance As Double
    Private mBeamWeight As Double
    Private mMaterialSelected As String

    Private mModulusOfElasticity As Double
    Private mModulusOfRigidity As Double
    Private mSpecificMass As Double

    Public Property Section1() As BeamSections
        Get
            Section1 = mSection1
        End Get
        Set(ByVal Value As BeamSections)
            mSection1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Supports, Item and Items all read and write the same slot; an index outside 0 to 2 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Supports(ByVal cIndex As Short) As BeamSupports
        Get
            Supports = mSupports(cIndex)
        End Get
        Set(ByVal Value As BeamSupports)
            mSupports(cIndex) = Value
        End Set
    End Property

    ''' <summary>The support at cIndex under the names the form uses (the default property).</summary>
    Public Property Item(ByVal cIndex As Short) As BeamSupports
        Get
            Return mSupports(cIndex)
        End Get
        Set(ByVal Value As BeamSupports)
            mSupports(cIndex) = Value
        End Set
    End Property
    Public Property Items(ByVal cIndex As Short) As BeamSupports
        Get
            Return mSupports(cIndex)
        End Get
        Set(ByVal Value As BeamSupports)
            mSupports(cIndex) = Value
        End Set
    End Property

    Public Property SupportCount() As Short
        Get
            SupportCount = mSupportCount
        End Get
        Set(ByVal value As Short)
            mSupportCount = value
        End Set
    End Property

    ''' <summary>
    ''' An index outside 0 to 15 throws IndexOutOfRangeException.
    ''' </summary>
    Public Property Loads(ByVal cIndex As Short) As BeamLoads
        Get
            Loads = mLoads(cIndex)
        End Get
        Set(ByVal Value As BeamLoads)
            mLoads(cIndex) = Value
        End Set
    End Property


    Public Property LoadCount() As Short
        Get
            LoadCount = mLoadCount
        End Get
        Set(ByVal value As Short)
            mLoadCount = value
        End Set
    End Property

    Public Property MaterialSelected() As String
        Get
            MaterialSelected = mMaterialSelected
        End Get
        Set(ByVal value As String)
            mMaterialSelected = value
        End Set
    End Property

    Public Property BeamWeight() As Double
        Get
            BeamWeight = mBeamWeight
        End Get
        Set(ByVal Value As Double)
            mBeamWeight = Value
        End Set
    End Property

    Public Property ModulusOfElasticity() As Double
        Get
            ModulusOfElasticity = mModulusOfElasticity
        End Get
        Set(ByVal Value As Double)
            ' A zero or negative value is dropped and the previous modulus stays; rigidity and
            ' specific mass follow the same rule.
            If Value > 0 Then mModulusOfElasticity = Value
        End Set
    End Property
    ''' <value>Value should be Rigidity in N/mm2.</value>
    ''' <returns>Returns Rigidity in N/mm2.</returns>
    Public Property ModulusOfRigidity() As Double
        Get
            ModulusOfRigidity = mModulusOfRigidity
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then mModulusOfRigidity = Value
        End Set
    End Property
    Public Property SpecificMass() As Double
        Get
            SpecificMass = mSpecificMass
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then mSpecificMass = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults: a rectangular section 1.0 long with a hole, two supports at 0 and 1.0 (only the
    ''' first axially rigid, neither fixed) and one load at 0.5.
    ''' </summary>
    Public Sub New()

        'set default values
        mSection1 = New BeamSections
        mSection1.SectionLength = 1.0#
        mSection1.SectionType = BeamSections.eSectionTpe.Rectangular
        mSection1.Hole = True
        mSection1.Width = 0.04
        mSection1.Height = 0.03
        mSection1.SlotWidth = 0.03
        mSection1.SlotHeight = 0.02

        mModulusOfElasticity = 210000.0#
        mModulusOfRigidity = 81000.0#
        mSpecificMass = 7850.0#

        Dim i As Short
        ' Every slot, including the spare slot 0, gets an object, so at construction no slot is
        ' Nothing.
        For i = 0 To 2
            mSupports(i) = New BeamSupports
        Next
        mSupportCount = 2
        mSupports(1).SupportDistance = 0.0#
        mSupports(1).AxiallyRigid = True
        mSupports(1).Fixed = False
        mSupports(2).SupportDistance = 1.0#
        mSupports(2).AxiallyRigid = False
        mSupports(2).Fixed = False

        For i = 0 To 15
            mLoads(i) = New BeamLoads
        Next
        mLoadCount = 1
        mLoads(1).LoadDistance = 0.5
    End Sub

    ''' <summary>
    ''' Plain storage; nothing in this class reads it.
    ''' </summary>
    Private mSelectedLoadIndex As Short
    Public Property SelectedLoadIndex() As Short
        Get
            SelectedLoadIndex = mSelectedLoadIndex
        End Get
        Set(ByVal Value As Short)
            mSelectedLoadIndex = Value
        End Set
    End Property

    Private mSelectedSupportIndex As Short
    Public Property SelectedSupportIndex() As Short
        Get
            SelectedSupportIndex = mSelectedSupportIndex
        End Get
        Set(ByVal Value As Short)
            mSelectedSupportIndex = Value
        End Set
    End Property

    ' ver 1.6
    Public Function AddSupport() As Short
        ' This method adds a support
        ' success if 1, error if < 0
        If (mSupportCount < 2) Then
            ' The new support goes into slot count+1 at the lowered newSupportDistance, and the
            ' sort moves it into place. Example: with one support at 1.0, the first add places the
            ' new one at -0.001 and it sorts to index 1. At two supports the call returns -2 and
            ' changes nothing.
            newSupportDistance -= 0.001
            mSupports(mSupportCount + 1) = New BeamSupports
            mSupports(mSupportCount + 1).SupportDistance = newSupportDistance
            mSupports(mSupportCount + 1).AxiallyRigid = False
            mSupports(mSupportCount + 1).Fixed = False
            mSupportCount += 1
            ArrangeSupportsAscendingOrder()
            AddSupport = 1
        Else
            AddSupport = -2
        End If
    End Function
    ' ver 1.6
    Public Function RemoveSupport(ByVal cIndex As Short) As Short
        ' This method removes a support
        ' success if 1, error if < 0
        If (mSupportCount > 1) Then
            ' The removed support's rigidity is read before the shift overwrites its slot, so it
            ' can be handed on to support 1 afterwards.
            Dim AxiallyRigid As Boolean
            If mSupports(cIndex).AxiallyRigid Then
                AxiallyRigid = True
            Else
                AxiallyRigid = False
            End If
            ' Each slot from cIndex to count-1 takes its successor, and the old last slot is then
            ' cleared. Example: with count 2, removing index 1 copies slot 2 into slot 1 and sets
            ' slot 2 to Nothing; a later AddSupport creates a fresh object there.
            For i As Short = cIndex To CShort(SupportCount - 1)
                mSupports(i) = Nothing
                mSupports(i) = mSupports(i + 1)
            Next
            mSupports(mSupportCount) = Nothing

            mSupportCount -= 1
            ArrangeSupportsAscendingOrder()
            newSupportDistance += 0.001
            If AxiallyRigid = True Then
                mSupports(1).AxiallyRigid = True
            End If
            ' ver 1.6.17 if last support is deleted then first support should be fixed and axially rigid
            If (mSupportCount = 1) Then
                ' With one support left, it becomes both axially rigid and fixed, whatever it was
                ' before.
                mSupports(1).AxiallyRigid = True
                mSupports(1).Fixed = True
            End If

            RemoveSupport = 1
        Else
            RemoveSupport = -2
        End If
    End Function
    ' ver 1.6.7 Additional function added to arrange support in ascending order
    Public Function ArrangeSupportsAscendingOrder() As Boolean
        ' Exchange sort over slots 1 to count: pass i compares slot i with every later slot and
        ' swaps when the later one is nearer, so after pass i slot i holds the i-th smallest
        ' distance. Equal distances are not swapped. If any comparison throws, it returns False
        ' and leaves the order partly sorted.
        Try
            Dim i As Short
            Dim j As Short
            Dim BeamSupportsTemp As New BeamSupports
            For i = 1 To mSupportCount
                For j = i + 1 To mSupportCount
                    If (mSupports(i).SupportDistance > mSupports(j).SupportDistance) Then
                        BeamSupportsTemp = mSupports(i)
                        mSupports(i) = mSupports(j)
                        mSupports(j) = BeamSupportsTemp
                    End If
                Next j
            Next i
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' ver 1.6
    Public Function AddLoad() As Short
        ' This method adds a load
        ' success if 1, error if < 0
        If (mLoadCount < 15) Then
            ' Up to fifteen loads fit, after which the call returns -2. The new load is not sorted
            ' here, so it stays at index count until another call sorts the loads.
            mLoads(mLoadCount + 1) = New BeamLoads
            mLoads(mLoadCount + 1).LoadDistance = newLoadDistance
            mLoadCount += 1
            newLoadDistance += 0.001
            AddLoad = 1
        Else
            AddLoad = -2
        End If
    End Function

    ' ver 1.6
    Public Function RemoveLoad(ByVal cindex As Short) As Short
        ' This method removes a load
        ' success if 1, error if < 0
        If (mLoadCount > 1) Then
            ' The same shift-down as for supports. It refuses to remove the last remaining load,
            ' then re-sorts and lowers newLoadDistance so that the next added load reuses the
            ' freed position.
            For i As Short = cindex To CShort(mLoadCount - 1)
                mLoads(i) = Nothing
                mLoads(i) = mLoads(i + 1)
            Next i
            mLoads(mLoadCount) = Nothing
            mLoadCount -= 1
            ArrangeLoadsAscendingOrder()
            newLoadDistance -= 0.001
            RemoveLoad = 1
        Else
            RemoveLoad = -2
        End If
    End Function

    ''' <summary>
    ''' Same exchange sort as for supports, ordered by LoadDistance over slots 1 to mLoadCount.
    ''' </summary>
    Public Function ArrangeLoadsAscendingOrder() As Boolean
        Try
            Dim i As Short
            Dim j As Short
            Dim BeamLoadsTemp As New BeamLoads
            For i = 1 To mLoadCount
                For j = i + 1 To mLoadCount
                    If (mLoads(i).LoadDistance > mLoads(j).LoadDistance) Then
                        BeamLoadsTemp = mLoads(i)
                        mLoads(i) = mLoads(j)
                        mLoads(j) = BeamLoadsTemp
                    End If
                Next j
            Next i
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Sub CheckSupportsAxiallyRigid(ByVal cindex As Short)
        Dim i As Short
        Dim flag As Short = 0
        ' Each pass overwrites flag, so after the loop it reflects only the support at index
        ' mSupportCount: 1 if that support is rigid, -1 if not. The next loop likewise leaves
        ' NAxiallyRigid at 2 only when that same support is not rigid.
        For i = 1 To mSupportCount
            If mSupports(i).AxiallyRigid Then
                flag = 1
            Else
                flag = -1
            End If
        Next
        Dim NAxiallyRigid As Short = 0
        For i = 1 To mSupportCount
            If mSupports(i).AxiallyRigid = False Then
                NAxiallyRigid = 2
            Else
                NAxiallyRigid = -1
            End If
        Next
        ' If that last support is rigid, every other support except cindex loses rigidity; if it
        ' is not, every other support except cindex gains it. cindex itself is never changed.
        ' Example: with two supports and cindex 1, a rigid support 2 is cleared, and a non-rigid
        ' support 2 is made rigid.
        If flag = 1 Then
            For i = 1 To mSupportCount
                If (i <> cindex) Then
                    If (mSupports(i).AxiallyRigid = True) Then
                        mSupports(i).AxiallyRigid = False
                    End If
                End If
            Next
        End If
        If NAxiallyRigid = 2 Then
            For i = 1 To mSupportCount
                If (i <> cindex) Then
                    If (mSupports(i).AxiallyRigid = False) Then
                        mSupports(i).AxiallyRigid = True
                    End If
                End If
            Next
        End If
    End Sub

    ' ver 1.6
    Public Function CheckTorque() As Boolean
        ' if there are no applied torques return true, else false
        Dim i As Short
        ' Sums the torque of loads 1 to count and returns True only for an exact total of 0, so
        ' torques that cancel, such as +5 and -5, also return True.
        Dim totalTorque As Double
        totalTorque = 0.0#
        For i = 1 To mLoadCount
            totalTorque += mLoads(i).Torque
        Next
        If (totalTorque = 0.0#) Then
            CheckTorque = True
        Else
            CheckTorque = False
        End If
    End Function


    ' ver 1.5
    Public Function ResolveSupports() As Boolean

        ' return false if superconstraints exist

        Dim constraintCount As Boolean = False
        ' Returns False as soon as two supports share exactly the same distance; the inner Exit
        ' For leaves the j loop, and the check after it leaves the i loop. Example: supports at 0
        ' and 0 give False, and supports at 0 and 1.0 give True.
        Dim i, j As Short
        For i = 1 To mSupportCount
            For j = i + 1 To mSupportCount
                If mSupports(i).SupportDistance = mSupports(j).SupportDistance Then
                    constraintCount = True
                    Exit For
                End If
            Next j
            If (constraintCount = True) Then
                Exit For
            End If
        Next i

        ' inverse logic
        ResolveSupports = Not constraintCount
    End Function

End Class
End Namespace
