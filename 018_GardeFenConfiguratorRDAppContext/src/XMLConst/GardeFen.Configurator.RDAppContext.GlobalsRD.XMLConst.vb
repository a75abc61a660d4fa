' Collects the fixed strings that name XML elements, actions, parameters, groups and generic keys,
' plus the tags of web-form and 2D-editor initialization data. Code that reads or writes those
' documents matches against these values, so changing a value's text means files written with the
' old text no longer match. Most members are Shared ReadOnly fields, read at run time. The Const
' members are copied into the code that uses them at compile time, so a change to one reaches that
' code only after it is recompiled.
Namespace XMLConst

#Region "XML"

  ''' <summary>
  ''' Element tag names. XML names are case-sensitive, so the upper-case text must match the files
  ''' exactly. These are ReadOnly fields, not constants, so they cannot be used where a constant
  ''' expression is required, such as an attribute argument.
  ''' </summary>
  Public Class XMLElement
    '''<summary>Element CHECKSUM</summary>
    Public Shared ReadOnly CHECKSUM_NODE As String = "CHECKSUM"
    '''<summary>Element PROCESS</summary>
    Public Shared ReadOnly PROCESS As String = "PROCESS"
    '''<summary>Element PROCESS_CALL</summary>
    Public Shared ReadOnly PROCESS_CALL As String = "PROCESS_CALL"
    '''<summary>Element PROCESSPROPERTY</summary>
    Public Shared ReadOnly PROCESSPROPERTY As String = "PROCESSPROPERTY"
    '''<summary>Element GROUP</summary>
    Public Shared ReadOnly GROUP As String = "GROUP"
    '''<summary>Element VAR</summary>
    Public Shared ReadOnly VAR As String = "VAR"
    '''<summary>Element VAR_COND</summary>
    Public Shared ReadOnly VAR_CONDITION As String = "VAR_COND"
    '''<summary>Element ACTION</summary>
    Public Shared ReadOnly ACTION As String = "ACTION"
    '''<summary>Element ACTION_DEF</summary>
    Public Shared ReadOnly ACTION_DEF As String = "ACTION_DEF"
    '''<summary>Element ACTION_REF</summary>
    Public Shared ReadOnly ACTION_REF As String = "ACTION_REF"
    '''<summary>Element LIBRARY_DEF</summary>
    Public Shared ReadOnly LIBRARY_DEF As String = "LIBRARY_DEF"
    '''<summary>Element EXTENSION_DEF</summary>
    Public Shared ReadOnly EXTENSION_DEF As String = "EXTENSION_DEF"
    '''<summary>Element PAR_DEF</summary>
    Public Shared ReadOnly PAR_DEF As String = "PAR_DEF"
    '''<summary>Element ICON</summary>
    Public Shared ReadOnly ICON As String = "ICON"
    Public Shared ReadOnly LABEL As String = "LABEL"
    Public Shared ReadOnly DESCRIPTION As String = "DESCRIPTION"
    Public Shared ReadOnly HELPLINK As String = "HELPLINK"
    Public Shared ReadOnly UIENUM As String = "UIENUM"
    Public Shared ReadOnly UIENUM_VAL As String = "UIENUM_VAL"
    Public Shared ReadOnly UIVISIBLE As String = "UIVISIBLE"
    ''' <summary>
    ''' The value text is "UI_EDIT_COSTANT_TYPE", which differs from the field name; documents carry
    ''' the value, not the field name.
    ''' </summary>
    Public Shared ReadOnly UIEDITCONSTANTTYPE As String = "UI_EDIT_COSTANT_TYPE"
    Public Shared ReadOnly UIDEFAULTVALUE As String = "UI_DEFAULT_VALUE"
    Public Shared ReadOnly CATEGORY As String = "CATEGORY"
    Public Shared ReadOnly MENUPATH As String = "MENUPATH"
    Public Shared ReadOnly KEYWORDS As String = "KEYWORDS"
    Public Shared ReadOnly REMARK As String = "REMARK"
    '''<summary>Element ACTION_CALL</summary>
    Public Shared ReadOnly ACTION_CALL As String = "ACTION_CALL"
    '''<summary>Element PAR</summary>
    Public Shared ReadOnly PAR As String = "PAR"
    '''<summary>Element EXP</summary>
    Public Shared ReadOnly EXP As String = "EXP"
    '''<summary>Element VALITEM</summary>
    Public Shared ReadOnly VALITEM As String = "VALITEM"
    '''<summary>Element INTERFACEVALUES</summary>
    Public Shared ReadOnly INTERFACEVALUES As String = "INTERFACEVALUES"
    '''<summary>Element NODE</summary>
    Public Shared ReadOnly NODE As String = "NODE"
    '''<summary>Element IFTHENELSE</summary>
    Public Shared ReadOnly IFTHENELSE As String = "IFTHENELSE"
    '''<summary>Element SELECTCASE</summary>
    Public Shared ReadOnly SELECTCASE As String = "SELECTCASE"
    '''<summary>Element CASEGROUP</summary>
    Public Shared ReadOnly CASEGROUP As String = "CASEGROUP"
    '''<summary>Element WHILELOOP</summary>
    Public Shared ReadOnly WHILELOOP As String = "WHILELOOP"
    '''<summary>Element FOREACHLOOP</summary>
    Public Shared ReadOnly FOREACHLOOP As String = "FOREACHLOOP"
    '''<summary>Element CHOICE</summary>
    Public Shared ReadOnly CHOICE As String = "CHOICE"
    '''<summary>Element VALUECONDITION</summary>
    Public Shared ReadOnly VALUECONDITION As String = "VALUECONDITION"
    '''<summary>Element TYPE</summary>
    Public Shared ReadOnly TYPE As String = "TYPE"
    ''' <summary>
    ''' The values contain underscores ("TYPE_VALUES", "TYPE_DEFAULT_VALUE") that the field names do
    ''' not.
    ''' </summary>
    Public Shared ReadOnly TYPEVALUES As String = "TYPE_VALUES"
    Public Shared ReadOnly TYPEDEFAULTVALUE As String = "TYPE_DEFAULT_VALUE"
    '''<summary>Element FIELD</summary>
    Public Shared ReadOnly TYPEFIELD As String = "FIELD"
    '''<summary>Element PROFILE</summary>
    Public Shared ReadOnly PROFILE As String = "PROFILE"
    Public Shared ReadOnly EXTRADATA As String = "EXTRADATA"

    Public Shared ReadOnly UI_INPUT_TYPE As String = "UI_INPUT_TYPE"
    Public Shared ReadOnly UI_INPUT_VALIDATION As String = "UI_INPUT_VALIDATION"
    Public Shared ReadOnly UI_INPUT_SUPPORT As String = "UI_INPUT_SUPPORT"
    Public Shared ReadOnly ATTRIB As String = "ATTRIB"

    Public Shared ReadOnly BOMADD As String = "BOMADD"
    Public Shared ReadOnly BOMHEADER As String = "BOMHEADER"
    ''' <summary>
    ''' Bracketed because Set is a Visual Basic keyword and cannot otherwise be declared as a field
    ''' name.
    ''' </summary>
    Public Shared ReadOnly [SET] As String = "SET"
    Public Shared ReadOnly SET_STRUCT As String = "SET_STRUCT"

    'snapshot
    Public Shared ReadOnly SNAPSHOT As String = "SNAPSHOT"

    Public Shared ReadOnly EXIT_PROCESS As String = "EXIT_PROCESS"
    Public Shared ReadOnly LIST_ADD As String = "LIST_ADD"
    ''' <summary>
    ''' The value text is "REMOVE_ADD", so lookups through this field match that text and not
    ''' "LIST_REMOVE".
    ''' </summary>
    Public Shared ReadOnly LIST_REMOVE As String = "REMOVE_ADD"
    Public Shared ReadOnly COMMENTS As String = "COMMENTS"
    ''' <summary>
    ''' The field names are shortened, but the values are the full words "FUNCTION" and
    ''' "CALLFUNCTION".
    ''' </summary>
    Public Shared ReadOnly FUNC As String = "FUNCTION"
    Public Shared ReadOnly CALLFUNC As String = "CALLFUNCTION"

    Public Shared ReadOnly EXEC_ON_VALUES As String = "EXEC_ON_VALUES"

  End Class

  ''' <summary>
  ''' Action names in mixed case, unlike the upper-case element names above; they must be matched
  ''' exactly as written.
  ''' </summary>
  Public Class XMLAction
    Public Shared ReadOnly GETUSERPARAMETER As String = "GetUserParameter"
    Public Shared ReadOnly ACTINPUT As String = "ActInput"
  End Class

  ''' <summary>
  ''' Parameter names, mostly in mixed case starting with a capital. Some fields share one value, so
  ''' a value alone does not tell which field produced it.
  ''' </summary>
  Public Class XMLPar
    'generici

    Public Shared ReadOnly ALLLINKEDFILES As String = "AllLinkedFiles"
    Public Shared ReadOnly ALLLINKEDTABLES As String = "AllLinkedTables"
    Public Shared ReadOnly ASSEMBLYFILENAME As String = "AssemblyFileName"
    Public Shared ReadOnly CADFILENAME As String = "CadFileName"
    Public Shared ReadOnly FOLDERNAME As String = "FolderName"
    Public Shared ReadOnly WEBTITLE As String = "WebTitle"
    Public Shared ReadOnly WEBFOLDER As String = "WebFolder"
    Public Shared ReadOnly TARGETFOLDER As String = "TargetFolder"
    Public Shared ReadOnly EVALVALUE As String = "EvalValue"

    Public Shared ReadOnly FILENAME As String = "FileName"
    Public Shared ReadOnly TARGETFILENAME As String = "TargetFileName"
    ''' <summary>
    ''' Starts with a lower-case letter, unlike the other names in this class, so a case-sensitive
    ''' comparison with "TemplateFileName" does not match.
    ''' </summary>
    Public Shared ReadOnly TEMPLATEFILENAME As String = "templateFileName"
    Public Shared ReadOnly PHISICALPROPERTYTYPE As String = "PhisicalPropertyType"
    Public Shared ReadOnly REMOVEFILENAME As String = "RemoveFileName"
    Public Shared ReadOnly SILENT As String = "Silent"
    Public Shared ReadOnly TXTSCRIPT As String = "TxtScript"


    Public Shared ReadOnly UIDEFINITION As String = "UIDefinition"

    'set 
    Public Shared ReadOnly VARNAME As String = "VarName"
    Public Shared ReadOnly FIELD_NAME As String = "FieldName"
    Public Shared ReadOnly PROFILENAME As String = "ProfileName"
    Public Shared ReadOnly CADVARNAME As String = "CadVarName"
    Public Shared ReadOnly VARVALUE As String = "VarValue"
    ''' <summary>
    ''' The field UM maps to the text "ParUM".
    ''' </summary>
    Public Shared ReadOnly UM As String = "ParUM"

    Public Shared ReadOnly RDVARNAME As String = "RDVarName"
    Public Shared ReadOnly SELVARVALUE As String = "SelVarValue"
    Public Shared ReadOnly NEWLINK As String = "NewLink"
    Public Shared ReadOnly OLDLINK As String = "OldLink"
    Public Shared ReadOnly TABNAME As String = "TabName"
    Public Shared ReadOnly NEWFILENAME As String = "NewFileName"
    Public Shared ReadOnly SELEVALVALUE As String = "SelEvalValue"
    Public Shared ReadOnly CREATECODE As String = "CreateCode"

    Public Shared ReadOnly LISTPROPERTY As String = "ListProperty"


    Public Shared ReadOnly RUNTIMEREMARK As String = "RunTimeRemark"

    'more options
    Public Shared ReadOnly ADVANCEDOPTIONS As String = "AdvancedOptions"

    Public Shared ReadOnly LICENSE As String = "License"
    ''' <summary>
    ''' Despite the GET_ prefix, the values carry no "Get": GET_INPUT_WIDTH, for example, is
    ''' "InputWidth".
    ''' </summary>
    Public Shared ReadOnly GET_INPUT_WIDTH As String = "InputWidth"
    Public Shared ReadOnly GET_INPUT_HEIGHT As String = "InputHeight"
    Public Shared ReadOnly GET_INPUT_FIXEDSIZE As String = "InputFixedSize"
    Public Shared ReadOnly GET_INPUT_BACKGROUND_COLOR As String = "BackgroundColor"
    Public Shared ReadOnly GET_INPUT_FOREGROUND_COLOR As String = "ForegroundColor"
    Public Shared ReadOnly GET_INPUT_IMG_TOP As String = "ImgTop"
    Public Shared ReadOnly GET_INPUT_IMG_BOTTOM As String = "ImgBottom"
    Public Shared ReadOnly GET_INPUT_IMG_RIGHT As String = "ImgRight"
    Public Shared ReadOnly GET_INPUT_IMG_LEFT As String = "ImgLeft"

    Public Shared ReadOnly ATTRLINK As String = "AttrLink"
    Public Shared ReadOnly LINKPARENT As String = "Parent"
    Public Shared ReadOnly LINKCHILD As String = "Child"
    Public Shared ReadOnly LINKQUANTITY As String = "Quantity"

    Public Shared ReadOnly MATERIALTOEXPORT As String = "MaterialToExport"
    Public Shared ReadOnly BOMTOEXPORT As String = "BOMToExport"

    Public Shared ReadOnly BOMTYPE As String = "BomType"
    Public Shared ReadOnly CONFIGUREDMATERIAL As String = "ConfiguredMaterial"
    Public Shared ReadOnly CONFIGUREDBOM As String = "ConfiguredBOM"
    Public Shared ReadOnly ROOTMATNAME As String = "RootMatName"
    Public Shared ReadOnly ROOTMATDESC As String = "RootMatDesc"

    Public Shared ReadOnly BOMEXPORTTYPE As String = "BomExpType"
    Public Shared ReadOnly BOMXSLFILENAME As String = "BomXSLFilename"
    Public Shared ReadOnly BOMFILENAME As String = "BomFilename"

    Public Shared ReadOnly MAILTO As String = "MailTo"
    Public Shared ReadOnly MAILFROM As String = "MailFrom"
    Public Shared ReadOnly MAILSUBJECT As String = "MailSubject"
    Public Shared ReadOnly MAILBODY As String = "MailBody"
    Public Shared ReadOnly SMTP As String = "SMTP"

    Public Shared ReadOnly MSGTEXT As String = "MsgText"

    Public Shared ReadOnly COMMANDLINE As String = "CommandLine"
    Public Shared ReadOnly WAITPROGRAM As String = "WaitProgram"
    Public Shared ReadOnly EXITCODE As String = "ExitCode"
    Public Shared ReadOnly ERRORMESSAGE As String = "ErrorMessage"
    Public Shared ReadOnly OUTPUT As String = "Output"

    Public Shared ReadOnly EXCELFILENAME As String = "ExcelFileName"
    Public Shared ReadOnly ROW As String = "Row"
    Public Shared ReadOnly COL As String = "Col"
    Public Shared ReadOnly SHEET As String = "Sheet"
    Public Shared ReadOnly SEARCHFOR As String = "SearchFor"
    Public Shared ReadOnly REPLACEWITH As String = "ReplaceWith"
    Public Shared ReadOnly REPLACEALL As String = "ReplaceAll"


    Public Shared ReadOnly CONNECTIONNAME As String = "ConnectionName"
    Public Shared ReadOnly CONNECTIONSTRING As String = "ConnectionString"
    Public Shared ReadOnly SELECTQUERY As String = "SelectQuery"

    ''' <summary>
    ''' The value is the short word "Code", which can be confused with other code-like names.
    ''' </summary>
    Public Shared ReadOnly INPUTSCHEDA_CODE As String = "Code"
    Public Shared ReadOnly INPUT_SUPPORT_PROMPT_EXP As String = "InputPromptExp"
    Public Shared ReadOnly INPUT_SUPPORT_IMAGE_EXP As String = "InputImageExp"
    Public Shared ReadOnly INPUT_SUPPORT_TOOLTIP_EXP As String = "InputTooltipExp"
    Public Shared ReadOnly INPUT_SUPPORT_STYLE_EXP As String = "InputStyleExp"
    Public Shared ReadOnly INPUT_VAL_EXP As String = "InputRangeExp"
    Public Shared ReadOnly INPUT_MIN_EXP As String = "InputMinExp"
    Public Shared ReadOnly INPUT_MAX_EXP As String = "InputMaxExp"

    Public Shared ReadOnly ARRAYVALUE_EXP As String = "ArrayValueExp"
    ''' <summary>
    ''' Same text, "ExitCondExp", as NODECOND_EXITCOND_EXP below.
    ''' </summary>
    Public Shared ReadOnly EXITCOND_EXP As String = "ExitCondExp"
    Public Shared ReadOnly FOREACH_ITEMVARREF As String = "ItemVarRef"
    Public Shared ReadOnly FOREACH_COUNTVARREF As String = "CountVarRef"
    Public Shared ReadOnly FOREACH_INDEXVARREF As String = "IndexVarRef"
    Public Shared ReadOnly FOREACH_BACKWARD As String = "Backward"
    Public Shared ReadOnly FOREACH_BYREFMODE As String = "ByRefMode"

    Public Shared ReadOnly NODECOND_EXITCOND_EXP As String = "ExitCondExp"

    Public Shared ReadOnly SNAPSHOT_VARFILTER_EXP As String = "VarFilter"
    ''' <summary>
    ''' Same text, "FileName", as FILENAME above.
    ''' </summary>
    Public Shared ReadOnly SNAPSHOT_FILENAME_EXP As String = "FileName"
    Public Shared ReadOnly SNAPSHOT_PROFILE_EXP As String = "Profile"
    Public Shared ReadOnly SNAPSHOT_SNAPMODE As String = "SnapshotMode"

    Public Shared ReadOnly CALLFUNCTION_NAME_EXP As String = "FuncName"
    Public Shared ReadOnly CALLFUNCTION_INPUT_EXP As String = "InputExp"
    Public Shared ReadOnly CALLFUNCTION_RESULT_REF As String = "ResultRef"
    Public Shared ReadOnly CALLFUNCTION_OPTIONS_EXP As String = "Options"

  End Class

  ''' <summary>
  ''' Group names. THEN, ELSE and CASE are bracketed because they are Visual Basic keywords.
  ''' </summary>
  Public Class XMLGroup
    'GROUP comuni
    Public Shared ReadOnly GENERIC As String = "Generic"
    'GROUP VAR
    Public Shared ReadOnly VARSET As String = "VarSet"
    '***GROUP PARAMETER COMMON
    '** ex PARAMETERS
    Public Shared ReadOnly PARAMETER_DEFS As String = "ParameterDefs"
    Public Shared ReadOnly TYPESET As String = "TypeSet"
    Public Shared ReadOnly PROFILESET As String = "ProfileSet"
    'GROUP DECLARATIONS
    Public Shared ReadOnly DECLARATIONS As String = "Declarations"
    Public Shared ReadOnly FUNCTIONSET As String = "FunctionSet"
    'GROUP THEN
    Public Shared ReadOnly [THEN] As String = "Then"
    'GROUP ELSE
    Public Shared ReadOnly [ELSE] As String = "Else"
    'GROUP CASE
    Public Shared ReadOnly [CASE] As String = "Case"
  End Class

  ''' <summary>
  ''' Generic keys: the upper-case ReadOnly fields name data sections, and the Const fields below
  ''' hold mixed-case key names.
  ''' </summary>
  Public Class XMLGeneric
    ' Common
    Public Shared ReadOnly WARNING As String = "WARNING"
    ' ed altruii via via per modularita NEW >> un option page
    Public Shared ReadOnly EXTERNAL_DATA As String = "EXTERNAL_DATA"
    Public Shared ReadOnly BOM_DATA As String = "BOM_DATA"
    Public Shared ReadOnly PROFILES_DATA As String = "PROFILES_DATA"

    Public Shared ReadOnly BOM_PROCESS_CALL As String = "BOM_PROCESS_CALL"

    Public Shared ReadOnly VARS As String = "VARS"

    Public Shared ReadOnly PARAMETERS As String = "PARAMETERS"

    ''' <summary>
    ''' These are Const, so their values are compiled into the code that uses them, unlike the
    ''' ReadOnly fields above.
    ''' </summary>
    Public Const TYPE_RD As String = "TypeRD"
    Public Const IS_EMPTY As String = "IsEmpty"

    Public Const ITEM_LIST_TYPE_NAME As String = "ItemListTypeName"
    Public Const INHERIT_TYPE_NAME As String = "InheritTypeName"
    Public Const HAS_ARRAY_TYPE As String = "HasArrayType"

    ''' <summary>
    ''' The value is all lower case: "pos".
    ''' </summary>
    Public Const LIST_POS As String = "pos"

  End Class
#End Region
#Region "WebForm"
  ''' <summary>
  ''' Tags for web-form initialization data. The element names are upper case, while the _ATTR names
  ''' and the other values are lower case.
  ''' </summary>
  Public Class WebFormInitData
    Public Const ROOT_WEBFORMINITDATA_NODE As String = "WEBFORMINITDATA"
    Public Const FIELD_NODE As String = "FIELD"
    Public Const VALUE_NODE As String = "VALUE"

    Public Const NAME_ATTR As String = "name"
    Public Const INITVALUE_ATTR As String = "initvalue"
    Public Const READONLY_ATTR As String = "readonly"
    ''' <summary>
    ''' IMAGE, PROMPT and TAGS have no _ATTR suffix, but their values are lower case like the _ATTR
    ''' names above.
    ''' </summary>
    Public Const IMAGE As String = "image"
    Public Const PROMPT As String = "prompt"
    Public Const TAGS As String = "tags"
    Public Const TRANSLATE_NODE As String = "TRANSLATE"
    Public Const KEY_ATTR As String = "key"

    Public Const TEMPLATE_CONFIG As String = "config"
    Public Const TEMPLATE_PATH As String = "path"
    Public Const TEMPLATE_FOCUS As String = "focus"
    Public Const TEMPLATE_LANG As String = "lang"


  End Class
#End Region

#Region "Editor2D"
  ''' <summary>
  ''' Holds only the root element name for 2D-editor initialization data.
  ''' </summary>
  Public Class Editor2DInitData
    Public Const ROOT_EDITOR2DINITDATA_NODE As String = "EDITOR2DINITDATA"
  End Class
#End Region
End Namespace
