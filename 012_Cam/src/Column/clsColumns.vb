' Provides two entry points for column work and a data holder for one column's cross-section. The
' first entry point passes the chosen standard straight to StartUpProc. The second assigns the
' standard to StdChoosen, sets EditFlag and shows frmColumns modally. ColumnSections stores a
' shape, its dimensions and the derived section values. Dimension setters silently drop
' non-positive input, so the previous value stays. The slot setters apply that check only while
' Hole is True.
Namespace Column

    Public Class clsColumns

        Public Sub StartColumns(ByRef StandardChoosen As Short)

            ' The extra parentheses around the argument pass a copy of it. StartUpProc therefore
            ' cannot change the caller's variable, even though both parameters are ByRef.
            Call StartUpProc((StandardChoosen))

        End Sub


        Public Sub UpdateColumns(ByRef StandardChoosen As Short)

            Dim CuFrm As New frmColumns

            ' StdChoosen and EditFlag are assigned before ShowDialog, so they already hold these
            ' values while the form is open.
            StdChoosen = StandardChoosen

            EditFlag = True

            ' ShowDialog blocks until the form closes. The form is disposed afterwards because a
            ' modal form is not disposed on closing.
            CuFrm.ShowDialog()

            CuFrm.Dispose()

        End Sub

    End Class

    Friend Class ColumnSections

        ''' <summary>
        ''' Each shape has an explicit integer, so its number stays the same if members are
        ''' reordered or new ones are inserted.
        ''' </summary>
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
            Pipe = 9
            BoxTube = 10
        End Enum

        ''' <summary>
        ''' Every field starts at zero or False. Any dimension the constructor does not set, such as
        ''' OutsideDiameter or FlangeThickness, reads 0 until a positive value is assigned.
        ''' </summary>
        Private mSectionType As eSectionTpe
        Private mHole As Boolean
        Private mColumnLength As Double
        Private mWidth As Double
        Private mHeight As Double
        Private mSlotWidth As Double
        Private mSlotHeight As Double
        Private mFlangeThickness As Double
        Private mWebThickness As Double
        Private mOutsideDiameter As Double
        Private mInsideDiameter As Double
        Private mTopWidth As Double
        ''' <summary>
        ''' The area, inertia, centre-of-gravity and section-modulus values are accepted as given,
        ''' with no range check, unlike the dimensions above.
        ''' </summary>
        Private mSectionArea As Double
        Private mMomentOfInertia_XX As Double
        Private mMomentOfInertia_YY As Double
        Private mCentreOfGravity_XX As Double
        Private mCentreOfGravity_YY As Double
        Private mBendingSectionModulus_XX As Double
        Private mBendingSectionModulus_YY As Double

        Public Property SectionType() As eSectionTpe
            Get
                Return mSectionType
            End Get
            Set(value As eSectionTpe)
                mSectionType = value
            End Set
        End Property
        Public Property Hole() As Boolean
            Get
                Return mHole
            End Get
            Set(value As Boolean)
                mHole = value
            End Set
        End Property
        Public Property ColumnLength() As Double
            Get
                Return mColumnLength
            End Get
            Set(value As Double)
                ' A value of zero or less is ignored without an error. For example, setting -1
                ' after the default 1 leaves ColumnLength at 1. The same rule means a positive
                ' dimension can never be set back to 0 through its property.
                If value > 0 Then
                    mColumnLength = value
                End If
            End Set
        End Property
        Public Property Width() As Double
            Get
                Return mWidth
            End Get
            Set(value As Double)
                If value > 0 Then
                    mWidth = value
                End If
            End Set
        End Property
        Public Property Height() As Double
            Get
                Return mHeight
            End Get
            Set(value As Double)
                If value > 0 Then
                    mHeight = value
                End If
            End Set
        End Property
        Public Property SlotWidth() As Double
            Get
                Return mSlotWidth
            End Get
            Set(value As Double)
                ' With Hole True, assigning 0 or a negative number is ignored and the old width
                ' remains. With Hole False, any value is stored, including 0 or a negative number.
                ' Changing Hole later does not recheck values already stored.
                If mHole Then
                    If value > 0 Then
                        mSlotWidth = value
                    End If
                Else
                    mSlotWidth = value
                End If
            End Set
        End Property
        Public Property SlotHeight() As Double
            Get
                Return mSlotHeight
            End Get
            Set(value As Double)
                ' This follows the same rule as SlotWidth. For example, with Hole True, setting 0
                ' keeps the previous height, such as the default 0.02.
                If mHole Then
                    If value > 0 Then
                        mSlotHeight = value
                    End If
                Else
                    mSlotHeight = value
                End If
            End Set
        End Property
        Public Property FlangeThickness() As Double
            Get
                Return mFlangeThickness
            End Get
            Set(value As Double)
                If value > 0 Then
                    mFlangeThickness = value
                End If
            End Set
        End Property
        Public Property WebThickness() As Double
            Get
                Return mWebThickness
            End Get
            Set(value As Double)
                If value > 0 Then
                    mWebThickness = value
                End If
            End Set
        End Property
        Public Property OutsideDiameter() As Double
            Get
                Return mOutsideDiameter
            End Get
            Set(value As Double)
                If value > 0 Then
                    mOutsideDiameter = value
                End If
            End Set
        End Property
        Public Property InsideDiameter() As Double
            Get
                Return mInsideDiameter
            End Get
            Set(value As Double)
                ' This is the one dimension that accepts zero. For example, 0 is stored, while
                ' -0.01 is ignored and the prior diameter stays.
                If value >= 0 Then
                    mInsideDiameter = value
                End If
            End Set
        End Property
        Public Property TopWidth() As Double
            Get
                Return mTopWidth
            End Get
            Set(value As Double)
                ' Zero or negative input is ignored here as well, so TopWidth stays 0 until a
                ' positive value arrives.
                If value > 0 Then
                    mTopWidth = value
                End If
            End Set
        End Property
        Public Property SectionArea() As Double
            Get
                Return mSectionArea
            End Get
            Set(value As Double)
                mSectionArea = value
            End Set
        End Property
        Public Property MomentOfInertia_XX() As Double
            Get
                Return mMomentOfInertia_XX
            End Get
            Set(value As Double)
                mMomentOfInertia_XX = value
            End Set
        End Property
        Public Property MomentOfInertia_YY() As Double
            Get
                Return mMomentOfInertia_YY
            End Get
            Set(value As Double)
                mMomentOfInertia_YY = value
            End Set
        End Property
        Public Property CentreOfGravity_XX() As Double
            Get
                Return mCentreOfGravity_XX
            End Get
            Set(value As Double)
                mCentreOfGravity_XX = value
            End Set
        End Property
        Public Property CentreOfGravity_YY() As Double
            Get
                Return mCentreOfGravity_YY
            End Get
            Set(value As Double)
                mCentreOfGravity_YY = value
            End Set
        End Property
        Public Property BendingSectionModulus_XX() As Double
            Get
                Return mBendingSectionModulus_XX
            End Get
            Set(value As Double)
                mBendingSectionModulus_XX = value
            End Set
        End Property
        Public Property BendingSectionModulus_YY() As Double
            Get
                Return mBendingSectionModulus_YY
            End Get
            Set(value As Double)
                mBendingSectionModulus_YY = value
            End Set
        End Property

        ''' <summary>
        ''' The defaults describe a rectangular section 0.04 wide and 0.03 high, with a 0.03 by 0.02
        ''' slot and a length of 1. The values go through the validating properties rather than the
        ''' fields.
        ''' </summary>
        Public Sub New()
            ColumnLength = 1
            SectionType = eSectionTpe.Rectangular
            ' Hole is set before the slot sizes, so the slot values go through the positive check.
            ' Both are positive and are stored.
            Hole = True
            Width = 0.04
            Height = 0.03
            SlotWidth = 0.03
            SlotHeight = 0.02
        End Sub

    End Class

End Namespace
