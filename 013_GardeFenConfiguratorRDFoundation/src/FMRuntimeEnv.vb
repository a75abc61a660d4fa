' Provides the runtime environment for script execution. Three FMRuntimeStack instances hold
' separate data. One holds user variables, one holds the context values (me, parent, root, bom,
' param, index) keyed by tag constants, and one holds the BOM parent code. EnterScope and
' LeaveScope push and pop a scope on all three together, so lookups see the innermost visible
' value. The current process settings are plain fields that can be set together by
' InitializeEnvironment or one at a time. Evaluation, rule calls, the semantic environment, the
' user agent and external functions are not computed here. Each of those methods raises an event
' whose ByRef arguments carry the handler's answer back to the caller.
Imports System.ComponentModel
Imports System.Runtime.InteropServices


' ******************************************************************************************
' * Classe FMRuntimeEnv
' * ---------------------------------------------------------------------------------------
' * <changelog>
' * <change date="12/04/2011">
' * This class contains the variable stack
' * </change>
' * <change date="13/04/2011">
' * Introdotti current_process
' * </change>
' * </changelog>
' *
''' <summary>
''' Holds three scoped stacks that EnterScope and LeaveScope move together, plus the current process
''' settings. Its events let the host answer evaluation, rule, function, semantic-environment and
''' user-agent requests.
''' </summary>
Public Class FMRuntimeEnv

    ''' <summary>
    ''' Keys on m_MeParentRootBomStack. Each tag keeps a different kind of context value apart from
    ''' the others within the same scoped stack.
    ''' </summary>
    Private Const ME_TAG = "me_tag"
    Private Const PARENT_TAG = "parent_tag"
    Private Const ROOT_TAG = "root_tag"
    Private Const BOM_TAG = "bom_tag"
    Private Const PARAM_TAG = "param_tag"
    Private Const INDEX_TAG = "index_tag"
    ''' <summary>
    ''' Context values live on their own stack rather than in m_VarStack. GetVar therefore checks
    ''' user variables first and only falls back to these entries.
    ''' </summary>
    Private ReadOnly m_MeParentRootBomStack As FMRuntimeStack
    ''' <summary>
    ''' Not ReadOnly because CopyRuntimeVarStackFrom replaces it with the stack of another
    ''' environment.
    ''' </summary>
    Private m_VarStack As FMRuntimeStack
    ''' <summary>
    ''' Holds entries under the single key BOM_CURRENT_PARENT_CODE. Because it is scoped like the
    ''' other stacks, each scope can see its own parent code.
    ''' </summary>
    Private ReadOnly m_BOMCurrentParentCode As FMRuntimeStack
    'Current Process environment
    Private m_CurrentProcessPath As String
    Private m_CurrentProcessName As String
    Private m_CurrentProcessFile As String
    Private m_CurrentProcessIsSub As Boolean
    Private m_CurrentProcessIsDebug As Boolean
    Private m_CurrentProcessIsRas As Boolean
    Private m_CurrentProcessIsSystem As Boolean
    Private m_CurrentProcessContextId As String
    Private m_CurrentProcessLogFile As String
    Private m_CurrentProcessWebPlayerUrl As String
    'Event oggetto FMVirtualMachine
    Public Event EvalRequest(ByVal script As String, ByVal DirectMode As Boolean, ByRef OutFMValue As FMValue, ByRef OutErrors As String)
    Public Event SemanticEnvRequest(ByRef SemEnv As FMSemanticEnv)
    Public Event UserAgentRequest(ByRef UserAgent As String)
    Public Event RuleRequest(ByVal func As String, ByVal InFMValue As FMValue, ByRef OutFMValue As FMValue, ByVal Options As String, ByRef OutErrors As String)
    Public Event RuleUpdated(ByVal rule As String, ByVal RuleFMValue As FMValue)
    Public Event FuncRequest(ByVal func As String, Args As Object(), ByRef result As Object)


    ''' <summary>
    ''' Sets nine of the ten process settings through their setters. The web player URL is not
    ''' touched here and keeps its previous value.
    ''' </summary>
    Public Sub InitializeEnvironment(procPath As String, procName As String, procFile As String, procIsSub As Boolean, procIsDebug As Boolean, procIsRas As Boolean, procIsSystem As Boolean, procContextId As String, procLogFile As String)
        SetCurrentProcPath(procPath)
        SetCurrentProcName(procName)
        SetCurrentProcFile(procFile)
        SetCurrentProcIsSub(procIsSub)
        SetCurrentProcIsDebug(procIsDebug)
        SetCurrentProcIsRas(procIsRas)
        SetCurrentProcIsSystem(procIsSystem)
        SetCurrentProcContextId(procContextId)
        SetCurrentProcLogFile(procLogFile)
    End Sub

    ''' <summary>
    ''' The only key ever used on m_BOMCurrentParentCode.
    ''' </summary>
    Private Const BOM_CURRENT_PARENT_CODE As String = "BOM_HEADER_CURRENT_PARENT_CODE"
    Public Sub AddBOMCurrentParentCode(ByVal code As String)
        Try
100:        m_BOMCurrentParentCode.Add(BOM_CURRENT_PARENT_CODE, code)
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the code visible in the current scope. The final empty string is reached only after
    ''' an exception has been passed to ErrHandlerRaise and that call returned.
    ''' </summary>
    Public Function GetBOMCurrentParentCode() As String
        Try
            Return DirectCast(m_BOMCurrentParentCode.Get(BOM_CURRENT_PARENT_CODE), String)
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Stores the value under sVarName in m_VarStack through the stack's Add. Duplicate names are
    ''' resolved by FMRuntimeStack.
    ''' </summary>
    Public Sub AddVar(ByVal sVarName As String, ByVal oValue As FMValue)
        Try

100:        m_VarStack.Add(sVarName, oValue)
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Sub


    ''' <summary>
    ''' Same as the two-argument overload, but forwards ReplaceLast so the stack can overwrite the
    ''' last entry for the name instead of adding a new one.
    ''' </summary>
    Public Sub AddVar(ByVal sVarName As String,
                     ByVal oValue As FMValue,
                     ByVal ReplaceLast As Boolean
                     )
        Try

100:        m_VarStack.Add(sVarName, oValue, ReplaceLast)
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to the stack's global-scope add, so the variable is not tied to the current scope.
    ''' </summary>
    Public Sub AddVarWithGlobalScope(ByVal sVarName As String, ByVal oValue As FMValue)
        Try
100:        m_VarStack.AddWithGlobalScope(sVarName, oValue)
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' User variables take precedence: a user variable named "Me" hides the context Me value. Only
    ''' when the stack returns Nothing are the four reserved names routed to the context stack.
    ''' </summary>
    Public Function GetVar(ByVal sVarName As String) As FMValue
        Try
            ' Return Nothing se la variabile non e' presente
            ' Ritorniamo i mE/Root/Param 
            ' solo nel caso non ci siano varaibili definite dall'utente nella scostack
            ' (previa sostituzione da parte del programmatore del mE/Param/Root con la Me/P

            Dim oLastOccurence As Object = m_VarStack.Get(sVarName)
5:          If oLastOccurence Is Nothing Then
                ' The match ignores case, so "me", "Me" and "ME" all reach GetMeVar. Parent and
                ' index values are not reachable through this path and return Nothing unless a
                ' user variable has that name.
                Select Case sVarName.ToUpperInvariant
                    Case "ME" : Return GetMeVar()
                    Case "ROOT" : Return GetRootVar()
                    Case "PARAM" : Return GetParamVar()
                    Case "BOM" : Return GetBomVar()
                    Case Else : Return Nothing
                End Select
            Else
10:             Dim oFMValue As FMValue = oLastOccurence

                ' The Object from the stack is converted implicitly. A value that is not an
                ' FMValue raises an exception that the Catch passes to ErrHandlerRaise.
                Return oFMValue
            End If

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        ' Reached only after a handled exception, because both branches above return.
        Return Nothing
    End Function

    ''' <summary>
    ''' If an exception is handled, the function ends without a Return and yields the Boolean
    ''' default, False.
    ''' </summary>
    Public Function ContainsVar(varName As String) As Boolean
        Try
100:        Return m_VarStack.ContainsKey(varName)
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Function

    ''' <summary>
    ''' Returns whatever the stack reports as unique keys across the scopes, so a name redefined in
    ''' an inner scope is expected to appear once.
    ''' </summary>
    <Description("Ritorna l'arrayList contenente l'elenco dei nomi univoci delle variabili")> _
    Public Function GetInScopeVarNames() As String()
        Try
            Return m_VarStack.AllUniqueScopeKeys

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    ' Restituice tutti i FMValue al momento memorizzati nello stack delle variabili aperte
    ' Il parametro TypeName puo' contererre wildchard tipo DATA* o solo gli FMValue di quel tipo
    ' es. DATA
    Public Function GetAllFMValues(ByVal TypeName As String) As FMValue()

        ' Results are collected untyped and converted to an FMValue array only at the end.
        Dim ArrFMValues As New ArrayList
        ' An empty filter becomes "*", which the Like operator matches against every type name.
        If TypeName = "" Then TypeName = "*"

        Dim oFMValue As FMValue

        ' Cerchiamo in tutti gli scope
        For Each oValues As Object In m_VarStack.AllValues
            ' Empty slots in the stack are skipped so that the TypeName checks below are not
            ' called on Nothing.
            If oValues Is Nothing Then Continue For
            oFMValue = oValues

            ' Controllo se lo stesso oggetto FMValue e' di quel tipo (o compatibile)
            If oFMValue.TypeName Like TypeName Then
                ' A matching value is added even if it is also a structure or list, so its nested
                ' items may follow it in the result.
                ArrFMValues.Add(oFMValue)
            End If

            ' Controllo se oFMValue contiene elm. strutturati o lista dello stesso tipo(o compatibile)

            ' Se e' strutturato controllo se contiene campi di quel tipo(o compatibili)
            If oFMValue.IsStructureType Then

                ' Only direct fields are examined; fields of nested structures are not searched
                ' further. For example, with filter "DATA*", a structure of type DATA_A holding a
                ' field of type DATA_B contributes both.
                For Each oItem As FMValue In oFMValue.Structure.AllFieldValues()
                    If oItem.TypeName Like TypeName Then
                        ArrFMValues.Add(oItem)
                    End If
                Next

            End If

            'Se oFMValue e' una lista, controllo se contiene oggetti di quel tipo (o compatibili
            If oFMValue.IsListType Then

                ' The test is on the list's declared item type, not on each item. When it matches,
                ' every item is added without checking its own TypeName.
                If oFMValue.List.ItemListTypeName Like TypeName Then
                    For Each listItem In oFMValue.List.AllValues()
                        ArrFMValues.Add(listItem)
                    Next

                End If
            End If
        Next

        ' Passing GetType(FMValue) makes ToArray build a typed array. An empty search yields a
        ' zero-length array, not Nothing.
        Return ArrFMValues.ToArray(GetType(FMValue))
    End Function

    ''' <summary>
    ''' Creates the three independent stacks that EnterScope and LeaveScope later keep in step.
    ''' </summary>
    Public Sub New()
        Try
50:         m_MeParentRootBomStack = New FMRuntimeStack
100:        m_VarStack = New FMRuntimeStack
300:        m_BOMCurrentParentCode = New FMRuntimeStack
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ' DICHIARAZIONI FRIEND 
    Friend ReadOnly Property GetVarStack() As FMRuntimeStack
        Get
            ' Exposed inside the assembly so that CopyRuntimeVarStackFrom can read another
            ' environment's variable stack.
            Return m_VarStack
        End Get
    End Property

    ''' <summary>
    ''' Replaces only the variable stack with the one held by runEnv. The context stack, the BOM
    ''' stack and the process settings of this environment stay as they were.
    ''' </summary>
    Public Sub CopyRuntimeVarStackFrom(ByRef runEnv As FMRuntimeEnv)

        m_VarStack = runEnv.GetVarStack

    End Sub

    ' METODI
    Public Sub AddMeVar(ByVal oValue As FMValue)
        ' Ignores UseThreadMeValue and always writes to the context stack. GetMeVar will not see
        ' this value while the flag is True.
        Try
100:        m_MeParentRootBomStack.Add(ME_TAG, oValue)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' When True, Me values bypass the scoped stack and go to a thread-static field. They are then
    ''' shared by every instance on the same thread and are unaffected by EnterScope and LeaveScope.
    ''' </summary>
    Public UseThreadMeValue As Boolean

    <ThreadStatic>
    Private Shared ThreadMeValue As FMValue

    ''' <summary>
    ''' Honours UseThreadMeValue. On the stack path, ReplaceLast lets the current Me entry be
    ''' overwritten instead of adding another.
    ''' </summary>
    Public Sub AddMeVar(ByVal oValue As FMValue, ByVal ReplaceLast As Boolean)
        If UseThreadMeValue Then
            ThreadMeValue = oValue
        Else
            m_MeParentRootBomStack.Add(ME_TAG, oValue, ReplaceLast)
        End If
    End Sub

    ''' <summary>
    ''' Parent values can be read back only through GetParentVar, because GetVar has no case for the
    ''' name PARENT.
    ''' </summary>
    Public Sub AddParentVar(ByVal oValue As FMValue)
        Try
100:        m_MeParentRootBomStack.Add(PARENT_TAG, oValue)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub AddRootVar(ByVal oValue As FMValue)
        Try
100:        m_MeParentRootBomStack.Add(ROOT_TAG, oValue)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub AddBomVar(ByVal oValue As FMValue)
        Try
100:        m_MeParentRootBomStack.Add(BOM_TAG, oValue)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub AddParamVar(ByVal oValue As FMValue)
        Try
100:        m_MeParentRootBomStack.Add(PARAM_TAG, oValue)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the context stack under INDEX_TAG, whereas the two-argument overload writes to the
    ''' thread-static field.
    ''' </summary>
    Public Sub AddIndexVar(ByVal oValue As FMValue)
        Try
100:        m_MeParentRootBomStack.Add(INDEX_TAG, oValue)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' ThreadStatic gives each thread its own copy. The field is Shared, so instances on one thread
    ''' share it.
    ''' </summary>
    <ThreadStatic>
    Private Shared ThreadIndexValue As FMValue

    ''' <summary>
    ''' Ignores ReplaceLast and overwrites the thread's single index value, which is what
    ''' GetIndexVar returns.
    ''' </summary>
    Public Sub AddIndexVar(ByVal oValue As FMValue, ByVal ReplaceLast As Boolean)
        ThreadIndexValue = oValue
    End Sub

    ''' <summary>
    ''' Reads from the same place the two-argument AddMeVar writes to, as chosen by
    ''' UseThreadMeValue.
    ''' </summary>
    Public Function GetMeVar() As FMValue
        If UseThreadMeValue Then
            Return ThreadMeValue
        Else
            Return GetMeParentRootBomVar(ME_TAG)
        End If
    End Function

    Public Function GetParentVar() As FMValue
        Try
100:        Return GetMeParentRootBomVar(PARENT_TAG)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Function GetRootVar() As FMValue
        Try
100:        Return GetMeParentRootBomVar(ROOT_TAG)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Function GetBomVar() As FMValue
        Try
100:        Return GetMeParentRootBomVar(BOM_TAG)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Function GetParamVar() As FMValue
        Try
100:        Return GetMeParentRootBomVar(PARAM_TAG)

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Function GetIndexVar() As FMValue
        Return ThreadIndexValue
    End Function

    ''' <summary>
    ''' Shared lookup for every tag. A tag with no entry visible in the current scopes yields
    ''' Nothing rather than an error.
    ''' </summary>
    Private Function GetMeParentRootBomVar(ByVal tag As String) As FMValue

        Try
            ' Recupera la variabile sullo stack, nulla se non trovato
            Dim oLastOccurence As Object = m_MeParentRootBomStack.Get(tag)
            ' An early return avoids converting Nothing.
            If oLastOccurence Is Nothing Then Return Nothing

            ' Conversione in FMValue e restituzione
10:         Dim oFMValue As FMValue = oLastOccurence
            ' The implicit conversion from Object can fail for a value that is not an FMValue. The
            ' Catch then hands the error to ErrHandlerRaise.
            Return oFMValue

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    'Current Process environment
    Public Sub SetCurrentProcPath(ByVal CurrentProcPath As String)
        ' The process settings below are plain field accessors with no validation; each getter
        ' returns exactly what was last set.
        m_CurrentProcessPath = CurrentProcPath
    End Sub

    Public Function GetCurrentProcPath() As String
        Return m_CurrentProcessPath
    End Function

    Public Sub SetCurrentProcName(ByVal CurrentProcName As String)
        m_CurrentProcessName = CurrentProcName
    End Sub

    Public Function GetCurrentProcName() As String
        Return m_CurrentProcessName
    End Function

    Public Sub SetCurrentProcFile(ByVal CurrentProcFile As String)
        m_CurrentProcessFile = CurrentProcFile
    End Sub

    Public Function GetCurrentProcFile() As String
        Return m_CurrentProcessFile
    End Function
    Public Sub SetCurrentProcIsSub(ByVal CurrentProcIsSub As Boolean)
        m_CurrentProcessIsSub = CurrentProcIsSub
    End Sub
    Public Function GetCurrentProcIsSub() As Boolean
        Return m_CurrentProcessIsSub
    End Function

    Public Sub SetCurrentProcIsDebug(ByVal CurrentProcIsDebug As Boolean)
        m_CurrentProcessIsDebug = CurrentProcIsDebug
    End Sub
    Public Function GetCurrentProcIsDebug() As Boolean
        Return m_CurrentProcessIsDebug
    End Function
    Public Sub SetCurrentProcIsRas(ByVal CurrentProcIsRas As Boolean)
        m_CurrentProcessIsRas = CurrentProcIsRas
    End Sub
    Public Function GetCurrentProcIsRas() As Boolean
        Return m_CurrentProcessIsRas
    End Function

    Public Sub SetCurrentProcIsSystem(ByVal CurrentProcIsSystem As Boolean)
        m_CurrentProcessIsSystem = CurrentProcIsSystem
    End Sub

    Public Function GetCurrentProcIsSystem() As Boolean
        Return m_CurrentProcessIsSystem
    End Function

    Public Sub SetCurrentProcContextId(ByVal CurrentProcContextId As String)
        m_CurrentProcessContextId = CurrentProcContextId
    End Sub
    Public Function GetCurrentProcContextId() As String
        Return m_CurrentProcessContextId
    End Function
    Public Sub SetCurrentProcLogFile(ByVal CurrentProcLogFile As String)
        m_CurrentProcessLogFile = CurrentProcLogFile
    End Sub
    Public Function GetCurrentProcLogFile() As String
        Return m_CurrentProcessLogFile
    End Function
    ''' <summary>
    ''' The only accessor pair for the web player URL. InitializeEnvironment does not set it, so it
    ''' stays Nothing until this setter is called.
    ''' </summary>
    Public Function GetCurrentProcWebPlayerUrl() As String
        Return m_CurrentProcessWebPlayerUrl
    End Function
    Public Sub SetCurrentProcWebPlayerUrl(ByVal CurrentProcWebPlayerUrl As String)
        m_CurrentProcessWebPlayerUrl = CurrentProcWebPlayerUrl
    End Sub

    ''' <summary>
    ''' Opens a scope on all three stacks so their levels stay aligned. Each call is expected to be
    ''' matched by one LeaveScope. An exception from one stack skips the stacks after it.
    ''' </summary>
    Public Sub EnterScope()
        Try
10:         m_MeParentRootBomStack.EnterScope()
20:         m_VarStack.EnterScope()
30:         m_BOMCurrentParentCode.EnterScope()

        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Pops the scope from the three stacks in the same order as EnterScope. Values added in the
    ''' closed scope stop being visible.
    ''' </summary>
    Public Sub LeaveScope()
        Try
50:         m_MeParentRootBomStack.LeaveScope()
100:        m_VarStack.LeaveScope()
300:        m_BOMCurrentParentCode.LeaveScope()
        Catch ex As Exception
            GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Raises EvalRequest with DirectMode False. Without a handler the result is Nothing and
    ''' OutErrors stays as the caller passed it.
    ''' </summary>
    Public Function Eval(ByVal script As String, ByRef OutErrors As String) As FMValue
        Dim oTempFMVariable As FMValue = Nothing
        RaiseEvent EvalRequest(script, False, oTempFMVariable, OutErrors)
        Return oTempFMVariable
    End Function

    ''' <summary>
    ''' Same as Eval, except that DirectMode is True so the handler can tell the two requests apart.
    ''' </summary>
    Public Function EvalDirect(ByVal script As String, ByRef OutErrors As String) As FMValue
        Dim oTempFMVariable As FMValue = Nothing
        RaiseEvent EvalRequest(script, True, oTempFMVariable, OutErrors)
        Return oTempFMVariable
    End Function

    ''' <summary>
    ''' Brackets are needed because Call is a VB keyword. The rule's result is whatever a
    ''' RuleRequest handler writes, or Nothing if none is attached.
    ''' </summary>
    Public Function [Call](ByVal func As String, ByVal InFMValue As FMValue, ByVal Options As String, ByRef OutErrors As String) As FMValue
        Dim oTempFMVariable As FMValue = Nothing
        RaiseEvent RuleRequest(func, InFMValue, oTempFMVariable, Options, OutErrors)
        Return oTempFMVariable
    End Function

    ''' <summary>
    ''' Forwards the notification to RuleUpdated listeners only; nothing is stored here.
    ''' </summary>
    Public Sub OnRuleUpdate(ByVal rule As String, ByVal RuleFMValue As FMValue)
        RaiseEvent RuleUpdated(rule, RuleFMValue)
    End Sub
    ''' <summary>
    ''' Restituisce il SemanticEnv di riferimento
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSemanticEnv() As FMSemanticEnv
        ' Stays Nothing unless a SemanticEnvRequest handler supplies an environment.
        Dim oSemanticEnv As FMSemanticEnv = Nothing
        RaiseEvent SemanticEnvRequest(oSemanticEnv)
        Return oSemanticEnv
    End Function

    ''' <summary>
    ''' Restituisce user agent
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUserAgent() As String
        ' Define un valore di default
        Dim user_agent As String = "Unknown"
        ' "Unknown" is kept when no handler is attached or when the handler does not assign the
        ' value.
        RaiseEvent UserAgentRequest(user_agent)
        Return user_agent
    End Function

    ''' <summary>
    ''' The result keeps the value the caller passed in unless a FuncRequest handler assigns it.
    ''' </summary>
    Public Sub ExternalFuncRequest(ByVal func As String, Args As Object(), ByRef result As Object)
        RaiseEvent FuncRequest(func, Args, result)
    End Sub
End Class
