Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports System.ComponentModel
Imports GardeFen.VisualBasic.Utility

Namespace Global.GardeFen.Configurator.RDAppContext

    ''' <summary>
    ''' Gestisce i risultati di esecuzione di processi, metodi, eccetera 
    ''' </summary>
    Public Class ResultList
        ''' <summary>
        ''' Results keep insertion order. Duplicates are allowed, and each one counts separately in
        ''' Count and in the message lists.
        ''' </summary>
        Private ReadOnly m_resultList As List(Of ResultItem)

        Public Sub New()
            m_resultList = New List(Of ResultItem)
        End Sub
        Public Sub AddResult(ByVal oResultItem As ResultItem)
            m_resultList.Add(oResultItem)
        End Sub
        Public Sub AddResult(ByVal oResultList As ResultList)
            ' Takes the items oResultList holds at call time; items added to it later do not
            ' appear here. Passing Nothing throws at the GetResultList call.
            m_resultList.AddRange(oResultList.GetResultList)
        End Sub
        Public Function GetResultList() As List(Of ResultItem)
            ' Returns the internal list itself, not a copy, so items a caller adds or removes
            ' change this ResultList. GetResultListArray returns a separate array instead.
            Return (m_resultList)
        End Function
        Public Function GetResultListArray() As ResultItem()
            Return (m_resultList.ToArray)
        End Function
        Public Sub ClearList()
            m_resultList.Clear()
        End Sub
        Public Sub RemoveWarnings()
            ' Warnings are gathered first and removed in a second loop, because removing from
            ' m_resultList while For Each walks it would throw InvalidOperationException.
            Dim list = New List(Of ResultItem)
            For Each ri In m_resultList
                If ri.IsWarning Then list.Add(ri)
            Next
            For Each ri In list
                m_resultList.Remove(ri)
            Next
        End Sub

        ''' <summary>
        ''' Counts every entry whatever its code. The overload below counts a single result code.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return (m_resultList.Count)
            End Get
        End Property

        ''' <summary>
        ''' Counts exact WhatIs matches only, so asking for FAIL does not count WRONGARGS,
        ''' UNSUPPORTED or INTERRUPTED_BYUSER entries. An empty list gives 0.
        ''' </summary>
        Public ReadOnly Property Count(typ As GlobalsRD.Enumerate.ResultRD.E_RESULT) As Integer
            Get
                Dim n As Integer = 0
                For Each ri In m_resultList
                    If (ri.WhatIs = typ) Then n += 1
                Next
                Return n
            End Get
        End Property

        Public Function GetMsgList(excludeOkMessage As Boolean) As ArrayList
            ' With excludeOkMessage False every item is kept; with True only items whose IsOk is
            ' False are kept. The list holds the ResultItem objects, not their message strings.
            Dim oArrayList As ArrayList = New ArrayList
            Try
100:            For Each ri As ResultItem In m_resultList
140:                If (ri.IsOk = False Or excludeOkMessage = False) Then
160:                    oArrayList.Add(ri)
                    End If
                Next
200:            Return oArrayList
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
            ' Reached only when the handler call returns instead of throwing; the caller then gets
            ' Nothing rather than an empty list.
            Return Nothing
        End Function
        Public Function GetMsg(delimiter As String, excludeOkMessage As Boolean) As String
            Try
                ' Each kept message gets the delimiter after it, and the last delimiter is cut off
                ' afterwards. Example: messages "a" and "b" with ", " build "a, b, " (6 chars),
                ' and the final Left keeps 6 - 2 = 4 chars, giving "a, b". If no message is kept,
                ' the string stays empty and is returned as is.
                Dim sList As String = ""
100:            For Each ri As ResultItem In m_resultList
140:                If (ri.IsOk = False Or excludeOkMessage = False) Then
160:                    sList += ri.Msg & delimiter
                    End If
                Next
180:            If Len(sList) >= Len(delimiter) Then sList = Strings.Left(sList, Len(sList) - Len(delimiter))
200:            Return sList
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
            ' As in GetMsgList, this gives Nothing only when the handler call returns without
            ' throwing.
            Return Nothing
        End Function

        ''' <summary>
        ''' Stops at the first item whose IsFail is True; an empty list gives False. isNotify and
        ''' isWarning follow the same pattern with their own flag.
        ''' </summary>
        Public Function isFail() As Boolean
            Try
10:
20:             For Each ri In m_resultList
30:                 If (ri.IsFail = True) Then
                        Return (True)
                    End If
                Next
40:             Return (False)
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
        End Function

        Public Function isNotify() As Boolean
            Try
10:
20:             For Each ri In m_resultList
30:                 If (ri.IsNotify = True) Then
                        Return (True)
                    End If
                Next
40:             Return (False)
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
        End Function

        Public Function isWarning() As Boolean
            Try
10:
20:             For Each ri In m_resultList
30:                 If (ri.IsWarning = True) Then
                        Return (True)
                    End If
                Next
40:             Return (False)
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
        End Function

    End Class

End Namespace

Namespace Enumerate.ResultRD

    ''' <summary>
    ''' Codici di errore, warning, notify
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum E_RESULT
        ''' <summary>
        ''' Members after OK take the next number implicitly (NOTIFY = 1 through WRONGARGS = 7).
        ''' Inserting a member in the middle renumbers all that follow, which matters wherever these
        ''' numbers are stored or compared.
        ''' </summary>
        OK = 0
        NOTIFY
        WARNING
        FAIL
        NOTYETIMPLEMENTED
        UNSUPPORTED
        INTERRUPTED_BYUSER
        WRONGARGS
    End Enum

End Namespace

Namespace Enumerate.TypeRD

    ''' <summary>
    ''' Values are explicit, 0 to 22, so a new member needs the next free number. Several
    ''' descriptions differ from the names: COMBO is "WritableCombo", BOOLEAN is "Yes_No" and
    ''' TEXTAREA is "Notes". A lookup by description and a lookup by member name are not
    ''' interchangeable.
    ''' </summary>
    Public Enum E_UIType
        <[Description]("Text")> [TEXT] = 0                         ' "segue casella di testo con dimensione e contenuto libero"
        <[Description]("WritableCombo")> [COMBO] = 1               ' "segue combo box con possibilita' di aggiungere voci"
        <[Description]("Date")> [DATE] = 2                         ' "calendar, segue una casella di testo e varie classi con la data"
        <[Description]("Yes_No")> [BOOLEAN] = 3                    ' "radio button Yes/No"
        <[Description]("BrowseFile")> [BROWSEFILE] = 4             ' "con la casuale per aprire i browser "
        <[Description]("Password")> [PASSWORD] = 5
        <[Description]("Notes")> [TEXTAREA] = 6                    ' "area di testo"
        <[Description]("RadioButtons")> [RADIOBUTTONS] = 7         ' "presentazione come gruppo di radio button"
        <[Description]("HtmlPanel")> [HTMLPANEL] = 8               ' "comodo per approfondimento convenzionale in html"
        <[Description]("BrowseFolder")> [BROWSEFOLDER] = 9         ' "cartella da shell"
        <[Description]("MultiSelect")> [MULTISELECT] = 10          ' "lista con pseudo selezione multipla"
        <[Description]("DropDown")> [DROPDOWN] = 11                ' "presentazione a tendina"
        <[Description]("ExternalZoom")> [EXTERNALZOOM] = 12
        <[Description]("FileUpload")> [FILEUPLOAD] = 13
        <[Description]("CheckBox")> [CHECKBOX] = 14                ' "boolean a selezione"
        <[Description]("EditBoxCombo")> [EDITBOXCOMBO] = 15        ' "combo con valori predefiniti modificabili"
        <[Description]("MultiSelWithImages")> [MULTISELWITHIMAGES] = 16
        <[Description]("MultiSelImagesOnly")> [MULTISELIMAGESONLY] = 17
        <[Description]("RadioBtnWithImages")> [RADIOBTNWITHIMAGES] = 18
        <[Description]("RadioBtnImagesOnly")> [RADIOBTNIMAGESONLY] = 19
        <[Description]("DropDownWithImages")> [DROPDOWNWITHIMAGES] = 20
        <[Description]("SimpleImage")> [SIMPLEIMAGE] = 21          ' "immagine statica"
        <[Description]("SimpleLabel")> [SIMPLELABEL] = 22          ' "label statica"
        ' Other names of the same values, as callers spell them.
        <[Description]("Text")> TextBox = [TEXT]
        <[Description]("Date")> Calendar = [DATE]
        <[Description]("None")> [NONE] = -1
        <[Description]("None")> DEFAULT_UNDEF = [NONE]
    End Enum

    Public Enum E_VariantType

        variant_Default = 1
        variant_Other = 2

    End Enum

    Public Enum E_SUBTYPE
        <[Description]("base")> [BASE] = 0
        <[Description]("structure")> [STRUCTURE]
        <[Description]("list")> [LIST]
        ' Other names of the same values, as callers spell them.
        <[Description]("base")> SUBT_BASE = [BASE]
        <[Description]("base")> BaseType = [BASE]
        <[Description]("structure")> SUBT_STRUCTURE = [STRUCTURE]
        <[Description]("structure")> RECORD = [STRUCTURE]
        <[Description]("list")> SUBT_LIST = [LIST]
        <[Description]("list")> COMPLEX = [LIST]
        <[Description]("base")> atomicType = [BASE]
        <[Description]("base")> BASIC = [BASE]
        <[Description]("base")> Scalar = [BASE]
        <[Description]("base")> _BASE = [BASE]
        <[Description]("base")> BASE_TYPE = [BASE]
        <[Description]("base")> S_SINGLEVALUE = [BASE]
        <[Description]("base")> Type = [BASE]
        <[Description]("structure")> STRUCTURE_TYPE = [STRUCTURE]
        <[Description]("structure")> structureType = [STRUCTURE]
        <[Description]("structure")> STRUCT = [STRUCTURE]
        <[Description]("structure")> _STRUCTURE = [STRUCTURE]
        <[Description]("structure")> S_STRUCTURE = [STRUCTURE]
        <[Description]("list")> E_LIST = [LIST]
        <[Description]("list")> TY_LIST = [LIST]
        <[Description]("list")> _Collection_Type = [LIST]
        <[Description]("list")> LIST_TYPE = [LIST]
        <[Description]("list")> listType = [LIST]
        <[Description]("list")> _LIST = [LIST]
        <[Description]("list")> S_LIST = [LIST]
        <[Description]("list")> TABLE = [LIST]
    End Enum

    ''' <summary>
    ''' type; attributo "base_type" nella descrizione in XML DATA-DESCRIPTOR
    ''' </summary>
    Public Enum E_BASETYPE
        ''' <summary>
        ''' STRING to DATE take 0 to 4. Lists and tables sit in 101-199: each list takes an odd
        ''' number and the table of the same base takes the next even one (LIST_STR 101, TABLE_STR
        ''' 102). 201-299 holds variant kinds, and structural kinds start at 301. The description
        ''' "boolean" belongs to THREESTATE, so a text lookup for "boolean" yields that member.
        ''' </summary>
        <[Description]("string")> [STRING] = 0
        <[Description]("integer")> [INTEGER]
        <[Description]("double")> [DOUBLE]
        <[Description]("boolean")> [THREESTATE]
        <[Description]("date")> [DATE]
        <[Description]("string[]")> LIST_STR = 101                 ' valore 101-199: list, table, matrix
        <[Description]("string[][]")> TABLE_STR = 102
        <[Description]("double[]")> LIST_DBL = 103
        <[Description]("double[][]")> TABLE_DBL = 104
        <[Description]("integer[]")> LIST_INT = 105
        <[Description]("integer[][]")> TABLE_INT = 106
        <[Description]("date[]")> LIST_DATE = 107
        <[Description]("date[][]")> TABLE_DATE = 108
        <[Description]("boolean[]")> LIST_BOOL = 109
        <[Description]("boolean[][]")> TABLE_BOOL = 110
        <[Description]("variant")> [VARIANT] = 201                 ' valore 201-299: variant
        <[Description]("runtime")> RUNTIME = 202
        <[Description]("structure")> [STRUCTURE] = 301
        <[Description]("list")> LIST = 302
        <[Description]("fmtypename")> FMTYPENAME = 303
        <[Description]("void")> T_VOID = -1
        ' Other names of the same values, as callers spell them.
        <[Description]("string")> T_STRING = [STRING]
        <[Description]("string")> EString = [STRING]
        <[Description]("string")> UnicodeString = [STRING]
        <[Description]("integer")> T_INTEGER = [INTEGER]
        <[Description]("integer")> EInteger = [INTEGER]
        <[Description]("integer")> SignedInteger = [INTEGER]
        <[Description]("double")> T_DOUBLE = [DOUBLE]
        <[Description]("double")> EDouble = [DOUBLE]
        <[Description]("double")> Float = [DOUBLE]
        <[Description]("boolean")> T_BOOLEAN = [THREESTATE]
        <[Description]("boolean")> EBoolean = [THREESTATE]
        <[Description]("boolean")> [Boolean] = [THREESTATE]
        <[Description]("date")> T_DATE = [DATE]
        <[Description]("date")> EDate = [DATE]
        <[Description]("variant")> T_VARIANT = [VARIANT]
        <[Description]("variant")> EVariant = [VARIANT]
        <[Description]("variant")> FMValue = [VARIANT]
        <[Description]("structure")> EStructure = [STRUCTURE]
        <[Description]("list")> EList = LIST
        <[Description]("string[]")> StringList = LIST_STR
        <[Description]("string[][]")> StringMatrix2D = TABLE_STR
        <[Description]("double[]")> DoubleList = LIST_DBL
        <[Description]("double[][]")> DoubleMatrix2D = TABLE_DBL
        <[Description]("integer[]")> IntegerList = LIST_INT
        <[Description]("integer[][]")> IntegerMatrix2D = TABLE_INT
        <[Description]("date[]")> DateList = LIST_DATE
        <[Description]("date[][]")> DateMatrix2D = TABLE_DATE
        <[Description]("boolean[]")> BooleanList = LIST_BOOL
        <[Description]("boolean[][]")> BooleanMatrix2D = TABLE_BOOL
        <[Description]("runtime")> FMRuntimeEnv = RUNTIME
        <[Description]("fmtypename")> RDType = FMTYPENAME
        <[Description]("string")> _String_Type = [STRING]
        <[Description]("string")> T_STR = [STRING]
        <[Description]("string")> E_STRING = [STRING]
        <[Description]("string")> tString = [STRING]
        <[Description]("string")> bString = [STRING]
        <[Description]("string")> TEXT = [STRING]
        <[Description]("string")> STR = [STRING]
        <[Description]("string")> String_ = [STRING]
        <[Description]("integer")> T_INTE = [INTEGER]
        <[Description]("integer")> E_NUM = [INTEGER]
        <[Description]("integer")> _Number_Type = [INTEGER]
        <[Description]("double")> T_DOUB = [DOUBLE]
        <[Description]("double")> NUMBER = [DOUBLE]
        <[Description]("double")> REAL = [DOUBLE]
        <[Description]("boolean")> T_BOOL = [THREESTATE]
        <[Description]("boolean")> _Bool_Type = [THREESTATE]
        <[Description]("boolean")> bThreeState = [THREESTATE]
        <[Description]("string[]")> T_STR_A = LIST_STR
        <[Description]("string[][]")> T_STR_A_A = TABLE_STR
        <[Description]("double[]")> T_DOUB_A = LIST_DBL
        <[Description]("double[][]")> T_DOUB_A_A = TABLE_DBL
        <[Description]("integer[]")> T_INTE_A = LIST_INT
        <[Description]("integer[][]")> T_INTE_A_A = TABLE_INT
        <[Description]("date[]")> T_DATE_A = LIST_DATE
        <[Description]("boolean[]")> T_BOOL_A = LIST_BOOL
        <[Description]("variant")> E_VARIANT = [VARIANT]
        <[Description]("variant")> _RDFMValue_Type = [VARIANT]
        <[Description]("variant")> T_RUNV = [VARIANT]
        <[Description]("variant")> T_DATT = [VARIANT]
        <[Description]("variant")> UNDEF = [VARIANT]
        <[Description]("runtime")> _RDFMRuntimeEnv_Type = RUNTIME
        <[Description]("list")> _RDFMCollection_Type = LIST
        <[Description]("list")> _List_Type = LIST
        <[Description]("fmtypename")> _RDFMTypedValue_Type = FMTYPENAME
        <[Description]("fmtypename")> T_USER = FMTYPENAME
        <[Description]("fmtypename")> E_CLASS = FMTYPENAME
        <[Description]("fmtypename")> ObjectModelElement = FMTYPENAME
    End Enum

End Namespace

Namespace Enumerate.Player

    Public Enum E_PLAYER_TYPE
        LIGHT_PLAYER
        STANDARD_PLAYER
        STANDARD_EDITOR
    End Enum
    Public Enum E_REQUEST_METHOD
        PROCESS_FILE_NAME
        PROCESS_IN_MEMORY
    End Enum

    Public Enum E_PLAYER_APP_TYPE
        WINDOWS
        CONSOLE
    End Enum

    ''' <summary>
    ''' Modalita' operativa del player
    ''' </summary>
    ''' <remarks>
    '''   - interactive, viene caricato il requestfile del processo e i valori vengono poi inseriti volta per volta
    '''   - interactive with datafile, viene caricato il requestfile del processo da Datapath e caricati anche tutti i valori gia' attribuiti
    '''   - silent with datafile, viene caricato il requestfile del processo da Datapath e caricati anche tutti i valori gia' attribuiti
    '''        e il processo inizia ad andare e si ferma solo in caso di errore oppure richiesta di input 
    ''' </remarks>
    Public Enum E_PLAYER_MODE
        ''' <summary>
        ''' INTERACTIVE is 0 and so is the value of an unassigned variable of this type.
        ''' </summary>
        INTERACTIVE
        INTERACTIVE_WITH_DATAFILE
        SILENT_WITH_DATAFILE
    End Enum

    ''' <summary>
    ''' Camandi per controllo esecuzione
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum E_PLAYER_CMD
        ''' <summary>
        ''' NONE is 0, so an unassigned command reads as NONE. AppStartCommand.NONE follows the same
        ''' rule.
        ''' </summary>
        NONE
        PLAY
        PAUSE
        ''' <summary>
        ''' Step and Stop are Visual Basic keywords, so these members need brackets in the
        ''' declaration.
        ''' </summary>
        [STEP]
        [STOP]
        SKIP
        STEP_GROUP
    End Enum

    Public Enum E_EXEC_STATUS
        <Description("")> UNKNOWN
        <Description("RUNNING")> RUNNING
        <Description("PAUSED")> PAUSED
        <Description("TERMINATED")> TERMINATED
    End Enum

End Namespace

Namespace Enumerate.Input

    Public Enum E_INPUT_LAYOUT
        SINGLE_ROW_WITHOUT_IMAGE       ' default
        TWO_ROWS_WITH_IMAGE
    End Enum

End Namespace

Namespace Enumerate.Log

    ''' <summary>
    ''' Warning to write in bookmark
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum E_WARNING_TYPE
        ''' <summary>
        ''' The numbering differs from E_RESULT: NOTIFY is 0 here but 1 there, and FAIL is 2 here
        ''' but 3 there, so converting between the two through the integer value gives the wrong
        ''' member. The descriptions are short tags, not the member names.
        ''' </summary>
        <[Description]("INFO")> NOTIFY
        <[Description]("WARN")> WARNING
        <[Description]("FAIL")> FAIL
        <[Description]("OK")> SUCCESS
        <[Description]("PAR")> PARAMETER
        <[Description]("WINF")> WARNINFO
    End Enum

    ''' <summary>
    ''' Values rise from AUTOMATIC = 0 to ALWAYS = 4 in declaration order. Reordering the members
    ''' changes their numbers.
    ''' </summary>
    Public Enum E_VERBOSE_LEVEL
        AUTOMATIC
        LOW
        MEDIUM
        HIGH
        ALWAYS
    End Enum

End Namespace

Namespace Enumerate.Web

    ''' <summary>
    ''' Used to optimize stringbuilder buffer to send to browser
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum E_TAGTYPE
        START_CODE
        END_CODE
        NO_ACTION
        END_PROCESS
        NO_PROCESS_RESPONSE
        ACTION_ERROR
        STANDARD_ACTION
        CONTINUE_ACTION
        AJAX_DATA
        REDIRECT_URL
        REDIRECT_FILE
        REDIRECT_HTML
        JSCODE_INJECT
        NO_RENDERING
    End Enum

End Namespace

Namespace Enumerate

    Public Enum E_RAS_MODE
        <[Description]("None")> NONE
        <[Description]("ApplicationPlayer")> APPSERVER
        <[Description]("RasService")> RASSERVICE
    End Enum

    Public Enum E_VIEWCTL_TYPE

        SMARTPROPERTYGRID = 2
        DUMMY = 3

    End Enum

    Public Enum E_LIBRARY_BINDING_TYPE
        <[Description]("unknown")> UNKNOWN = 0
        <[Description]("DOTNET")> DOTNET = 1
    End Enum

    Public Enum E_PNODE_TYPE
        <[Description]("unknown")> UNKNOWN = 0
        <[Description]("field_variant")> FIELD_VARIANT = 1
        <[Description]("value_exp")> FIELD_VARIANT_VALUE_EXP = 2
        <[Description]("boolean_exp")> FIELD_VARIANT_BOOLEAN_EXP = 3
        <[Description]("base_field")> BASE_FIELD = 4
        <[Description]("profile")> PROFILE = 5
        ' Other names of the same values, as callers spell them.
        <[Description]("field_variant")> VARIANT_FIELD = FIELD_VARIANT
        <[Description]("profile")> VARIANT_RELATED = PROFILE
    End Enum

    Public Enum E_INSERT_POS
        NONE = 0
        CHILD = 1             ' inserisce l'elemento attuale suo figlio
        SIBLING_AFTER = 2       ' inserisce l'elemento attuale come fratello dopo l'elemento passato
        SIBLING_BEFORE = 3     ' inserisce l'elemento attuale come fratello prima  l'elemento passato
        CHILD_FIRST = 4
    End Enum

    Public Enum E_CONDITION_OPER
        <[Description]("")> [AND] = 0
        <[Description]("OR")> [OR] = 1
    End Enum

    ''' <summary>
    ''' Threading model of engineering library
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum E_LIBRARY_THREADING_TYPE
        ''' <summary>
        ''' Multithreaded Apartment (MTA) (Free threaded)
        ''' </summary>
        ''' <remarks></remarks>
        <[Description]("MTA")> MTA
        ''' <summary>
        ''' Single threaded Apartment
        ''' </summary>
        ''' <remarks></remarks>
        <[Description]("STA")> STA
        ''' <summary>
        ''' Same as calling aap 
        ''' </summary>
        ''' <remarks></remarks>
        <[Description]("APP")> APP
    End Enum

    Public Enum E_UM
        <[Description]("none")> NONE = 0
        <[Description]("number")> SCALAR
        <[Description]("m")> METER
        <[Description]("cm")> CENTIMETER
        <[Description]("mm")> MILLIMETER
        <[Description]("in")> INCH
        <[Description]("ft")> FOOT
        <[Description]("rad")> ANGLE_RAD
        <[Description]("°")> ANGLE_GRAD
    End Enum

    Public Enum E_DESIGNER_UI_STATES
        PROCESS_MODIFIED = 3
        EDITING = 4
    End Enum

    ''' <summary>
    ''' contenitore , parameter, profiles, init, else, then, variabile
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum E_GRP_GRPTYPE

        <[Description]("Generic")> [GRP_GENERIC] = 0
        <[Description]("VarSet")> [GRP_VARSET]
        <[Description]("Type")> [GRP_TYPE]
    End Enum

    Public Enum E_PAR_DEF_DIR
        <[Description]("unknown")> UNKNOWN = 0
        <[Description]("IN")> [IN] = 1
        <[Description]("IN_OUT")> IN_OUT = 2
        <[Description]("OUT")> OUT = 3
        ' Other names of the same values, as callers spell them.
        <[Description]("IN")> DIR_IN = [IN]
        <[Description]("IN_OUT")> DIR_IN_OUT = IN_OUT
        <[Description]("OUT")> DIR_OUT = OUT
    End Enum

    Public Enum E_EXP_TYPE
        <[Description]("$C$")> [EXP_COSTANT] = 0
        <[Description]("$V$")> [EXP_VAR_REFERENCE]                                      ' notazione prevedibile: $V$TypeName.VarName
        <[Description]("$=$")> [EXP_EXPRESSION]
        <[Description]("$CT$")> [EXP_COSTANT_TAG]
        <[Description]("$=T$")> [EXP_EXPRESSION_TAG]
        ' Editor modes (EditorContext.ExpMode), not kinds of expression.
        ALL_TYPES_DISABLED = 100
        ONLY_CONDITIONS_ENABLED = 101
        ' Other names of the same values, as callers spell them.
        <[Description]("$C$")> Constant = [EXP_COSTANT]
        <[Description]("$=$")> Expression = [EXP_EXPRESSION]
        <[Description]("$V$")> VarRef = [EXP_VAR_REFERENCE]
        <[Description]("$CT$")> TConstant = [EXP_COSTANT_TAG]
        <[Description]("$=T$")> TExpression = [EXP_EXPRESSION_TAG]
        <[Description]("$=$")> GENERIC_EXP = [EXP_EXPRESSION]
        <[Description]("$=$")> EXP_COMMON = [EXP_EXPRESSION]
        <[Description]("$V$")> LVALUE_EXP = [EXP_VAR_REFERENCE]
        <[Description]("$V$")> EXTERN_OBJ = [EXP_VAR_REFERENCE]
        <[Description]("$C$")> [NOTHING] = [EXP_COSTANT]
        <[Description]("$V$")> PROP_NAME = [EXP_VAR_REFERENCE]
        <[Description]("$V$")> EXP_VAR = [EXP_VAR_REFERENCE]
        <[Description]("$V$")> Variable = [EXP_VAR_REFERENCE]
        <[Description]("$V$")> Field = [EXP_VAR_REFERENCE]
        <[Description]("$V$")> SystemVariable = [EXP_VAR_REFERENCE]
        <[Description]("$V$")> VAL_EXP = [EXP_VAR_REFERENCE]
        <[Description]("$=$")> ValueExpression = [EXP_EXPRESSION]
        <[Description]("$=$")> BOOL_EXP = [EXP_EXPRESSION]
        <[Description]("$C$")> [CONST] = [EXP_COSTANT]
        <[Description]("$=$")> ExpressionOnly = [EXP_EXPRESSION]
        <[Description]("$C$")> ConstantOnly = [EXP_COSTANT]
    End Enum

    Public Enum E_EXP_CONSTTYPE
        <[Description]("Generic")> [GENERIC] = 0                    ' qualsiasi testo
        <[Description]("FileName")> [BROWSEFILE]                   ' supporto per utilizzo in raltivi
        <[Description]("Date")> [CALENDAR]                             ' prevedibile: {data} rappresentata come {YYYY.MM.DD-HH.MM.SS.ZZZ}
        <[Description]("Boolean")> [YESNO]                             ' boolean, in stato [TRUE, FALSE, UNDEFINED]
        <[Description]("FolderName")> [BROWSEFOLDER]
        <[Description]("Color")> [COLOR]
        <[Description]("UM")> [UM]                              ' brevedibile: {um1:um2:factor}, definizione di coversione di unita di misura,
        '                                          e sue classi di applicazione
        <[Description]("Profiles")> [PROFILELIST]            ' brevedibile: lista di profili della base dati applicativa
        <[Description]("Printers")> [PRINTERLIST]            ' lista di name delle stampanti installate sul sistema operativo
        <[Description]("HtmlTemplates")> [HTMLTEMPLATES]          ' lista di name degli html template caricati in app server
        <[Description]("Typenames")> [TYPENAMES]
        <[Description]("Funcnames")> [FUNCNAMES]              ' caricata da custom code
        <[Description]("MUIStyles")> [MUISTYLES]              ' lista stili per user interface
    End Enum

    Public Enum E_BOM_NODE_TYPE
        <[Description]("none")> NONE = 0
        <[Description]("material")> MATERIAL                     ' BOM materiale
        <[Description]("group")> GROUP                        ' BOM gruppo
        <[Description]("header")> HEADER                       ' header
        <[Description]("subprocess")> SUBPROCESS                  ' fase concatenata
        <[Description]("materialadd")> MATERIALADD
        ' Other names of the same values, as callers spell them.
        <[Description]("header")> BOM_NODE_ROOT = HEADER
    End Enum

    Public Enum E_TRACEMODE
        <[Description]("TRACE_AND_EXECUTE")> TRACE_AND_EXECUTE = 0                      '  0 --- Trace + esecuzione
        <[Description]("TRACE_RECORD_ONLY")> TRACE_RECORD_ONLY                       ' tracing only
        <[Description]("TRACE_SUPPRESSION")> TRACE_SUPPRESSION
    End Enum

    Public Enum CopyDataType As Integer
        ELEMENT_XML_TEXT
    End Enum

    Public Enum E_ICON_BINDING_TYPE
        <[Description]("unknown")> UNKNOWN = 0
        <[Description]("file")> FILE = 1
        <[Description]("incorporated")> INCORPORATED = 2
        <[Description]("resource")> RESOURCE = 3
        ' Other names of the same values, as callers spell them.
        <[Description]("resource")> eIbtBuiltinFENLEZO = RESOURCE
    End Enum

    Public Enum E_THREESTATE_VALUE

        ''' <summary>
        ''' TRUE is 0 and FALSE is 1, the reverse of the usual numeric convention, so CBool on the
        ''' integer value turns TRUE into False. Compare against the members instead.
        ''' </summary>
        <[Description]("True")> [TRUE] = 0
        <[Description]("False")> [FALSE] = 1
        <[Description]("Null")> [NULL] = 2

        ' Other names of the same values, as callers spell them.
        <[Description]("True")> TS_TRUE = [TRUE]
        <[Description]("False")> TS_FALSE = [FALSE]
        <[Description]("Null")> TS_UNDEF = [NULL]
        <[Description]("Null")> undefined = [NULL]
        <[Description]("Null")> TVA = [NULL]
    End Enum

    ''' <summary>
    ''' After INTERUPTED = 2 the rest number on implicitly: EXIT_PROCESS 3, EXIT_GROUP 4, on up to
    ''' ABORT_PROCESS 8. FAILED is 0, so an unassigned variable of this type reads as FAILED.
    ''' </summary>
    Public Enum E_EXEC_RET
        <[Description]("Fail")> FAILED = 0
        <[Description]("Success")> SUCCEDED = 1
        <[Description]("UserInterruption")> INTERUPTED = 2
        <[Description]("ExitProcess")> EXIT_PROCESS
        <[Description]("ExitGroup")> EXIT_GROUP
        <[Description]("ExitIteration")> EXIT_ITERATION
        <[Description]("ExitLoop")> EXIT_LOOP
        <[Description]("ExitFunction")> EXIT_FUNCTION
        <[Description]("AbortProcess")> ABORT_PROCESS
    End Enum

    Public Enum E_DB_TYPE
        NONE = 0
        ACCESS = 1
        SQLSERVER = 2
        ORACLE = 3
    End Enum

    Public Enum E_APP_TYPE
        RDDESIGNER = 0
        RDPLAYER = 1
        RDAPPSERVER = 2
        RDWORKFLOW = 3
        RDXPRESS = 4
        RDRASSERVICE = 5
        RDFUSION = 6
        RDKIOSK = 7
        RDSMARTACTION = 8
        RDRESTAPI = 9
    End Enum

    Public Enum E_ELEMENT_IMGSTATE
        NORMAL = 0
        DISABLED = 1
        BREAKPOINTED = 2
        LOCKED = 3
        LINKED = 4
        SUPPRESS = DISABLED
        BREAKPOINT = BREAKPOINTED
        LINK = LINKED
    End Enum

    ''' <summary>
    ''' Numbers are explicit and not contiguous: 2 and 34 are unused, and 47 to 99 are skipped
    ''' before REMARKS = 100. A new member must take a number no other member holds.
    ''' </summary>
    Public Enum E_ELEMENT_TYPE
        ELEMENT_TYPE_UNKNOWN = 0
        ELEMENT_TYPE_ACT = 1
        ELEMENT_TYPE_ACT_INPUT = 3
        ELEMENT_TYPE_ACT_LINKCOMPLEXINPUT = 4
        ELEMENT_TYPE_ACTION = 5
        ELEMENT_TYPE_ACTION_CALL = 6
        ELEMENT_TYPE_BOMHEADER = 7
        ELEMENT_TYPE_BOMLINK = 8
        ELEMENT_TYPE_CHOICE = 9
        ELEMENT_TYPE_EXP = 10
        ELEMENT_TYPE_GROUP = 11
        ELEMENT_TYPE_GROUP_DECLARATIONS = 12
        ELEMENT_TYPE_GROUP_ELSE = 13
        ELEMENT_TYPE_GROUP_GENERIC = 14
        ELEMENT_TYPE_GROUP_PARAMETER_DEFS = 15
        ELEMENT_TYPE_GROUP_PROFILES = 16
        ELEMENT_TYPE_GROUP_THEN = 17
        ELEMENT_TYPE_GROUP_TYPESET = 18
        ELEMENT_TYPE_GROUP_VARSET = 19
        ELEMENT_TYPE_IFTHENELSE = 20
        ELEMENT_TYPE_NODE = 21
        ELEMENT_TYPE_PAR = 22
        ELEMENT_TYPE_PAR_DEF = 23
        ELEMENT_TYPE_PROCESS = 24
        ELEMENT_TYPE_PROCESS_CALL = 25
        ELEMENT_TYPE_PROCESSPROPERTY = 26
        ELEMENT_TYPE_PROFILE = 27
        ELEMENT_TYPE_RELPROFILE = 28
        ELEMENT_TYPE_SET = 29
        ELEMENT_TYPE_SNAPSHOT = 30
        ELEMENT_TYPE_TYPE = 31
        ELEMENT_TYPE_TYPEFIELD = 32
        ELEMENT_TYPE_TYPEVALUES = 33
        ELEMENT_TYPE_VALUECONDITION = 35
        ELEMENT_TYPE_VAR = 36
        ELEMENT_TYPE_VAR_CONDITION = 37
        ELEMENT_TYPE_WHILELOOP = 38
        ELEMENT_TYPE_WRONGELEMENT = 39
        ELEMENT_TYPE_LIST_ADD = 40
        ELEMENT_TYPE_LIST_REMOVE = 41
        ELEMENT_TYPE_EXIT_PROCESS = 42
        ELEMENT_TYPE_FOREACHLOOP = 43
        ELEMENT_TYPE_BOMADD = 44
        ELEMENT_TYPE_SELECTCASE = 45
        ELEMENT_TYPE_GROUP_CASE = 46
        ELEMENT_TYPE_REMARKS = 100
        ELEMENT_TYPE_BOMUPDATE = 101
        ELEMENT_TYPE_GROUP_FUNCTIONSET = 102
        ELEMENT_TYPE_FUNCTION = 103
        ELEMENT_TYPE_CALLFUNCTION = 104
        ELEMENT_TYPE_SETSTRUCT = 105
        ELEMENT_TYPE_EXECONVALUES = 106
    End Enum

    Public Enum E_EXTENSION_GROUP
        <[Description]("RDENGINEERING")> RDENGINEERING = 0
        <[Description]("CUSTOM")> CUSTOM = 1
        <[Description]("BUILTIN")> BUILTIN = 2
        ' Other names of the same values, as callers spell them.
        <[Description]("RDENGINEERING")> eEgFENLEZO = RDENGINEERING
        <[Description]("CUSTOM")> eEgCustom = CUSTOM
        <[Description]("BUILTIN")> eEgBuiltin = BUILTIN
    End Enum

    Public Enum E_INPUT_VALIDATION
        <[Description]("none")> NONE = 0
        <[Description]("list")> LIST = 1
        <[Description]("range")> RANGE = 2
        <[Description]("expression")> EXPR = 3
        ' Other names of the same values, as callers spell them.
        <[Description]("expression")> USER_DEF = EXPR
    End Enum

End Namespace

Namespace Enumerate.ImportExport

    ''' <summary>
    ''' Values run 0 to 12 in declaration order. A member inserted before the end shifts every later
    ''' value.
    ''' </summary>
    Public Enum E_SNAPSHOT_MODE
        <[Description]("EXPORT VARS to XML")> [EXPORT_TO_XML] = 0
        <[Description]("IMPORT VARS from XML")> [IMPORT_FROM_XML]
        <[Description]("CLEAR VARS BY FILTER")> [CLEAR]
        <[Description]("EXPORT VARS to Compressed XML")> [EXPORT_TO_COMPRESSED_XML]
        <[Description]("IMPORT VARS from Compressed XML")> [IMPORT_FROM_COMPRESSED_XML]
        <[Description]("EXPORT VARS to FILE")> [EXPORT_TO_FILE]
        <[Description]("IMPORT VARS from FILE")> [IMPORT_FROM_FILE]
        <[Description]("EXPORT VARS to Compressed FILE")> [EXPORT_TO_COMPRESSED_FILE]
        <[Description]("IMPORT VARS from Compressed FILE")> [IMPORT_FROM_COMPRESSED_FILE]
        <[Description]("EXPORT PROFILE to XML")> EXPORT_PROFILE_TO_XML
        <[Description]("IMPORT PROFILE from XML")> IMPORT_PROFILE_FROM_XML
        <[Description]("EXPORT DYNAMIC FIELDS to XML")> EXPORT_DYNAFIELDS_TO_XML
        <[Description]("IMPORT DYNAMIC FIELDS from XML")> IMPORT_DYNAFIELDS_FROM_XML
    End Enum

End Namespace

Namespace AppRD

    Public Enum AppStartCommand As Integer
        NONE
        EXECUTE
        DEBUG
    End Enum

End Namespace
