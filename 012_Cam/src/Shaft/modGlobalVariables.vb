' Program-wide shared state for the shaft module: material constants with default values in N/mm2
' and kg/m3, localized caption and unit strings, and the per-element arrays of distances and
' section properties. It also holds help, font and file settings, the SQLite connection, drawing
' scale factors and the registry, database and regional-settings helper objects, which are built
' when the module is first used.
Option Strict On
Option Explicit On

Imports SEERCommon

Namespace Shaft
Module modGlobalVariables

  Public Const SEER_Help_CHM As String = "SEER_Help.chm"

  Public Const PI As Double = 3.14159265358979

  Public errDatabase As String
  Public errParFile As String
  Public errUserPath As String
  Public errGeneric As String
  ''' <summary>
  ''' modGraphics declares private fields named SupportHeight and LoadHeight, so its drawing code
  ''' uses those fields rather than these constants.
  ''' </summary>
  Public Const SupportHeight As Short = 125
  Public Const LoadHeight As Short = 400
  Public Const TriangleDist As Short = 55
  Public Const LoadArrowDist As Short = 50

  Public Material As String
  Public MaterialIndex As Short

  Public strUser As String
  Public strMaterial As String
  Public strSelectMaterial As String

  Public strModofElasticity As String
  Public strModofRigidity As String
  Public strSpecificMass As String
  ''' <summary>
  ''' Both names are typed Object, because the single As clause covers every name in the list.
  ''' </summary>
  Public strUnit_NPerm2, strUnit_kgm3 As Object

  Public strOk As String
  Public strCancel As String
  Public strHelp As String
  Public strUnit_MPA As String
  Public CaptionUpdate As String

  ''' <summary>
  ''' Upper bound 11 gives twelve slots, indices 0 to 11.
  ''' </summary>
  Public arrMaterialNames(11) As String

  Public ModOfElas As Double = 210000 'N/mm2
  Public ModOfRigidity As Double = 81000 'N/mm2

  Public Rho As Double = 7850 'kg/m3

  Public regObj As New SEERRegistryClass("YOUR_SEER_PASSWORD")
  Public dbObj As New SEERDataBaseClass("YOUR_SEER_PASSWORD")
  Public regionalObj As New SEERReginalSetttingsClass("YOUR_SEER_PASSWORD")

  Public ComponentTitle As String

  ''' <summary>
  ''' Declared without bounds, so these arrays are Nothing until they are ReDim'd.
  ''' </summary>
  Public ElementDistance_FromFirstElement() As Double
  Public LoadDistance_FromFirstElement() As Double
  Public SupportDistance_FromFirstElement() As Double

  Public MomentOfInertia() As Double
  Public CentreOfGravity() As Double
  Public BendSectionModulus() As Double
  Public TorsionalRigidityModulus() As Double
  Public TorsionalSectionModulus() As Double
  Public totalShaftWeight As Double

  Public parFileName As String

  Public HelpTopicID As Integer

  Public EditFlag As Boolean

  Public Font_Name As String
  Public Font_Size As Single
  Public Const SEER_Password As String = "YOUR_SEER_PASSWORD"

#Region "Database"

  Public DbConnection As SQLite.SQLiteConnection

  'Scale factor when a drawing of the shaft is made.
  Public ScaleHeight_ShaftDrawing, ScaleWidth_ShaftDrawing As Double

  'Scale factor when a drawing of the diagram (shear, moment, etc.) is made.
  Public ScaleHeight_GraphDrawing, ScaleWidth_GraphDrawing As Double
  Public activeLoad As Short

#End Region

End Module
End Namespace
