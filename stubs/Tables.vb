' Stand-in for SQL Server and the SMO client: tables and views with their columns, keys, indexes,
' checks and triggers. See Smo.vb.
Imports System.Xml

Namespace Microsoft.SqlServer.Management.Smo

    ''' <summary>
    ''' Wraps the table, view, column, key, index, check and trigger elements under a database's
    ''' element in the servers file, reading properties from their attributes, where an absent flag
    ''' reads as False and an absent number as 0. Child lists such as Columns, Indexes and Triggers
    ''' are built anew from child elements on each read, and each child keeps its wrapper as
    ''' container, which is how Column.InPrimaryKey reaches its table's primary-key index elements.
    ''' Table.Script joins each column's ScriptLine into one CREATE TABLE batch and, when
    ''' Options.Indexes is set, adds one ALTER TABLE or CREATE INDEX batch per index from
    ''' Index.ScriptOn.
    ''' </summary>
    Public MustInherit Class TableViewTableTypeBase
        Inherits ScriptSchemaObjectBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Columns() As ColumnCollection
            Get
                ' Each read gives a new collection of new Column objects, unlike SMO, which fills
                ' a table's Columns once and returns that same collection afterwards.
                Return New ColumnCollection(Me, Items("column", Function(e) New Column(e, Me)))
            End Get
        End Property
    End Class

    Public MustInherit Class TableViewBase
        Inherits TableViewTableTypeBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Triggers() As TriggerCollection
            Get
                Return New TriggerCollection(Me, Items("trigger", Function(e) New Trigger(e, Me)))
            End Get
        End Property

        Public ReadOnly Property Indexes() As IndexCollection
            Get
                Return New IndexCollection(Me, Items("index", Function(e) New Index(e, Me)))
            End Get
        End Property

        Public ReadOnly Property CreateDate() As DateTime
            Get
                ' An element without createDate makes DateTime.Parse throw a FormatException here,
                ' whereas SMO reads the date from the server.
                Return AsDate(Attr("createDate"))
            End Get
        End Property

        Public ReadOnly Property IsSystemObject() As Boolean
            Get
                Return Flag("system")
            End Get
        End Property

        Public Function EnumObjectPermissions() As ObjectPermissionInfo()
            Return ObjectPermissions()
        End Function
    End Class

    Public Class Table
        Inherits TableViewBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Checks() As CheckCollection
            Get
                Return New CheckCollection(Me, Items("check", Function(e) New Check(e, Me)))
            End Get
        End Property

        Public ReadOnly Property ForeignKeys() As ForeignKeyCollection
            Get
                Return New ForeignKeyCollection(Me, Items("foreignKey", Function(e) New ForeignKey(e, Me)))
            End Get
        End Property

        Public ReadOnly Property FileGroup() As String
            Get
                Return Attr("fileGroup")
            End Get
        End Property

        Public ReadOnly Property RowCount() As Long
            Get
                Return CLng(Number("rowCount"))
            End Get
        End Property

        Public ReadOnly Property DataSpaceUsed() As Double
            Get
                Return Number("dataSpaceUsed")
            End Get
        End Property

        Public ReadOnly Property IndexSpaceUsed() As Double
            Get
                Return Number("indexSpaceUsed")
            End Get
        End Property

        ''' <summary>CREATE TABLE from the columns, then, with Options.Indexes, each index.</summary>
        Friend Overrides Function Script(ByVal options As ScriptingOptions) As List(Of String)
            ' Options.ScriptDrops and WithDependencies are ignored, so this always yields CREATE
            ' batches; SMO's Scripter gives DROP statements when ScriptDrops is set.
            Dim columnLines As List(Of String) = New List(Of Column)(Columns).ConvertAll(Function(c) vbTab & c.ScriptLine())
            Dim batches As New List(Of String) From {"CREATE TABLE " & Quoted() & "(" & vbCrLf & String.Join("," & vbCrLf, columnLines) & vbCrLf & ") ON [" & FileGroup & "]"}
            If options.Indexes Then
                For Each smoIndex As Index In Indexes
                    batches.Add(smoIndex.ScriptOn(Quoted()))
                Next
            End If
            Return batches
        End Function
    End Class

    Public Class View
        Inherits TableViewBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property DateLastModified() As DateTime
            Get
                Return AsDate(Known("dateLastModified"))
            End Get
        End Property

        Public ReadOnly Property IsEncrypted() As Boolean
            Get
                Return Flag("encrypted")
            End Get
        End Property

        Public ReadOnly Property IsIndexable() As Boolean
            Get
                Return Flag("indexable")
            End Get
        End Property

        Public ReadOnly Property IsSchemaBound() As Boolean
            Get
                Return Flag("schemaBound")
            End Get
        End Property
    End Class

    ''' <summary>The type of a column, parameter or function result.</summary>
    Public Class DataType
        Private ReadOnly _node As XmlElement

        Friend Sub New(ByVal node As XmlElement)
            _node = node
        End Sub

        Public ReadOnly Property SqlDataType() As SqlDataType
            Get
                Return SqlSmoObject.Parse(Of SqlDataType)(_node.GetAttribute("type"))
            End Get
        End Property

        Public ReadOnly Property MaximumLength() As Integer
            Get
                Return Whole("length")
            End Get
        End Property

        Public ReadOnly Property NumericPrecision() As Integer
            Get
                Return Whole("precision")
            End Get
        End Property

        Public ReadOnly Property NumericScale() As Integer
            Get
                Return Whole("scale")
            End Get
        End Property

        Private Function Whole(ByVal name As String) As Integer
            If _node.GetAttribute(name) = "" Then Return 0
            Return Integer.Parse(_node.GetAttribute(name))
        End Function

        ''' <summary>The type as a script writes it, e.g. [nvarchar](50) or [decimal](10, 2).</summary>
        Friend Function ScriptName() As String
            Dim typeName As String = SqlDataType.ToString().ToLowerInvariant()
            Select Case SqlDataType
                Case SqlDataType.NVarCharMax, SqlDataType.VarCharMax, SqlDataType.VarBinaryMax
                    Return "[" & typeName.Substring(0, typeName.Length - 3) & "](max)"
                Case SqlDataType.Char, SqlDataType.NChar, SqlDataType.VarChar, SqlDataType.NVarChar, SqlDataType.Binary, SqlDataType.VarBinary
                    Return "[" & typeName & "](" & MaximumLength & ")"
                Case SqlDataType.Decimal, SqlDataType.Numeric
                    Return "[" & typeName & "](" & NumericPrecision & ", " & NumericScale & ")"
                Case Else
                    Return "[" & typeName & "]"
            End Select
        End Function
    End Class

    Public Class Column
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal parent As SqlSmoObject)
            MyBase.New(node, parent)
        End Sub

        Public ReadOnly Property Parent() As SqlSmoObject
            Get
                Return Container
            End Get
        End Property

        Public ReadOnly Property DataType() As DataType
            Get
                Return New DataType(Node)
            End Get
        End Property

        Public ReadOnly Property Nullable() As Boolean
            Get
                Return Flag("nullable")
            End Get
        End Property

        Public ReadOnly Property Computed() As Boolean
            Get
                Return Flag("computed")
            End Get
        End Property

        Public ReadOnly Property RowGuidCol() As Boolean
            Get
                Return Flag("rowGuidCol")
            End Get
        End Property

        Public ReadOnly Property Identity() As Boolean
            Get
                Return Flag("identity")
            End Get
        End Property

        Public ReadOnly Property IdentitySeed() As Long
            Get
                Return CLng(Number("seed"))
            End Get
        End Property

        Public ReadOnly Property IdentityIncrement() As Long
            Get
                Return CLng(Number("increment"))
            End Get
        End Property

        Public ReadOnly Property NotForReplication() As Boolean
            Get
                Return Flag("notForReplication")
            End Get
        End Property

        ''' <summary>The name of the default bound to the column.</summary>
        Public ReadOnly Property [Default]() As String
            Get
                Return Attr("default")
            End Get
        End Property

        Public ReadOnly Property DefaultConstraint() As DefaultConstraint
            Get
                Return Items("defaultConstraint", Function(e) New DefaultConstraint(e, Me)).Find(Function(d) True)
            End Get
        End Property

        ''' <summary>Whether a primary key index of the column's table holds the column.</summary>
        Public ReadOnly Property InPrimaryKey() As Boolean
            Get
                For Each key As XmlElement In Container.Node.SelectNodes("index[@keyType='DriPrimaryKey']/indexedColumn")
                    If key.GetAttribute("name") = Name Then Return True
                Next
                Return False
            End Get
        End Property

        Friend Function ScriptLine() As String
            Dim line As String = "[" & Name & "] " & DataType.ScriptName()
            If Identity Then line &= " IDENTITY(" & IdentitySeed & "," & IdentityIncrement & ")"
            If Nullable Then Return line & " NULL"
            Return line & " NOT NULL"
        End Function
    End Class

    Public Class DefaultConstraint
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal column As Column)
            MyBase.New(node, column)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return Attr("text")
            End Get
        End Property
    End Class

    Public Class Check
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal table As Table)
            MyBase.New(node, table)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return Attr("text")
            End Get
        End Property
    End Class

    Public Class Index
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal parent As TableViewBase)
            MyBase.New(node, parent)
        End Sub

        Public ReadOnly Property IndexedColumns() As IndexedColumnCollection
            Get
                Return New IndexedColumnCollection(Me, Items("indexedColumn", Function(e) New IndexedColumn(e, Me)))
            End Get
        End Property

        Public ReadOnly Property IndexKeyType() As IndexKeyType
            Get
                Return Parse(Of IndexKeyType)(Attr("keyType"))
            End Get
        End Property

        Public ReadOnly Property IsClustered() As Boolean
            Get
                Return Flag("clustered")
            End Get
        End Property

        ''' <summary>A key's index always; any other index when the file marks it unique.</summary>
        Public ReadOnly Property IsUnique() As Boolean
            Get
                Return IndexKeyType <> IndexKeyType.None OrElse Flag("unique")
            End Get
        End Property

        ''' <summary>A key as ALTER TABLE ... ADD CONSTRAINT, any other index as CREATE INDEX.</summary>
        Friend Function ScriptOn(ByVal tableName As String) As String
            Dim keyColumns As New List(Of String)
            For Each indexColumn As IndexedColumn In IndexedColumns
                keyColumns.Add("[" & indexColumn.Name & "]" & If(indexColumn.Descending, " DESC", " ASC"))
            Next
            Dim layout As String = If(IsClustered, "CLUSTERED", "NONCLUSTERED") & " (" & String.Join(", ", keyColumns) & ")"
            Select Case IndexKeyType
                Case IndexKeyType.DriPrimaryKey
                    Return "ALTER TABLE " & tableName & " ADD CONSTRAINT [" & Name & "] PRIMARY KEY " & layout
                Case IndexKeyType.DriUniqueKey
                    Return "ALTER TABLE " & tableName & " ADD CONSTRAINT [" & Name & "] UNIQUE " & layout
                Case Else
                    Return "CREATE " & If(IsUnique, "UNIQUE ", "") & layout.Replace(" (", " INDEX [" & Name & "] ON " & tableName & " (")
            End Select
        End Function
    End Class

    Public Class IndexedColumn
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal index As Index)
            MyBase.New(node, index)
        End Sub

        Public ReadOnly Property Descending() As Boolean
            Get
                Return Flag("descending")
            End Get
        End Property
    End Class

    Public Class ForeignKey
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal table As Table)
            MyBase.New(node, table)
        End Sub

        Public ReadOnly Property Columns() As ForeignKeyColumnCollection
            Get
                Return New ForeignKeyColumnCollection(Me, Items("column", Function(e) New ForeignKeyColumn(e, Me)))
            End Get
        End Property

        Public ReadOnly Property ReferencedTable() As String
            Get
                Return Attr("referencedTable")
            End Get
        End Property

        Public ReadOnly Property ReferencedTableSchema() As String
            Get
                Return Attr("referencedTableSchema")
            End Get
        End Property

        Public ReadOnly Property ReferencedKey() As String
            Get
                Return Attr("referencedKey")
            End Get
        End Property
    End Class

    Public Class ForeignKeyColumn
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal key As ForeignKey)
            MyBase.New(node, key)
        End Sub
    End Class

    Public Class Trigger
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal parent As TableViewBase)
            MyBase.New(node, parent)
        End Sub

        ''' <summary>The Table or View the trigger is on.</summary>
        Public ReadOnly Property Parent() As SqlSmoObject
            Get
                Return Container
            End Get
        End Property

        Public ReadOnly Property CreateDate() As DateTime
            Get
                Return AsDate(Attr("createDate"))
            End Get
        End Property

        Public ReadOnly Property IsSystemObject() As Boolean
            Get
                Return Flag("system")
            End Get
        End Property

        Public ReadOnly Property IsEncrypted() As Boolean
            Get
                Return Flag("encrypted")
            End Get
        End Property

        Public ReadOnly Property NotForReplication() As Boolean
            Get
                Return Flag("notForReplication")
            End Get
        End Property

        Public ReadOnly Property ExecutionContext() As ExecutionContext
            Get
                Return Parse(Of ExecutionContext)(Known("executionContext"))
            End Get
        End Property

        Public ReadOnly Property InsteadOf() As Boolean
            Get
                Return Flag("insteadOf")
            End Get
        End Property

        Public ReadOnly Property Insert() As Boolean
            Get
                Return Flag("insert")
            End Get
        End Property

        Public ReadOnly Property Update() As Boolean
            Get
                Return Flag("update")
            End Get
        End Property

        Public ReadOnly Property Delete() As Boolean
            Get
                Return Flag("delete")
            End Get
        End Property

        Public ReadOnly Property InsertOrder() As Agent.ActivationOrder
            Get
                Return Parse(Of Agent.ActivationOrder)(Attr("insertOrder"))
            End Get
        End Property

        Public ReadOnly Property UpdateOrder() As Agent.ActivationOrder
            Get
                Return Parse(Of Agent.ActivationOrder)(Attr("updateOrder"))
            End Get
        End Property

        Public ReadOnly Property DeleteOrder() As Agent.ActivationOrder
            Get
                Return Parse(Of Agent.ActivationOrder)(Attr("deleteOrder"))
            End Get
        End Property

        Public ReadOnly Property QuotedIdentifierStatus() As Boolean
            Get
                Return Flag("quotedIdentifier")
            End Get
        End Property

        Public ReadOnly Property AnsiNullsStatus() As Boolean
            Get
                Return Flag("ansiNulls")
            End Get
        End Property
    End Class

End Namespace
