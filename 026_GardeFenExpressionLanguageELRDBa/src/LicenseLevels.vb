' The licence-level names the function pieces give their LicenseLevel attributes. Each maps to the
' integer tier (1 to 3) that LicenseLevelAttribute holds and the function tier gate compares.

''' <summary>Tiers as RDBasicFunctions.StringFunctions names them.</summary>
Public Enum EnumLicenseLevel As Integer
    Standard = 1
    Pro = 2
End Enum

''' <summary>Tiers as RDBasicFunctions.DateUnitSqlAndFormatFunctions names them.</summary>
Public Enum LicenseLevelType As Integer
    Basic = 1
    Editor = 2
End Enum

''' <summary>Tiers as RDBasicFunctions.DatabaseQueryAndXPathFunctions names them.</summary>
Public Enum LicLvlCodes As Integer
    LicLevelPro = 2
    LicLevelProfiComm = 3
End Enum

Namespace Global.GardeFen.Configurator.RDAppContext.GlobalsRD
    ''' <summary>Tiers as RDBasicFunctions.ListAndStructFunctions names them.</summary>
    Public Enum RDLicenseLevelEnum As Integer
        PROFESSIONAL = 2
        ENTERPRISE = 3
    End Enum
End Namespace

Namespace Global.GardeFen.Configurator.RDAppContext.Globals.Enumerate
    ''' <summary>Tiers as RDBasicFunctions.SystemInteractionAndMiscFunctions names them.</summary>
    Public Enum LicenseLevel As Integer
        Level1 = 1
        Level2 = 2
    End Enum
End Namespace
