Imports SEERCommon

Namespace Shaft
Friend Module StartUpStub
    ''' <summary>
    ''' As a public member of a Friend module, this is visible without qualification anywhere in
    ''' this assembly.
    ''' </summary>
    Public stdChoosen As Short

    ''' <summary>
    ''' The chosen standard is stored before the modal shaft dialog opens. ShowDialog returns only
    ''' when that dialog closes.
    ''' </summary>
    Public Sub StartUpProc(StandardChoosen As Short)
        stdChoosen = StandardChoosen
        Dim objShaft As New frmShaft
        objShaft.ShowDialog()
    End Sub

End Module

''' <summary>
''' One load on the shaft: its element, its distance within that element, radial forces, bending
''' moments, axial force and torque, and rotation and deflection in each plane. All members are
''' plain storage except loadDistance.
''' </summary>
Friend Class ShaftsLoads

    Private mElementNumber As Short
    Private mLoadDistance As Double

    Private mRadialForce_XYPlane As Double
    Private mRadialForce_XZPlane As Double
    Private mBendingMoment_XYPlane As Double
    Private mBendingMoment_XZPlane As Double




    Private mAxialForce As Double
    Private mTorque As Double

    Private mRotation_XYPlane As Double
    Private mRotation_XZPlane As Double
    Private mDeflection_XYPlane As Double
    Private mDeflection_XZPlane As Double

    ''' <summary>
    ''' This is a 1-based section position. Nothing here checks it against the section count.
    ''' </summary>
    Public Property ElementNumber() As Short
        Get
            ElementNumber = mElementNumber
        End Get
        Set(ByVal Value As Short)
            mElementNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Negative values are ignored and the previous value is kept; zero is accepted.
    ''' </summary>
    Public Property loadDistance() As Double
        Get
            loadDistance = mLoadDistance
        End Get
        Set(ByVal Value As Double)
            If (Value >= 0) Then
                mLoadDistance = Value
            End If
        End Set
    End Property

    Public Property RadialForce_XYPlane() As Double 'property that calculates radio forces on X,Y,Z axis
        Get
            RadialForce_XYPlane = mRadialForce_XYPlane
        End Get
        Set(ByVal Value As Double)
            mRadialForce_XYPlane = Value
        End Set
    End Property

    Public Property RadialForce_XZPlane() As Double 'property that calculates radio forces on X,Y,Z axis
        Get
            RadialForce_XZPlane = mRadialForce_XZPlane
        End Get
        Set(ByVal Value As Double)
            mRadialForce_XZPlane = Value
        End Set
    End Property

    Public Property BendingMoment_XYPlane() As Double 'Properties in the Y and Xaxis directions
        Get
            BendingMoment_XYPlane = mBendingMoment_XYPlane
        End Get
        Set(ByVal Value As Double)
            mBendingMoment_XYPlane = Value
        End Set
    End Property
    Public Property BendingMoment_XZPlane() As Double
        Get
            BendingMoment_XZPlane = mBendingMoment_XZPlane
        End Get
        Set(ByVal Value As Double)
            mBendingMoment_XZPlane = Value
        End Set
    End Property
   

    Public Property AxialForce() As Double 'axial and torque properties
        Get
            AxialForce = mAxialForce
        End Get
        Set(ByVal Value As Double)
            mAxialForce = Value
        End Set
    End Property

    ''' <summary>
    ''' CheckTorque sums this over all loads and expects a total of exactly zero.
    ''' </summary>
    Public Property Torque() As Double
        Get
            Torque = mTorque
        End Get
        Set(ByVal Value As Double)
            mTorque = Value
        End Set
    End Property

    Public Property Rotation_XYPlane() As Double 'Rotation and Deflection properties
        Get
            Rotation_XYPlane = mRotation_XYPlane
        End Get
        Set(ByVal Value As Double)
            mRotation_XYPlane = Value
        End Set
    End Property
    Public Property Rotation_XZPlane() As Double
        Get
            Rotation_XZPlane = mRotation_XZPlane
        End Get
        Set(ByVal Value As Double)
            mRotation_XZPlane = Value
        End Set
    End Property
    Public Property Deflection_XYPlane() As Double
        Get
            Deflection_XYPlane = mDeflection_XYPlane
        End Get
        Set(ByVal Value As Double)
            mDeflection_XYPlane = Value
        End Set
    End Property
    Public Property Deflection_XZPlane() As Double
        Get
            Deflection_XZPlane = mDeflection_XZPlane
        End Get
        Set(ByVal Value As Double)
            mDeflection_XZPlane = Value
        End Set
    End Property


End Class

''' <summary>
''' One shaft section: its type, main size and the feature sizes used by that type. Every size
''' setter below ignores zero and negative values and keeps the previous value, which starts at 0.
''' </summary>
Friend Class ShaftsSections
    ''' <summary>
    ''' shaftSimple has the value 0, so a newly created section is a simple cylinder until its type
    ''' is set.
    ''' </summary>
    Enum SectionTypes 'selection of section types for choosing shafts
        shaftSimple 'selects simple cylinder format
        shaftRingGroove 'selects round cylinder fillet
        shaftKeyway 'selects keyway fillet
        shaftLocknutGroove 'selects locknut thread
        shaftcone 'selects cone geometry
        lineload 'a line load entry of the features list, not a section
        otherLoad 'another load entry of the features list, not a section
    End Enum

    Private mSectionType As SectionTypes 'selects one of the above choices
    Private mDiameter As Double 'section for diameter of shaft
    Private mLength As Double 'section for length of shaft
    Private mLengthN As Double


    Private mGrooveWidth As Double 'Section for Groove/Keyway selection such as its width, diameter, depth, etc
    Private mGrooveDiameter As Double
    Private mActiveLength As Double
    Private mKeywayWidth As Double
    Private mKeywayDepth As Double
    Private mKeywayLength As Double
    Private mDistanceFromEdge As Double
    Private mGrooveDepth As Double
    Private mActiveGrooveLength As Double
    Private mRadius As Double
    Private mThreadLength As Double
    Private mSecondConeDiameter As Double
    Private mFeatureSide As Boolean

    Public Property SectionType() As SectionTypes
        Get
            SectionType = mSectionType
        End Get
        Set(ByVal Value As SectionTypes)
            mSectionType = Value
        End Set
    End Property

    ''' <summary>
    ''' The check is strictly positive, so 0 is rejected too, unlike loadDistance and
    ''' SupportDistance.
    ''' </summary>
    Public Property Diameter() As Double 'make diameter, length, lengthN properties with constraint between 0+
        Get
            Diameter = mDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'make sure diameter is non-negative
                mDiameter = Value
            End If
        End Set
    End Property

    Public Property Length() As Double
        Get
            Length = mLength
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'makes sure length of shaft is non negative
                mLength = Value
            End If
        End Set
    End Property

    Public Property LengthN() As Double
        Get
            LengthN = mLengthN
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'LengthN must have non negative value
                mLengthN = Value
            End If
        End Set
    End Property

    Public Property GrooveWidth() As Double 'Properties similar to those of diameter and length 
        Get
            GrooveWidth = mGrooveWidth
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'makes sure the width is non negative
                mGrooveWidth = Value
            End If
        End Set
    End Property

    Public Property GrooveDiameter() As Double
        Get
            GrooveDiameter = mGrooveDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'GrooveDiameter must be non-negative
                mGrooveDiameter = Value
            End If
        End Set
    End Property

    Public Property ActiveLength() As Double
        Get
            ActiveLength = mActiveLength
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'Active Length must be a non-negative value
                mActiveLength = Value
            End If
        End Set
    End Property

    Public Property KeywayWidth() As Double
        Get
            KeywayWidth = mKeywayWidth
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'The width of the keyway must be a non-negative value
                mKeywayWidth = Value
            End If
        End Set
    End Property

    Public Property KeywayDepth() As Double
        Get
            KeywayDepth = mKeywayDepth
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'depth of the keyway selected must be a non-negative value
                mKeywayDepth = Value
            End If
        End Set
    End Property

    Public Property KeywayLength() As Double
        Get
            KeywayLength = mKeywayLength
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'length of the keyway selcted must be a non-negative
                mKeywayLength = Value
            End If
        End Set
    End Property

    Public Property DistanceFromEdge() As Double
        Get
            DistanceFromEdge = mDistanceFromEdge
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'distance from the edge for the starting point of the keyway must be non-negative
                mDistanceFromEdge = Value
            End If
        End Set
    End Property

    Public Property GrooveDepth() As Double
        Get
            GrooveDepth = mGrooveDepth
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'groove depth must be non-negative
                mGrooveDepth = Value
            End If
        End Set
    End Property


    Public Property ActiveGrooveLength() As Double
        Get
            ActiveGrooveLength = mActiveGrooveLength
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then 'active groove distance must be non-negative
                mActiveGrooveLength = Value
            End If
        End Set
    End Property

    Public Property Radius() As Double
        Get
            Radius = mRadius
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then ' radius must be non-negative
                mRadius = Value
            End If
        End Set
    End Property

    Public Property ThreadLength() As Double
        Get
            ThreadLength = mThreadLength
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then ' Threadlength must be non-negative
                mThreadLength = Value
            End If
        End Set
    End Property

    Public Property SecondConeDiameter() As Double
        Get
            SecondConeDiameter = mSecondConeDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then ' diameter decreases working towards the end
                mSecondConeDiameter = Value
            End If
        End Set
    End Property

    Public Property FeatureSide() As Boolean
        Get
            FeatureSide = mFeatureSide
        End Get
        Set(ByVal Value As Boolean)
            mFeatureSide = Value
        End Set
    End Property

End Class

''' <summary>
''' One support: the section it sits on, its distance within that section, its axial rigidity flag,
''' and reaction and rotation in each plane.
''' </summary>
Friend Class ShaftsSupports

    Private mElementNumber As Short
    Private mSupportDistance As Double
    Private mAxiallyRigid As Boolean

    Private mReaction_XYPlane As Double
    Private mReaction_XZPlane As Double
    Private mRotation_XYPlane As Double

    Private mRotation_XZPlane As Double


    Public Property ElementNumber() As Short
        Get
            ElementNumber = mElementNumber
        End Get
        Set(ByVal Value As Short)
            mElementNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts 0, which places a support at the very start of its element; negative values are
    ''' ignored.
    ''' </summary>
    Public Property SupportDistance() As Double
        Get
            SupportDistance = mSupportDistance
        End Get
        Set(ByVal Value As Double)
            If (Value >= 0) Then 'support distance must be non-negative
                mSupportDistance = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. RemoveSupport passes this flag on to the first support when the rigid one
    ''' is removed.
    ''' </summary>
    Public Property AxiallyRigid() As Boolean
        Get
            AxiallyRigid = mAxiallyRigid
        End Get
        Set(ByVal Value As Boolean)
            mAxiallyRigid = Value
        End Set
    End Property

    Public Property Reaction_XYPlane() As Double 'property of the  reaction forces in X,Y,Z axis
        Get
            Reaction_XYPlane = mReaction_XYPlane
        End Get
        Set(ByVal Value As Double)
            mReaction_XYPlane = Value
        End Set
    End Property

    Public Property Reaction_XZPlane() As Double
        Get
            Reaction_XZPlane = mReaction_XZPlane
        End Get
        Set(ByVal Value As Double)
            mReaction_XZPlane = Value
        End Set
    End Property


    Public Property Rotation_XYPlane() As Double 'two properties for rotation
        Get
            Rotation_XYPlane = mRotation_XYPlane
        End Get
        Set(ByVal Value As Double)
            mRotation_XYPlane = Value
        End Set
    End Property
    Public Property Rotation_XZPlane() As Double
        Get
            Rotation_XZPlane = mRotation_XZPlane
        End Get
        Set(ByVal Value As Double)
            mRotation_XZPlane = Value
        End Set
    End Property


End Class
End Namespace
