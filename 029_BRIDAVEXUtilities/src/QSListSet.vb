''' <summary>
''' The QuickSelect store in memory: the typed DataSet that QSCore, QSServer and QSClient fill from
''' and write to the .qs database. Tables (database table names in brackets): _Property [Property]
''' (Key, Value), CatElement (a quick-select step from an input to an output category), Rule (a
''' compiled function), OutCharElement (an output characteristic of a step, computed by a rule),
''' Parameter (a rule parameter; they form a chain through PrevName) and InCharOrder (the input
''' characteristic that feeds a parameter for an output characteristic). Removing a row removes
''' the rows that depend on it.
''' </summary>
Partial Public Class QSListSet
    Inherits DataSet

    ''' <summary>
    ''' The six tables are built once in the constructor and never replaced, so the typed properties
    ''' below always return the same instances that sit in Tables.
    ''' </summary>
    Private ReadOnly m_Property As _PropertyDataTable
    Private ReadOnly m_CatElement As CatElementDataTable
    Private ReadOnly m_Rule As RuleDataTable
    Private ReadOnly m_OutCharElement As OutCharElementDataTable
    Private ReadOnly m_Parameter As ParameterDataTable
    Private ReadOnly m_InCharOrder As InCharOrderDataTable

    ''' <summary>
    ''' Tables must be in Tables before any Relate call, because a relation and a foreign-key
    ''' constraint both need parent and child tables inside this same DataSet; calling Relate first
    ''' would throw. Each relation pairs an auto-numbered ID column with an integer reference
    ''' column, so deleting a CatElement removes its OutCharElement rows, and those in turn remove
    ''' their InCharOrder rows.
    ''' </summary>
    Public Sub New()
        DataSetName = "QSListSet"
        m_Property = New _PropertyDataTable()
        m_CatElement = New CatElementDataTable()
        m_Rule = New RuleDataTable()
        m_OutCharElement = New OutCharElementDataTable()
        m_Parameter = New ParameterDataTable()
        m_InCharOrder = New InCharOrderDataTable()
        Tables.Add(m_Property)
        Tables.Add(m_CatElement)
        Tables.Add(m_Rule)
        Tables.Add(m_OutCharElement)
        Tables.Add(m_Parameter)
        Tables.Add(m_InCharOrder)
        ' Five links in all: CatElement and Rule are roots, OutCharElement and Parameter hang from
        ' them, and InCharOrder has two parents, one OutCharElement and one Parameter.
        Relate("CatElement_OutCharElement", m_CatElement.IDColumn, m_OutCharElement.IDCatColumn)
        Relate("Rule_OutCharElement", m_Rule.IDColumn, m_OutCharElement.IDRuleColumn)
        Relate("Rule_Parameter", m_Rule.IDColumn, m_Parameter.IDRuleColumn)
        Relate("OutCharElement_InCharOrder", m_OutCharElement.IDColumn, m_InCharOrder.IDOutCharColumn)
        Relate("Parameter_InCharOrder", m_Parameter.IDColumn, m_InCharOrder.IDParamColumn)
    End Sub

    ''' <summary>
    ''' Adds a navigable relation and, separately, a foreign key under the same name; the row
    ''' classes look relations up by that name, so renaming one here breaks their GetChildRows and
    ''' GetParentRow calls.
    ''' </summary>
    Private Sub Relate(ByVal name As String, ByVal parent As DataColumn, ByVal child As DataColumn)
        ' False keeps the relation from creating its own constraints, so the only foreign key is
        ' the one configured below.
        Dim rel As New DataRelation(name, parent, child, False)
        Relations.Add(rel)
        ' The constraint rejects a child whose reference value has no matching parent ID; the
        ' parent column must be unique, which NewIdColumn guarantees.
        Dim fk As New ForeignKeyConstraint(name, parent, child)
        ' Cascade on delete removes dependent rows; cascade on update rewrites children when a
        ' parent ID changes, e.g. an OutCharElement renumbered from 3 to 10 carries its
        ' InCharOrder rows from IDOutChar 3 to 10.
        fk.DeleteRule = System.Data.Rule.Cascade
        fk.UpdateRule = System.Data.Rule.Cascade
        ' None keeps AcceptChanges and RejectChanges on a parent row from being pushed down to its
        ' children.
        fk.AcceptRejectRule = AcceptRejectRule.None
        child.Table.Constraints.Add(fk)
    End Sub

    Public ReadOnly Property _Property As _PropertyDataTable
        Get
            Return m_Property
        End Get
    End Property
    Public ReadOnly Property CatElement As CatElementDataTable
        Get
            Return m_CatElement
        End Get
    End Property
    Public ReadOnly Property Rule As RuleDataTable
        Get
            Return m_Rule
        End Get
    End Property
    Public ReadOnly Property OutCharElement As OutCharElementDataTable
        Get
            Return m_OutCharElement
        End Get
    End Property
    Public ReadOnly Property Parameter As ParameterDataTable
        Get
            Return m_Parameter
        End Get
    End Property
    Public ReadOnly Property InCharOrder As InCharOrderDataTable
        Get
            Return m_InCharOrder
        End Get
    End Property

    ''' <summary>
    ''' Auto-numbered key: in each table the first new row gets 1, the next 2, and so on. The Add
    ''' methods put Nothing in this slot of ItemArray, which leaves the generated value in place.
    ''' </summary>
    Private Shared Function NewIdColumn(ByVal t As DataTable) As DataColumn
        Dim c As DataColumn = t.Columns.Add("ID", GetType(Integer))
        c.AutoIncrement = True
        c.AutoIncrementSeed = 1
        c.AutoIncrementStep = 1
        c.Unique = True
        c.AllowDBNull = False
        Return c
    End Function

    ''' <summary>
    ''' The "" default matters because many text columns are part of a primary key, where null is
    ''' not allowed; a row whose text field is never set, or is set through ItemArray to Nothing,
    ''' holds "" instead.
    ''' </summary>
    Private Shared Function TextColumn(ByVal t As DataTable, ByVal name As String) As DataColumn
        Dim c As DataColumn = t.Columns.Add(name, GetType(String))
        c.DefaultValue = ""
        Return c
    End Function

    ''' <summary>
    ''' Integer columns get no default, so a row left without a value holds DBNull, which the row
    ''' classes' integer getters cannot convert.
    ''' </summary>
    Private Shared Function IntColumn(ByVal t As DataTable, ByVal name As String) As DataColumn
        Return t.Columns.Add(name, GetType(Integer))
    End Function

    ''' <summary>
    ''' Shared by all text getters so that a DBNull value reads as "" rather than throwing.
    ''' </summary>
    Private Shared Function Text(ByVal row As DataRow, ByVal col As DataColumn) As String
        If row.IsNull(col) Then Return ""
        Return CStr(row(col))
    End Function

#Region "_Property"
    ''' <summary>
    ''' Each table class implements IEnumerable by handing out its Rows enumerator, so For Each over
    ''' a table yields its rows as Object values that need a cast to the row type.
    ''' </summary>
    Public Class _PropertyDataTable
        Inherits DataTable
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
        Public ReadOnly KeyColumn As DataColumn
        Public ReadOnly ValueColumn As DataColumn
        Public Sub New()
            MyBase.New("Property")
            KeyColumn = TextColumn(Me, "Key")
            ValueColumn = TextColumn(Me, "Value")
            ' Key is the primary key, so a second row with the same key makes Add_PropertyRow
            ' throw.
            PrimaryKey = New DataColumn() {KeyColumn}
        End Sub
        ''' <summary>
        ''' With this override NewRow yields the typed row class, which is what lets the Add methods
        ''' cast its result.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New _PropertyRow(builder)
        End Function
        ''' <summary>
        ''' The table uses this type to build row arrays, which is why the array casts on
        ''' GetChildRows in the row classes succeed.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(_PropertyRow)
        End Function
        ''' <summary>
        ''' Returns Nothing when no row has that key.
        ''' </summary>
        Public Function FindByKey(ByVal key As String) As _PropertyRow
            Return CType(Rows.Find(key), _PropertyRow)
        End Function
        Public Function Add_PropertyRow(ByVal key As String, ByVal value As String) As _PropertyRow
            Dim r As _PropertyRow = CType(NewRow(), _PropertyRow)
            ' Values go in column order: Key, then Value.
            r.ItemArray = New Object() {key, value}
            Rows.Add(r)
            Return r
        End Function
    End Class
    Public Class _PropertyRow
        Inherits DataRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
        Public Property Key As String
            Get
                ' Looks the column up by name on every call.
                Return Text(Me, Table.Columns("Key"))
            End Get
            Set(ByVal v As String)
                Me("Key") = v
            End Set
        End Property
        Public Property Value As String
            Get
                Return Text(Me, Table.Columns("Value"))
            End Get
            Set(ByVal v As String)
                Me("Value") = v
            End Set
        End Property
    End Class
#End Region

#Region "CatElement"
    Public Class CatElementDataTable
        Inherits DataTable
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
        ''' <summary>
        ''' Only ID is auto-numbered; the GUID and coordinate columns are text and the two version
        ''' columns are integers.
        ''' </summary>
        Public ReadOnly IDColumn, InCatGUIDColumn, InCatVerColumn, OutCatGUIDColumn, OutCatVerColumn, CoordinateColumn As DataColumn
        Public Sub New()
            MyBase.New("CatElement")
            IDColumn = NewIdColumn(Me)
            InCatGUIDColumn = TextColumn(Me, "InCatGUID")
            InCatVerColumn = IntColumn(Me, "InCatVer")
            OutCatGUIDColumn = TextColumn(Me, "OutCatGUID")
            OutCatVerColumn = IntColumn(Me, "OutCatVer")
            CoordinateColumn = TextColumn(Me, "Coordinate")
            ' A step is identified by all five values together, so the same input and output
            ' category pair may appear several times if the coordinate or either version differs.
            ' ID stays unique on its own, which the relations rely on.
            PrimaryKey = New DataColumn() {InCatGUIDColumn, OutCatGUIDColumn, CoordinateColumn, InCatVerColumn, OutCatVerColumn}
        End Sub
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New CatElementRow(builder)
        End Function
        Protected Overrides Function GetRowType() As Type
            Return GetType(CatElementRow)
        End Function
        ''' <summary>
        ''' Argument order follows the primary key, not the column order used by AddCatElementRow: a
        ''' row added as ("A", 1, "B", 2, "x") is found with ("A", "B", "x", 1, 2). Returns Nothing
        ''' when there is no match.
        ''' </summary>
        Public Function FindByInCatGUIDOutCatGUIDCoordinateInCatVerOutCatVer(ByVal inCatGUID As String, ByVal outCatGUID As String, ByVal coordinate As String, ByVal inCatVer As Integer, ByVal outCatVer As Integer) As CatElementRow
            Return CType(Rows.Find(New Object() {inCatGUID, outCatGUID, coordinate, inCatVer, outCatVer}), CatElementRow)
        End Function
        Public Function AddCatElementRow(ByVal inCatGUID As String, ByVal inCatVer As Integer, ByVal outCatGUID As String, ByVal outCatVer As Integer, ByVal coordinate As String) As CatElementRow
            Dim r As CatElementRow = CType(NewRow(), CatElementRow)
            ' ItemArray follows column order: ID, InCatGUID, InCatVer, OutCatGUID, OutCatVer,
            ' Coordinate. A repeat of an existing five-value key throws.
            r.ItemArray = New Object() {Nothing, inCatGUID, inCatVer, outCatGUID, outCatVer, coordinate}
            Rows.Add(r)
            Return r
        End Function
        ''' <summary>
        ''' Removing the row cascades through the foreign keys to its OutCharElement rows and their
        ''' InCharOrder rows.
        ''' </summary>
        Public Sub RemoveCatElementRow(ByVal row As CatElementRow)
            Rows.Remove(row)
        End Sub
    End Class
    Public Class CatElementRow
        Inherits DataRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
        Public ReadOnly Property ID As Integer
            Get
                Return CInt(Me("ID"))
            End Get
        End Property
        Public Property InCatGUID As String
            Get
                Return Text(Me, Table.Columns("InCatGUID"))
            End Get
            Set(ByVal v As String)
                Me("InCatGUID") = v
            End Set
        End Property
        ''' <summary>
        ''' Reading throws when the column holds DBNull, since CInt has no null guard; the same
        ''' holds for every integer property in these row classes.
        ''' </summary>
        Public Property InCatVer As Integer
            Get
                Return CInt(Me("InCatVer"))
            End Get
            Set(ByVal v As Integer)
                Me("InCatVer") = v
            End Set
        End Property
        Public Property OutCatGUID As String
            Get
                Return Text(Me, Table.Columns("OutCatGUID"))
            End Get
            Set(ByVal v As String)
                Me("OutCatGUID") = v
            End Set
        End Property
        Public Property OutCatVer As Integer
            Get
                Return CInt(Me("OutCatVer"))
            End Get
            Set(ByVal v As Integer)
                Me("OutCatVer") = v
            End Set
        End Property
        Public Property Coordinate As String
            Get
                Return Text(Me, Table.Columns("Coordinate"))
            End Get
            Set(ByVal v As String)
                Me("Coordinate") = v
            End Set
        End Property
        ''' <summary>
        ''' Returns an empty array when the step has no output characteristics.
        ''' </summary>
        Public Function GetOutCharElementRows() As OutCharElementRow()
            Return CType(GetChildRows("CatElement_OutCharElement"), OutCharElementRow())
        End Function
    End Class
#End Region

#Region "Rule"
    Public Class RuleDataTable
        Inherits DataTable
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
        Public ReadOnly IDColumn, NameColumn, TypeColumn, CodeColumn, LastParamNameColumn, DescriptionColumn As DataColumn
        Public Sub New()
            MyBase.New("Rule")
            IDColumn = NewIdColumn(Me)
            NameColumn = TextColumn(Me, "Name")
            TypeColumn = IntColumn(Me, "Type")
            CodeColumn = TextColumn(Me, "Code")
            LastParamNameColumn = TextColumn(Me, "LastParamName")
            DescriptionColumn = TextColumn(Me, "Description")
            ' Rules are keyed by name alone, so names are unique across the whole set, while ID is
            ' what OutCharElement and Parameter rows refer to.
            PrimaryKey = New DataColumn() {NameColumn}
        End Sub
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New RuleRow(builder)
        End Function
        Protected Overrides Function GetRowType() As Type
            Return GetType(RuleRow)
        End Function
        Public Function FindByName(ByVal name As String) As RuleRow
            Return CType(Rows.Find(name), RuleRow)
        End Function
        Public Function AddRuleRow(ByVal name As String, ByVal type As Integer, ByVal code As String, ByVal lastParamName As String, ByVal description As String) As RuleRow
            Dim r As RuleRow = CType(NewRow(), RuleRow)
            ' Column order: ID, Name, Type, Code, LastParamName, Description.
            r.ItemArray = New Object() {Nothing, name, type, code, lastParamName, description}
            Rows.Add(r)
            Return r
        End Function
        ''' <summary>
        ''' Removing a rule also removes the OutCharElement and Parameter rows that refer to its ID,
        ''' and through both of them every InCharOrder row beneath.
        ''' </summary>
        Public Sub RemoveRuleRow(ByVal row As RuleRow)
            Rows.Remove(row)
        End Sub
    End Class
    Public Class RuleRow
        Inherits DataRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
        Public ReadOnly Property ID As Integer
            Get
                Return CInt(Me("ID"))
            End Get
        End Property
        Public Property Name As String
            Get
                Return Text(Me, Table.Columns("Name"))
            End Get
            Set(ByVal v As String)
                Me("Name") = v
            End Set
        End Property
        Public Property Type As Integer
            Get
                Return CInt(Me("Type"))
            End Get
            Set(ByVal v As Integer)
                Me("Type") = v
            End Set
        End Property
        Public Property Code As String
            Get
                Return Text(Me, Table.Columns("Code"))
            End Get
            Set(ByVal v As String)
                Me("Code") = v
            End Set
        End Property
        Public Property LastParamName As String
            Get
                Return Text(Me, Table.Columns("LastParamName"))
            End Get
            Set(ByVal v As String)
                Me("LastParamName") = v
            End Set
        End Property
        Public Property Description As String
            Get
                Return Text(Me, Table.Columns("Description"))
            End Get
            Set(ByVal v As String)
                Me("Description") = v
            End Set
        End Property
        ''' <summary>
        ''' Returns the rule's parameters in table order; the chain formed by PrevName is not
        ''' applied here, so callers that need chain order must follow PrevName themselves.
        ''' </summary>
        Public Function GetParameterRows() As ParameterRow()
            Return CType(GetChildRows("Rule_Parameter"), ParameterRow())
        End Function
        Public Function GetOutCharElementRows() As OutCharElementRow()
            Return CType(GetChildRows("Rule_OutCharElement"), OutCharElementRow())
        End Function
    End Class
#End Region

#Region "OutCharElement"
    Public Class OutCharElementDataTable
        Inherits DataTable
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
        Public ReadOnly IDColumn, OutCharGUIDColumn, ComparationColumn, IDCatColumn, IDRuleColumn As DataColumn
        Public Sub New()
            MyBase.New("OutCharElement")
            IDColumn = NewIdColumn(Me)
            OutCharGUIDColumn = TextColumn(Me, "OutCharGUID")
            ComparationColumn = IntColumn(Me, "Comparation")
            IDCatColumn = IntColumn(Me, "IDCat")
            IDRuleColumn = IntColumn(Me, "IDRule")
            ' At most one row per output characteristic within a step; the same characteristic may
            ' be used by several steps.
            PrimaryKey = New DataColumn() {OutCharGUIDColumn, IDCatColumn}
        End Sub
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New OutCharElementRow(builder)
        End Function
        Protected Overrides Function GetRowType() As Type
            Return GetType(OutCharElementRow)
        End Function
        Public Function FindByOutCharGUIDIDCat(ByVal outCharGUID As String, ByVal idCat As Integer) As OutCharElementRow
            Return CType(Rows.Find(New Object() {outCharGUID, idCat}), OutCharElementRow)
        End Function
        ''' <summary>
        ''' Both parent rows must be non-null and already in this set: their IDs are copied into
        ''' IDCat and IDRule, and the foreign keys reject an ID with no matching row.
        ''' </summary>
        Public Function AddOutCharElementRow(ByVal outCharGUID As String, ByVal comparation As Integer, ByVal parentCatElementRow As CatElementRow, ByVal parentRuleRow As RuleRow) As OutCharElementRow
            Dim r As OutCharElementRow = CType(NewRow(), OutCharElementRow)
            r.ItemArray = New Object() {Nothing, outCharGUID, comparation, parentCatElementRow.ID, parentRuleRow.ID}
            Rows.Add(r)
            Return r
        End Function
        Public Sub RemoveOutCharElementRow(ByVal row As OutCharElementRow)
            Rows.Remove(row)
        End Sub
    End Class
    Public Class OutCharElementRow
        Inherits DataRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
        Public ReadOnly Property ID As Integer
            Get
                Return CInt(Me("ID"))
            End Get
        End Property
        Public Property OutCharGUID As String
            Get
                Return Text(Me, Table.Columns("OutCharGUID"))
            End Get
            Set(ByVal v As String)
                Me("OutCharGUID") = v
            End Set
        End Property
        Public Property Comparation As Integer
            Get
                Return CInt(Me("Comparation"))
            End Get
            Set(ByVal v As Integer)
                Me("Comparation") = v
            End Set
        End Property
        Public Property IDCat As Integer
            Get
                Return CInt(Me("IDCat"))
            End Get
            Set(ByVal v As Integer)
                Me("IDCat") = v
            End Set
        End Property
        Public Property IDRule As Integer
            Get
                Return CInt(Me("IDRule"))
            End Get
            Set(ByVal v As Integer)
                Me("IDRule") = v
            End Set
        End Property
        ''' <summary>
        ''' Nothing when IDCat is DBNull or matches no CatElement ID.
        ''' </summary>
        Public ReadOnly Property CatElementRow As CatElementRow
            Get
                Return CType(GetParentRow("CatElement_OutCharElement"), CatElementRow)
            End Get
        End Property
        Public ReadOnly Property RuleRow As RuleRow
            Get
                Return CType(GetParentRow("Rule_OutCharElement"), RuleRow)
            End Get
        End Property
        Public Function GetInCharOrderRows() As InCharOrderRow()
            Return CType(GetChildRows("OutCharElement_InCharOrder"), InCharOrderRow())
        End Function
    End Class
#End Region

#Region "Parameter"
    Public Class ParameterDataTable
        Inherits DataTable
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
        Public ReadOnly IDColumn, NameColumn, TypeColumn, PrevNameColumn, IDRuleColumn As DataColumn
        Public Sub New()
            MyBase.New("Parameter")
            IDColumn = NewIdColumn(Me)
            NameColumn = TextColumn(Me, "Name")
            TypeColumn = IntColumn(Me, "Type")
            PrevNameColumn = TextColumn(Me, "PrevName")
            IDRuleColumn = IntColumn(Me, "IDRule")
            ' Parameter names only need to be unique within one rule; two rules can each have a
            ' parameter with the same name.
            PrimaryKey = New DataColumn() {NameColumn, IDRuleColumn}
        End Sub
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ParameterRow(builder)
        End Function
        Protected Overrides Function GetRowType() As Type
            Return GetType(ParameterRow)
        End Function
        Public Function FindByNameIDRule(ByVal name As String, ByVal idRule As Integer) As ParameterRow
            Return CType(Rows.Find(New Object() {name, idRule}), ParameterRow)
        End Function
        ''' <summary>
        ''' PrevName is stored as plain text: no key or relation checks that it names another
        ''' parameter of the same rule.
        ''' </summary>
        Public Function AddParameterRow(ByVal name As String, ByVal type As Integer, ByVal parentRuleRow As RuleRow, ByVal prevName As String) As ParameterRow
            Dim r As ParameterRow = CType(NewRow(), ParameterRow)
            ' Column order: ID, Name, Type, PrevName, IDRule.
            r.ItemArray = New Object() {Nothing, name, type, prevName, parentRuleRow.ID}
            Rows.Add(r)
            Return r
        End Function
        ''' <summary>
        ''' Removal cascades to the InCharOrder rows that point at this parameter.
        ''' </summary>
        Public Sub RemoveParameterRow(ByVal row As ParameterRow)
            Rows.Remove(row)
        End Sub
    End Class
    Public Class ParameterRow
        Inherits DataRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
        Public ReadOnly Property ID As Integer
            Get
                Return CInt(Me("ID"))
            End Get
        End Property
        Public Property Name As String
            Get
                Return Text(Me, Table.Columns("Name"))
            End Get
            Set(ByVal v As String)
                Me("Name") = v
            End Set
        End Property
        Public Property Type As Integer
            Get
                Return CInt(Me("Type"))
            End Get
            Set(ByVal v As Integer)
                Me("Type") = v
            End Set
        End Property
        Public Property PrevName As String
            Get
                Return Text(Me, Table.Columns("PrevName"))
            End Get
            Set(ByVal v As String)
                Me("PrevName") = v
            End Set
        End Property
        Public Property IDRule As Integer
            Get
                Return CInt(Me("IDRule"))
            End Get
            Set(ByVal v As Integer)
                Me("IDRule") = v
            End Set
        End Property
        Public ReadOnly Property RuleRow As RuleRow
            Get
                Return CType(GetParentRow("Rule_Parameter"), RuleRow)
            End Get
        End Property
    End Class
#End Region

#Region "InCharOrder"
    Public Class InCharOrderDataTable
        Inherits DataTable
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
        ''' <summary>
        ''' This table has no ID column of its own; a row is identified by its two references.
        ''' </summary>
        Public ReadOnly IDOutCharColumn, IDParamColumn, InCharGUIDColumn As DataColumn
        Public Sub New()
            MyBase.New("InCharOrder")
            IDOutCharColumn = IntColumn(Me, "IDOutChar")
            IDParamColumn = IntColumn(Me, "IDParam")
            InCharGUIDColumn = TextColumn(Me, "InCharGUID")
            ' Each parameter of an output characteristic's rule takes at most one input
            ' characteristic; a second row for the same pair throws.
            PrimaryKey = New DataColumn() {IDOutCharColumn, IDParamColumn}
        End Sub
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New InCharOrderRow(builder)
        End Function
        Protected Overrides Function GetRowType() As Type
            Return GetType(InCharOrderRow)
        End Function
        Public Function FindByIDOutCharIDParam(ByVal idOutChar As Integer, ByVal idParam As Integer) As InCharOrderRow
            Return CType(Rows.Find(New Object() {idOutChar, idParam}), InCharOrderRow)
        End Function
        ''' <summary>
        ''' Both parent rows must already be in the set, since their IDs are checked by the two
        ''' foreign keys; ItemArray order is IDOutChar, IDParam, InCharGUID.
        ''' </summary>
        Public Function AddInCharOrderRow(ByVal parentOutCharElementRow As OutCharElementRow, ByVal inCharGUID As String, ByVal parentParameterRow As ParameterRow) As InCharOrderRow
            Dim r As InCharOrderRow = CType(NewRow(), InCharOrderRow)
            r.ItemArray = New Object() {parentOutCharElementRow.ID, parentParameterRow.ID, inCharGUID}
            Rows.Add(r)
            Return r
        End Function
    End Class
    Public Class InCharOrderRow
        Inherits DataRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
        ''' <summary>
        ''' A new value must match an existing OutCharElement ID or the foreign key throws; IDParam
        ''' below is checked the same way against Parameter.
        ''' </summary>
        Public Property IDOutChar As Integer
            Get
                Return CInt(Me("IDOutChar"))
            End Get
            Set(ByVal v As Integer)
                Me("IDOutChar") = v
            End Set
        End Property
        Public Property IDParam As Integer
            Get
                Return CInt(Me("IDParam"))
            End Get
            Set(ByVal v As Integer)
                Me("IDParam") = v
            End Set
        End Property
        Public Property InCharGUID As String
            Get
                Return Text(Me, Table.Columns("InCharGUID"))
            End Get
            Set(ByVal v As String)
                Me("InCharGUID") = v
            End Set
        End Property
    End Class
#End Region
End Class
