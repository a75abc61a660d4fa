Namespace Beam

    ''' <summary>
    ''' Starts the beam dialog from the add-in's command 12 or its edge-bar entry: a new design, or
    ''' an edit of the selected beam part of the active assembly.
    ''' </summary>
    Public Class clsBeams

        Public Sub StartBeams(ByRef StandardChoosen As Short)
            Call StartUpProc((StandardChoosen))
        End Sub

        Public Sub UpdateBeams(ByRef StandardChoosen As Short)
            Dim BeamsForm As New frmBeams
            StdChoosen = StandardChoosen
            modGlobal.EditFlag = True
            BeamsForm.ShowDialog()
        End Sub

    End Class

    ''' <summary>
    ''' The state of the beam dialog shared by its modules: edit or new design and the design size
    ''' of the form's controls.
    ''' </summary>
    Module modGlobal
        ''' <summary>True re-dimensions the part of the selected occurrence, False makes a new one.</summary>
        Public EditFlag As Boolean
        Public ControlHeight As Integer
        Public ControlWidth As Integer
        ''' <summary>0 loading, 1 loaded, 2 loading failed (the dialog closes), -1 an error was caught.</summary>
        Public loadStatus As Short
        Public dbObj As New SEERCommon.SEERDataBaseClass("DTSEERV19")
        Public regObj As New SEERCommon.SEERRegistryClass("DTSEERV19")
        Public regionalObj As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        Public Dbconnection As System.Data.SQLite.SQLiteConnection
    End Module

    ''' <summary>
    ''' One load on the beam: its distance from the left end, radial forces and bending moments in
    ''' the XY and XZ planes, axial force and torque, and the deflections computed under it.
    ''' </summary>
    Friend Class BeamLoads
        Private mLoadDistance As Double
        ''' <summary>Negative values are ignored and the previous value is kept; zero is accepted.</summary>
        Public Property LoadDistance() As Double
            Get
                Return mLoadDistance
            End Get
            Set(ByVal Value As Double)
                If Value >= 0 Then mLoadDistance = Value
            End Set
        End Property
        Public Property RadialForce_XYPlane As Double
        Public Property RadialForce_XZPlane As Double
        Public Property BendingMoment_XYPlane As Double
        Public Property BendingMoment_XZPlane As Double
        Public Property AxialForce As Double
        Public Property Torque As Double
        Public Property Deflection_XYPlane As Double
        Public Property Deflection_XZPlane As Double
    End Class

    ''' <summary>
    ''' One support: its distance from the left end, simple or fixed, axially rigid or not, and the
    ''' reactions, moments and rotations computed at it in each plane.
    ''' </summary>
    Friend Class BeamSupports
        Private mSupportDistance As Double
        ''' <summary>Negative values are ignored and the previous value is kept; zero is accepted.</summary>
        Public Property SupportDistance() As Double
            Get
                Return mSupportDistance
            End Get
            Set(ByVal Value As Double)
                If Value >= 0 Then mSupportDistance = Value
            End Set
        End Property
        Public Property Fixed As Boolean
        Public Property AxiallyRigid As Boolean
        Public Property Reaction_XYPlane As Double
        Public Property Reaction_XZPlane As Double
        Public Property Moment_XYPlane As Double
        Public Property Moment_XZPlane As Double
        Public Property Rotation_XYPlane As Double
        Public Property Rotation_XZPlane As Double
    End Class

    ''' <summary>
    ''' The beam's cross-section (the shapes of the column calculator) and its length, with the
    ''' section properties computed for it. Sizes that are not positive are ignored.
    ''' </summary>
    Friend Class BeamSections

        Public Enum eSectionTpe As Integer
            Circular = 0
            Hexagonal = 1
            Square = 2
            Rectangular = 3
            Triangular = 4
            Trapezoidal = 5
            I_Beam = 6
            L_Beam = 7
            C_Channel = 8
        End Enum

        Private mSectionLength, mWidth, mHeight, mFlangeThickness, mWebThickness, mOutsideDiameter, mTopWidth As Double
        Private mSlotWidth, mSlotHeight, mInsideDiameter As Double

        Public Property SectionType As eSectionTpe
        Public Property Hole As Boolean
        Public Property SectionLength() As Double
            Get
                Return mSectionLength
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mSectionLength = Value
            End Set
        End Property
        Public Property Width() As Double
            Get
                Return mWidth
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mWidth = Value
            End Set
        End Property
        Public Property Height() As Double
            Get
                Return mHeight
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mHeight = Value
            End Set
        End Property
        Public Property FlangeThickness() As Double
            Get
                Return mFlangeThickness
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mFlangeThickness = Value
            End Set
        End Property
        Public Property WebThickness() As Double
            Get
                Return mWebThickness
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mWebThickness = Value
            End Set
        End Property
        Public Property OutsideDiameter() As Double
            Get
                Return mOutsideDiameter
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mOutsideDiameter = Value
            End Set
        End Property
        Public Property TopWidth() As Double
            Get
                Return mTopWidth
            End Get
            Set(ByVal Value As Double)
                If Value > 0 Then mTopWidth = Value
            End Set
        End Property
        ''' <summary>With a hole only positive sizes are taken; without one any value (as the column's).</summary>
        Public Property SlotWidth() As Double
            Get
                Return mSlotWidth
            End Get
            Set(ByVal Value As Double)
                If Not Hole OrElse Value > 0 Then mSlotWidth = Value
            End Set
        End Property
        Public Property SlotHeight() As Double
            Get
                Return mSlotHeight
            End Get
            Set(ByVal Value As Double)
                If Not Hole OrElse Value > 0 Then mSlotHeight = Value
            End Set
        End Property
        ''' <summary>Zero is allowed, so a diameter with no bore can be stored.</summary>
        Public Property InsideDiameter() As Double
            Get
                Return mInsideDiameter
            End Get
            Set(ByVal Value As Double)
                If Value >= 0 Then mInsideDiameter = Value
            End Set
        End Property
        Public Property SectionArea As Double
        Public Property MomentOfInertia_XX As Double
        Public Property MomentOfInertia_YY As Double
        Public Property CentreOfGravity_XX As Double
        Public Property CentreOfGravity_YY As Double
        Public Property BendingSectionModulus_XX As Double
        Public Property BendingSectionModulus_YY As Double
        Public Property TorsionalRigidityModulus As Double
        Public Property TorsionalSectionalModulus As Double
    End Class

End Namespace
