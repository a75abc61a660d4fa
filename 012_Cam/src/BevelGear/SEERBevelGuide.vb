' Holds four independent mode choices for a bevel gear calculation, each an enum property over a
' private field with no logic of its own. Setters store any value unchecked, and getters return it
' unchanged. The fields are never initialized, so a new instance reports Simple, StrengthCheck,
' User and FindTorque until a caller sets them.
Namespace BevelGear
Public Class SEERBevelGuide

    Enum BevelStrengthCalulation
        Simple
        Advanced
        ''' <summary>
        ''' CheckStrength is an alias for Simple with the same underlying value 0, so a Select Case
        ''' or comparison cannot tell them apart.
        ''' </summary>
        CheckStrength = Simple
    End Enum

    Enum BevelStrengthCalculation2
        StrengthCheck
        MaterialValues
        GeometryDesign
        ''' <summary>
        ''' All also has value 0, the same as StrengthCheck. It is not a combination of the other
        ''' members, so a test for All also matches StrengthCheck.
        ''' </summary>
        All = StrengthCheck
    End Enum

    Enum BevelDistributionCorrection
        User
        Design
        ''' <summary>
        ''' FindTotalUnitCorrection equals User (0), so either name selects the same case.
        ''' </summary>
        FindTotalUnitCorrection = User
    End Enum

    Enum BevelLoadCalculation
        FindTorque
        FindPower
        FindSpeed
    End Enum

    Dim mStrengthCalculation As BevelStrengthCalulation
    Dim mStrengthCalculation2 As BevelStrengthCalculation2
    Dim mDistributionCorrection As BevelDistributionCorrection
    Dim mLaodCalculation As BevelLoadCalculation


    ''' <summary>
    ''' Gets or Sets Bevel Strength Calculation Type
    ''' </summary>
    ''' <value>BevelStrengthCalulation</value>
    ''' <returns>BevelStrengthCalulation</returns>
    Public Property StrengthCalculation() As BevelStrengthCalulation
        Get
            StrengthCalculation = mStrengthCalculation
        End Get
        Set(ByVal value As BevelStrengthCalulation)
            mStrengthCalculation = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets Bevel Strength Calculation 2 Type
    ''' </summary>
    ''' <value>BevelStrengthCalculation2</value>
    ''' <returns>BevelStrengthCalculation2</returns>
    Public Property StrengthCalculation2() As BevelStrengthCalculation2
        Get
            StrengthCalculation2 = mStrengthCalculation2
        End Get
        Set(ByVal value As BevelStrengthCalculation2)
            mStrengthCalculation2 = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets Bevel Distribution Correction Type
    ''' </summary>
    ''' <value>BevelDistributionCorrection</value>
    ''' <returns>BevelDistributionCorrection</returns>
    Public Property DistributionCorrection() As BevelDistributionCorrection
        Get
            DistributionCorrection = mDistributionCorrection
        End Get
        Set(ByVal value As BevelDistributionCorrection)
            mDistributionCorrection = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets Bevel Load Calculation type
    ''' </summary>
    ''' <value>BevelLoadCalculation</value>
    ''' <returns>BevelLoadCalculation</returns>
    Public Property LaodCalculation() As BevelLoadCalculation
        Get
            LaodCalculation = mLaodCalculation
        End Get
        Set(ByVal value As BevelLoadCalculation)
            mLaodCalculation = value
        End Set
    End Property
End Class
End Namespace
