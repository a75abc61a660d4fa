Imports SolidEdge.Constant.Interop
Imports SolidEdge.Framework.Interop
''' <summary>
''' Holds the fields and name structures for worm gear models.
''' </summary>
Public Class clsWormGearsModel
    'Variable Declaration
    Const PI As Double = 3.141592653589793
    Private objApp As SolidEdge.Framework.Interop.Application
    Private objDoc As SolidEdge.Part.Interop.PartDocument
    Private activeUnit As Short
    Private objVariables As Variables
    ''' <summary>
    ''' VB array bounds are upper indices, so (3) gives four profiles, indices 0 to 3.
    ''' </summary>
    Dim objBaseProfile(3) As SolidEdge.Part.Interop.Profile
    Dim objBaseProfileArray(3) As SolidEdge.Part.Interop.Profile
    'Document model
    Dim objModel As SolidEdge.Part.Interop.Model
    Dim objModels As SolidEdge.Part.Interop.Models
    'Simplified model
    Dim objSModels As SolidEdge.Part.Interop.SimplifiedModels
    Dim objSModel As SolidEdge.Part.Interop.SimplifiedModel
    'Simplify profile
    Dim objSimplyfyProfile(2) As SolidEdge.Part.Interop.Profile
    'Simplify circles 
    Dim objCircle1 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Dim objCircle2 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Dim objDesignBody As SolidEdge.Part.Interop.Model
    'Simplify Protrusions
    Dim objSExtProts As SolidEdge.Part.Interop.ExtrudedProtrusions
    Dim objSExtProt As SolidEdge.Part.Interop.ExtrudedProtrusion
    Dim objSExtCuts As SolidEdge.Part.Interop.ExtrudedCutouts
    Dim objSExtCut As SolidEdge.Part.Interop.ExtrudedCutout
    Dim objSRevProts As SolidEdge.Part.Interop.RevolvedProtrusions
    Dim objSRevProt As SolidEdge.Part.Interop.RevolvedProtrusion
    Dim objSRevCuts As SolidEdge.Part.Interop.RevolvedCutouts
    Dim objSRevCut As SolidEdge.Part.Interop.RevolvedCutout
    'main profile
    Dim objLine1 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine2 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine3 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine4 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine5 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine6 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine7 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine8 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objArc1 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Dim objCircle3 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Dim objCircle4 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Dim objRPProfile As SolidEdge.Part.Interop.Profile
    Dim objRPRAxis As SolidEdge.Part.Interop.RefAxis
    Dim objRPAxisLine As SolidEdge.FrameworkSupport.Interop.Line2d
    'Relations Declaration
    Dim objRelns As SolidEdge.FrameworkSupport.Interop.Relations2d

    Dim objHelixCuts As SolidEdge.Part.Interop.HelixCutouts
    Dim objHelixCut As SolidEdge.Part.Interop.HelixCutout
    Dim objExtCut1 As SolidEdge.Part.Interop.ExtrudedCutout
    Dim objRevCut1 As SolidEdge.Part.Interop.RevolvedCutout
    Dim objRevCut2 As SolidEdge.Part.Interop.RevolvedCutout

    ''' <summary>
    ''' Typed as circular 2D patterns, unlike the rectangular ones the V-belt class keeps under the
    ''' same names.
    ''' </summary>
    Dim objRPatterns As SolidEdge.FrameworkSupport.Interop.CircularPatterns2d
    Dim objRPattern As SolidEdge.FrameworkSupport.Interop.CircularPattern2d
    Dim objPattern As SolidEdge.Part.Interop.Pattern
    Dim objPatternApp As SolidEdge.Framework.Interop.Application
    Dim objPatProfile As SolidEdge.Part.Interop.Profile
    Dim objPatternPlane As SolidEdge.Part.Interop.RefPlane
    Dim lngOffsetType As PatternOffsetTypeConstants

    Dim objFeatArray(2) As Object
    Dim objRPProfArray(2) As SolidEdge.Part.Interop.Profile
    Dim i As Short
    Dim lngStatus As Integer
    Dim objRPAngular As SolidEdge.Part.Interop.RefPlane

    Private objRefPlane(2) As SolidEdge.Part.Interop.RefPlane
    Private objWindow As SolidEdge.Framework.Interop.Window
    Public Structure SystemNames
        Dim ToothFeatureName As String
        Dim ToothPatternName As String
        Dim SimplyProtFeatureName As String
        Dim SimplyCutFeatureName As String

    End Structure
    ''' <summary>
    ''' A named dimension paired with its numeric value.
    ''' </summary>
    Public Structure dim_array
        Dim dim_name As String
        Dim dim_value As Double
    End Structure

    ''' <summary>
    ''' Worm: number of starts (z1), length, outside and pitch diameters, tooth depth and width
    ''' (mm), pressure angle (degrees), axial pitch (mm), lead hand (0 right, 1 left) and the blank
    ''' dimensions (R1, PD, L1, R2). Sets the part's variables, adds the thread (helix cutout) and
    ''' its pattern of one thread a start (suppressed for a single start) and gives back their
    ''' system names. Returns 0, or 1 when a dimension is not positive or the part cannot be edited.
    ''' </summary>
    Public Function RSE_Worm(ByVal NoOfStarts As Double, ByVal WormLength As Double, ByVal OutsideDiameter As Double, ByVal PitchDiameter As Double,
                             ByVal PressureAngle As Double, ByVal AxialPitch As Double, ByVal ToothWidth As Double, ByVal ToothDepth As Double,
                             ByVal LeadDirection As Short, ByVal cvalue_arr() As dim_array, ByRef ToothNames As SystemNames) As Short
        Try
            If Not (WormLength > 0 AndAlso OutsideDiameter > 0 AndAlso PitchDiameter > 0 AndAlso AxialPitch > 0 AndAlso ToothDepth > 0) Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, cvalue_arr)
            EditVariable(objDoc, "PA", PressureAngle)
            EditVariable(objDoc, "P", AxialPitch)
            EditVariable(objDoc, "TW", ToothWidth)
            EditVariable(objDoc, "TD", ToothDepth)
            EditVariable(objDoc, "LeadHand", LeadDirection)
            Return AddToothAndPattern(objDoc, "HelixCutout", NoOfStarts, ToothNames.ToothFeatureName, ToothNames.ToothPatternName,
                                      ToothNames.SimplyProtFeatureName, ToothNames.SimplyCutFeatureName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Worm gear: widths, outside and pitch diameters, tooth width and depth, centre distance and
    ''' worm radius (mm), pressure and helix angles (degrees), axial pitch, worm root diameter and
    ''' the blank dimensions (GW, D2, CD, HD, PD, D1, CH1, CH2). Sets the variables, adds the tooth
    ''' space (revolved cutout) and its pattern of π·d2 / pitch teeth. Returns 0, or 1.
    ''' </summary>
    Public Function RSE_WormGear(ByVal WormWidth As Double, ByVal GearWidth As Double, ByVal OutsideDiameter As Double, ByVal PitchDiameter As Double,
                                 ByVal PressureAngle As Double, ByVal AxialPitch As Double, ByVal ToothWidth As Double, ByVal ToothDepth As Double,
                                 ByVal CentreDistance As Double, ByVal WormRadius As Double, ByVal HelixAngle As Double, ByVal WormRootDiameter As Double,
                                 ByVal cvalue_arr() As dim_array, ByRef ToothNames As SystemNames) As Short
        Try
            If Not (GearWidth > 0 AndAlso PitchDiameter > 0 AndAlso AxialPitch > 0 AndAlso CentreDistance > 0) Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, cvalue_arr)
            EditVariable(objDoc, "PA", PressureAngle)
            EditVariable(objDoc, "P", AxialPitch)
            EditVariable(objDoc, "TW", ToothWidth)
            EditVariable(objDoc, "TD", ToothDepth)
            EditVariable(objDoc, "HA", HelixAngle)
            Return AddToothAndPattern(objDoc, "RevolvedCutout", Math.Round(PI * PitchDiameter / AxialPitch), ToothNames.ToothFeatureName,
                                      ToothNames.ToothPatternName, ToothNames.SimplyProtFeatureName, ToothNames.SimplyCutFeatureName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

End Class 'clsWormGearsModel
