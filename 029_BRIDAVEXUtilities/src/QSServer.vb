' Keeps a set of rules (named functions with ordered parameters and source code) and quality-step
' mappings in memory, then writes each new version out as a LocalDB database and a compiled
' assembly. The constructor loads the current version through Load; the edit methods then change
' QSList; Store_Compile writes the next version's database, compiles the rules and advances
' thisVer. Each rule keeps its parameters as a linked chain: LastParamName names the tail and
' every parameter's PrevName names the one before it. Rules referenced by any output
' characteristic are locked against parameter changes and removal.
Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic.VBCodeProvider
Imports System.CodeDom.Compiler
Imports System.Windows.Forms
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB.Executive


Public Class QSServer
    Inherits QSCore
    Protected code As String
    Protected vbcp As New VBCodeProvider
    ''' <summary>
    ''' The compiler and its parameters are shared fields; Compile sets OutputAssembly again on
    ''' every run, so each version goes to its own file.
    ''' </summary>
    Protected cc As ICodeCompiler = vbcp.CreateCompiler
    Protected cps As New CompilerParameters
    Public Const TEMPLATE_NAME As String = "template"

    Sub New(ByVal QSPath As String)
        MyBase.New(QSPath)

        ' With version zero there is no stored database to read, so QSList is left as the base
        ' constructor leaves it.
        If thisVer > 0 Then Load()
    End Sub

    Protected ReadOnly Property NextFileSource() As String
        Get
            ' The next version's paths all come from thisVer + 1 and differ only in extension, so
            ' they stay in step with one another until Store_Compile raises thisVer.
            Return FileServer.AddExtension(getFilePathWithoutExt(thisVer + 1), SRC_EXT)
        End Get
    End Property
    Public ReadOnly Property NextFileSourceQSE() As String
        Get
            Return FileServer.AddExtension(getFilePathWithoutExt(thisVer + 1), SRCQSE_EXT)
        End Get
    End Property

    Protected ReadOnly Property NextFileDll() As String
        Get
            Return FileServer.AddExtension(getFilePathWithoutExt(thisVer + 1), DLL_EXT)
        End Get
    End Property

    Protected Sub Load()
        ' The set is cleared first. A failure is passed on to the constructor's caller.
        QSList.Clear()
        ' The catalog name is derived from the current version's source path.
        Dim cn As New SqlClient.SqlConnection("Data Source=(LocalDB)\v11.0;Initial Catalog=" & LocalDbSupport.GetNormalizedNameFromPath(FileSource) & ";Integrated Security=True")
        Dim ad As New SqlClient.SqlDataAdapter(New SqlClient.SqlCommand())
        ad.SelectCommand.Connection = cn

        Try
            cn.Open()
            LoadDBProps(ad)

            ' Tables are filled in QSListDBOrder, the same order Store writes them in.
            For Each tbl As DataTable In QSListDBOrder
                ad.SelectCommand.CommandText = String.Format(QSCore.SELECT_ALL, tbl.TableName)
                ad.Fill(tbl)
            Next

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try
    End Sub
    Public Sub Store_Compile()
        Store()
        Compile()
        ' The version goes up only after Store and Compile both return, because NextFileSource and
        ' NextFileDll are built from thisVer + 1. If Store or Compile throws, the next attempt
        ' writes the same version's files again.
        thisVer += 1
    End Sub

    Protected Sub Store()
        ' The template is copied with overwrite set, so a retry after a failed attempt replaces
        ' the half-written file.
        FileServer.Copy(FileServer.BuildPath(Application.StartupPath, FileServer.AddExtension(TEMPLATE_NAME, SRC_EXT)), NextFileSource, True)

        Dim cn As New SqlClient.SqlConnection("Data Source=(LocalDB)\v11.0;Initial Catalog=" & LocalDbSupport.GetNormalizedNameFromPath(NextFileSource) & ";Integrated Security=True")
        ' AcceptChanges drops rows marked deleted from each table, so the loops below read only
        ' live rows and never touch a deleted row's values.
        QSList.AcceptChanges()
        Try
            cn.Open()
            Dim cmd As SqlClient.SqlCommand
            For Each tbl As DataTable In QSListDBOrder
                ' The command builder derives an INSERT from a SELECT of the whole table; each
                ' parameter's SourceColumn names the row column that supplies its value.
                cmd = New SqlClient.SqlCommandBuilder(New SqlClient.SqlDataAdapter(New SqlClient.SqlCommand(String.Format(QSCore.SELECT_ALL, tbl.TableName), cn))).GetInsertCommand
                For Each row As DataRow In tbl.Rows
                    For Each pa As SqlClient.SqlParameter In cmd.Parameters
                        pa.Value = row(pa.SourceColumn)
                    Next
                    ' One INSERT per row, all rows of a table before the next table.
                    cmd.ExecuteNonQuery()
                Next
            Next
        Catch ex As Exception
            ' Any failure ends storing and is passed on, so Store_Compile neither compiles nor
            ' counts the version.
            Throw
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    Protected Sub Compile()
        ' The source is rebuilt from nothing on every compile, so a previous version's text never
        ' leaks in.
        code = ""
        AddCodeLine("Public Class QuickFunctions")
        For Each rule As QSListSet.RuleRow In QSList.Rule
            Dim head As String = ""
            ' The parameters follow their chain, from LastParamName back through PrevName, which
            ' is the order QSClient passes the arguments in.
            Dim param As QSListSet.ParameterRow = QSList.Parameter.FindByNameIDRule(rule.LastParamName, rule.ID)
            While param IsNot Nothing
                ' Prepending while walking backwards gives first-to-last order: for a (PrevName
                ' empty) and b (PrevName a) with LastParamName b, head becomes "ByVal b As T, ",
                ' then "ByVal a As T, ByVal b As T, ".
                head = "ByVal " & param.Name & " As " & types(param.Type) & ", " & head
                param = QSList.Parameter.FindByNameIDRule(param.PrevName, rule.ID)
            End While
            head = "Public Shared Function " & rule.Name & "(" & head
            ' Only the trailing separator is trimmed; a rule without parameters leaves "Function
            ' X(" untouched.
            If head.EndsWith(", ") Then head = head.Substring(0, head.Length - ", ".Length)
            AddCodeLine(head & ") As " & types(rule.Type))
            AddCodeLine(rule.Code)
            AddCodeLine("End Function")
        Next
        AddCodeLine("End Class")

        cps.OutputAssembly = NextFileDll
        Dim cr As CompilerResults = cc.CompileAssemblyFromSource(cps, code)
        ' Any error, warnings included in Errors, aborts with the full CompilerResults, so
        ' Store_Compile does not advance the version.
        If cr.Errors.Count > 0 Then Throw New CompilerException(cr)
    End Sub

    Protected Sub AddCodeLine(ByVal line As String)
        ' Appends to the code field that Compile reset.
        code &= line & vbNewLine
    End Sub
#Region "Quick functions"

#Region "Rule"

    ''' <summary>
    ''' Pairs a name with its CharType, used both for rules (return type) and for parameters.
    ''' </summary>
    Public Class Name_Type
        Public name As String
        Public type As CharType
        Sub New(ByVal name As String, ByVal type As CharType)
            Me.name = name
            Me.type = type
        End Sub
    End Class

    ''' <summary>
    ''' Rule names are unique. The new rule starts with an empty LastParamName, and any given
    ''' parameters are appended in array order.
    ''' </summary>
    Public Function AddRule(ByVal nameType As Name_Type, ByVal code As String, Optional ByVal parameters As Name_Type() = Nothing, Optional description As String = "") As QSListSet.RuleRow
        If QSList.Rule.FindByName(nameType.name) IsNot Nothing Then
            Throw New QSException(String.Format("Rule '{0}' already exists.", nameType.name))
        Else
            Dim rule As QSListSet.RuleRow = QSList.Rule.AddRuleRow(nameType.name, nameType.type, code, "", description)
            If parameters IsNot Nothing Then AddRuleParamUnsafe(rule, parameters)
            Return rule
        End If
    End Function

    ''' <summary>
    ''' Parameters can change only while no output characteristic uses the rule, and beforeParam
    ''' must belong to the same rule. Nothing appends at the end.
    ''' </summary>
    Public Function AddRuleParameter(ByVal rule As QSListSet.RuleRow, ByVal nameType As Name_Type, ByVal beforeParam As QSListSet.ParameterRow) As QSListSet.ParameterRow
        If IsRuleUsed(rule) Then
            Throw New QSException(String.Format("Cannot add parameter '{1}' into rule '{0}' because the rule is used.", rule.Name, nameType.name))
        Else
            If beforeParam IsNot Nothing Then
                If beforeParam.RuleRow IsNot rule Then
                    Throw New QSException(String.Format("Cannot add parameter '{1}' into rule '{0}' because the rule is used.", rule.Name, nameType.name))
                End If
            End If
            Return AddRuleParamUnsafe(rule, nameType, beforeParam)
        End If
    End Function
    Public Function AddRuleParameter(ByVal rule As QSListSet.RuleRow, ByVal nameType As Name_Type) As QSListSet.ParameterRow
        Return AddRuleParameter(rule, nameType, Nothing)
    End Function
    ''' <summary>
    ''' Names are unique within a rule. Appending points the new parameter at the old tail and makes
    ''' it the tail. Inserting takes over beforeParam's PrevName and redirects beforeParam to the
    ''' new name: in chain a, b, c, inserting x before c gives c.PrevName = x and x.PrevName = b, so
    ''' a, b, x, c.
    ''' </summary>
    Protected Function AddRuleParamUnsafe(ByVal rule As QSListSet.RuleRow, ByVal nameType As Name_Type, Optional ByVal beforeParam As QSListSet.ParameterRow = Nothing) As QSListSet.ParameterRow
        If QSList.Parameter.FindByNameIDRule(nameType.name, rule.ID) Is Nothing Then
            Dim param As QSListSet.ParameterRow
            If beforeParam Is Nothing Then 'na konec
                param = QSList.Parameter.AddParameterRow(nameType.name, nameType.type, rule, rule.LastParamName)
                rule.LastParamName = param.Name
            Else
                Dim prev As String = beforeParam.PrevName
                beforeParam.PrevName = nameType.name
                param = QSList.Parameter.AddParameterRow(nameType.name, nameType.type, rule, prev)
            End If
            Return param
        Else
            Throw New QSException(String.Format("Cannot add parameter '{1}' into rule '{0}' because the parameter is already present.", rule.Name, nameType.name))
        End If
    End Function
    ''' <summary>
    ''' Returns the last parameter added, or Nothing for an empty array. A duplicate name stops the
    ''' loop, leaving the earlier ones in place.
    ''' </summary>
    Protected Function AddRuleParamUnsafe(ByVal rule As QSListSet.RuleRow, ByVal nameType As Name_Type()) As QSListSet.ParameterRow
        Dim param As QSListSet.ParameterRow = Nothing
        For n As Integer = 0 To nameType.GetUpperBound(0)
            param = AddRuleParamUnsafe(rule, nameType(n))
        Next
        Return param
    End Function

    Public Sub RemoveRule(ByVal rule As QSListSet.RuleRow)
        If IsRuleUsed(rule) Then
            Throw New QSException(String.Format("Cannot remove rule '{0}' because it is used.", rule.Name))
        Else
            ' Only unused rules can be removed.
            QSList.Rule.RemoveRuleRow(rule)
        End If
    End Sub
    Public Sub RemoveRuleParameter(ByVal parameter As QSListSet.ParameterRow)
        If parameter IsNot Nothing Then
            If IsRuleUsed(parameter.RuleRow) Then
                Throw New QSException(String.Format("Cannot remove parameter '{0}' from rule '{1}' because the rule is used.", parameter.Name, parameter.RuleRow.Name))
            Else
                Dim rule As QSListSet.RuleRow = parameter.RuleRow

                ' Removing the tail moves LastParamName back one step. Otherwise the parameter
                ' that pointed at the removed one is pointed at its predecessor: removing b from
                ' a, b, c sets c.PrevName = a.
                If rule.LastParamName = parameter.Name Then
                    rule.LastParamName = parameter.PrevName
                Else
                    For Each param As QSListSet.ParameterRow In rule.GetParameterRows
                        If param.PrevName = parameter.Name Then
                            param.PrevName = parameter.PrevName
                            Exit For '! do prvního výskytu
                        End If
                    Next
                End If
                ' Removed only after relinking, while its rule and names can still be read.
                QSList.Parameter.RemoveParameterRow(parameter)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Code and description edits are not checked against IsRuleUsed; the new code takes effect at
    ''' the next Compile.
    ''' </summary>
    Public Shared Sub EditRuleCode(ByVal rule As QSListSet.RuleRow, ByVal code As String)
        rule.Code = code
    End Sub
    Public Shared Sub EditRuleDescription(ByVal rule As QSListSet.RuleRow, ByVal description As String)
        rule.Description = description
    End Sub

    ''' <summary>
    ''' Replaces the whole parameter list and returns the last new parameter, as the array overload
    ''' of AddRuleParamUnsafe does.
    ''' </summary>
    Public Function EditRuleParameters(ByVal rule As QSListSet.RuleRow, ByVal parameters As Name_Type()) As QSListSet.ParameterRow
        If IsRuleUsed(rule) Then
            Throw New QSException(String.Format("Cannot edit parameters of rule '{0}' because the rule is used.", rule.Name))
        Else
            For Each param As QSListSet.ParameterRow In rule.GetParameterRows
                QSList.Parameter.RemoveParameterRow(param)
            Next
            ' With no parameters left the chain has no tail, so the first new one heads it.
            rule.LastParamName = ""
            Return AddRuleParamUnsafe(rule, parameters)
        End If
    End Function

    Public Shared Function IsRuleUsed(ByVal rule As QSListSet.RuleRow) As Boolean
        ' A rule counts as used when any output characteristic element references it.
        Return rule.GetOutCharElementRows.Length > 0
    End Function

#End Region
#Region "Quality step definition"

    ''' <summary>
    ''' Returns the new category element, or Nothing if one with the same GUIDs, versions and
    ''' coordinate already exists.
    ''' </summary>
    Public Function AddEmptyQS(ByVal inCatGUID As String, ByVal inCatVer As Integer, ByVal outCatGUID As String, ByVal outCatVer As Integer, Optional ByVal coordinate As String = "") As QSListSet.CatElementRow
        Dim cat As QSListSet.CatElementRow = QSList.CatElement.FindByInCatGUIDOutCatGUIDCoordinateInCatVerOutCatVer(inCatGUID, outCatGUID, coordinate, inCatVer, outCatVer)
        If cat Is Nothing Then
            Return QSList.CatElement.AddCatElementRow(inCatGUID, inCatVer, outCatGUID, outCatVer, coordinate)
        End If
        Return Nothing
    End Function
    Public Function Add_EditQSElement(ByVal inCatGUID As String, ByVal inCatVer As Integer, ByVal inCharMap As Param_InChar(), ByVal outCatGUID As String, ByVal outCatVer As Integer, ByVal outCharGUID As String, ByVal rule As QSListSet.RuleRow, ByVal comp As Comparation, Optional ByVal coordinate As String = "") As QSListSet.OutCharElementRow
        ' The mapping must give exactly one input characteristic per rule parameter.
        If rule.GetParameterRows.Length = inCharMap.Length Then
            Dim cat As QSListSet.CatElementRow = QSList.CatElement.FindByInCatGUIDOutCatGUIDCoordinateInCatVerOutCatVer(inCatGUID, outCatGUID, coordinate, inCatVer, outCatVer)
            If cat Is Nothing Then
                cat = QSList.CatElement.AddCatElementRow(inCatGUID, inCatVer, outCatGUID, outCatVer, coordinate)
            End If

            Dim outChar As QSListSet.OutCharElementRow = QSList.OutCharElement.FindByOutCharGUIDIDCat(outCharGUID, cat.ID)
            ' An existing element for the same output characteristic is removed and recreated,
            ' which turns the call into an edit. It is removed directly, so the category stays
            ' even if this was its only element.
            If outChar IsNot Nothing Then QSList.OutCharElement.RemoveOutCharElementRow(outChar)


            outChar = QSList.OutCharElement.AddOutCharElementRow(outCharGUID, comp, cat, rule)
            For Each charMap As Param_InChar In inCharMap
                Try
                    ' Each mapped parameter must belong to the chosen rule. On failure
                    ' RemoveQSElement may remove the whole category if this element is its only
                    ' one.
                    If charMap.param.RuleRow IsNot rule Then Throw New QSException("Param rule doesn't match.")
                    QSList.InCharOrder.AddInCharOrderRow(outChar, charMap.inCharGUID, charMap.param)
                Catch ex As Exception
                    ' The half-mapped output characteristic is taken out and the error passed on.
                    RemoveQSElement(outChar)
                    Throw
                End Try
            Next

            Return outChar
        Else
            Throw New QSException("Insufficient number of inchars.")
        End If
    End Function

    ''' <summary>
    ''' Binds one rule parameter to the input characteristic GUID that supplies it.
    ''' </summary>
    Public Class Param_InChar
        Public param As QSListSet.ParameterRow
        Public inCharGUID As String
        Sub New(ByVal param As QSListSet.ParameterRow, ByVal inCharGUID As String)
            Me.param = param
            Me.inCharGUID = inCharGUID
        End Sub
    End Class

    Public Sub RemoveQS(ByVal cat As QSListSet.CatElementRow)
        QSList.CatElement.RemoveCatElementRow(cat)
    End Sub
    Public Sub RemoveQSElement(ByVal outChar As QSListSet.OutCharElementRow)
        ' Removing the last element of a category removes the category itself, so no empty
        ' category is left behind.
        If outChar.CatElementRow.GetOutCharElementRows.Length = 1 Then
            RemoveQS(outChar.CatElementRow)
        Else
            QSList.OutCharElement.RemoveOutCharElementRow(outChar)
        End If
    End Sub
#End Region
#End Region
End Class
