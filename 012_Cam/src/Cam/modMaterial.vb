' Holds module-wide strings for the material form's captions and modulus-of-elasticity unit
' labels, along with a material name array; none of them has an initial value here.
Namespace Cam
Module modMaterial

    Public ModOfElasticityUnit As String
    ''' <summary>
    ''' Upper bound 8 gives nine slots, indexed 0 to 8.
    ''' </summary>
    Public ArrayMaterial(8) As String
    Public materialFormCaption, allowedSPecificPressureCaption As String
    Public frame1Caption As String
    Public lblMaterial1Caption, lblModOfElasticity1Caption, lblPoisRatio1Caption As String
    Public frame2Caption As String
    Public lblMaterial2Caption, lblModOfElasticity2Caption, lblPoisRatio2Caption As String
    Public btnOkCaption, btnHelpCaption As String
    Public lblModOfElasticity1UnitCaption, lblModOfElasticity2UnitCaption As String

End Module
End Namespace
