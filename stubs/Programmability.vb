' Stand-in for SQL Server and the SMO client: stored procedures, functions, their parameters,
' user-defined data types, rules and defaults. See Smo.vb.
Imports System.Xml

Namespace Microsoft.SqlServer.Management.Smo

    Public Class StoredProcedure
        Inherits ScriptSchemaObjectBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Parameters() As StoredProcedureParameterCollection
            Get
                ' Rebuilt from the XML on each read, as with the Database collections, so
                ' parameters from two reads are different objects. SMO hands back one cached
                ' collection.
                Return New StoredProcedureParameterCollection(Me, Items("parameter", Function(e) New StoredProcedureParameter(e, Me)))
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

        Public ReadOnly Property ForReplication() As Boolean
            Get
                Return Flag("forReplication")
            End Get
        End Property

        Public ReadOnly Property Recompile() As Boolean
            Get
                Return Flag("recompile")
            End Get
        End Property

        Public ReadOnly Property Startup() As Boolean
            Get
                Return Flag("startup")
            End Get
        End Property

        Public ReadOnly Property ExecutionContext() As ExecutionContext
            Get
                Return Parse(Of ExecutionContext)(Known("executionContext"))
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

        Public Function EnumObjectPermissions() As ObjectPermissionInfo()
            Return ObjectPermissions()
        End Function
    End Class

    Public MustInherit Class ParameterBase
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal owner As SqlSmoObject)
            MyBase.New(node, owner)
        End Sub

        Public ReadOnly Property DataType() As DataType
            Get
                Return New DataType(Node)
            End Get
        End Property
    End Class

    Public MustInherit Class Parameter
        Inherits ParameterBase

        Friend Sub New(ByVal node As XmlElement, ByVal owner As SqlSmoObject)
            MyBase.New(node, owner)
        End Sub

        Public ReadOnly Property DefaultValue() As String
            Get
                Return Attr("defaultValue")
            End Get
        End Property
    End Class

    Public Class StoredProcedureParameter
        Inherits Parameter

        Friend Sub New(ByVal node As XmlElement, ByVal procedure As StoredProcedure)
            MyBase.New(node, procedure)
        End Sub

        Public ReadOnly Property IsOutputParameter() As Boolean
            Get
                Return Flag("output")
            End Get
        End Property
    End Class

    Public Class UserDefinedFunctionParameter
        Inherits Parameter

        Friend Sub New(ByVal node As XmlElement, ByVal owner As UserDefinedFunction)
            MyBase.New(node, owner)
        End Sub
    End Class

    Public Class UserDefinedFunction
        Inherits ScriptSchemaObjectBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Parameters() As UserDefinedFunctionParameterCollection
            Get
                Return New UserDefinedFunctionParameterCollection(Me, Items("parameter", Function(e) New UserDefinedFunctionParameter(e, Me)))
            End Get
        End Property

        ''' <summary>The columns of the table a table-valued function returns.</summary>
        Public ReadOnly Property Columns() As ColumnCollection
            Get
                Return New ColumnCollection(Me, Items("column", Function(e) New Column(e, Me)))
            End Get
        End Property

        ''' <summary>The type a scalar function returns.</summary>
        Public ReadOnly Property DataType() As DataType
            Get
                Return New DataType(Node)
            End Get
        End Property

        Public ReadOnly Property FunctionType() As UserDefinedFunctionType
            Get
                Return Parse(Of UserDefinedFunctionType)(Attr("functionType"))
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

        Public ReadOnly Property IsSchemaBound() As Boolean
            Get
                Return Flag("schemaBound")
            End Get
        End Property

        Public ReadOnly Property IsDeterministic() As Boolean
            Get
                Return Flag("deterministic")
            End Get
        End Property

        Public ReadOnly Property ExecutionContext() As ExecutionContext
            Get
                Return Parse(Of ExecutionContext)(Known("executionContext"))
            End Get
        End Property

        Public ReadOnly Property ImplementationType() As ImplementationType
            Get
                Return Parse(Of ImplementationType)(Known("implementationType"))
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

        Public Function EnumObjectPermissions() As ObjectPermissionInfo()
            Return ObjectPermissions()
        End Function
    End Class

    Public Class UserDefinedDataType
        Inherits ScriptSchemaObjectBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        ''' <summary>The base type's name, e.g. int or nvarchar.</summary>
        Public ReadOnly Property SystemType() As String
            Get
                Return Attr("systemType")
            End Get
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return CInt(Number("length"))
            End Get
        End Property

        Public ReadOnly Property NumericPrecision() As Integer
            Get
                Return CInt(Number("precision"))
            End Get
        End Property

        Public ReadOnly Property NumericScale() As Integer
            Get
                Return CInt(Number("scale"))
            End Get
        End Property

        Public ReadOnly Property Nullable() As Boolean
            Get
                Return Flag("nullable")
            End Get
        End Property

        Public ReadOnly Property AllowIdentity() As Boolean
            Get
                Return Flag("allowIdentity")
            End Get
        End Property

        Public ReadOnly Property Rule() As String
            Get
                Return Attr("rule")
            End Get
        End Property

        Public ReadOnly Property RuleSchema() As String
            Get
                Return Attr("ruleSchema")
            End Get
        End Property

        Public ReadOnly Property [Default]() As String
            Get
                Return Attr("default")
            End Get
        End Property

        Public ReadOnly Property DefaultSchema() As String
            Get
                Return Attr("defaultSchema")
            End Get
        End Property

        ''' <summary>
        ''' The options are ignored here, as in the other stub scripts. SMO applies ScriptingOptions
        ''' such as schema qualification and existence checks to the statement it writes.
        ''' </summary>
        Friend Overrides Function Script(ByVal options As ScriptingOptions) As List(Of String)
            Dim baseType As String = "[" & SystemType & "]"
            If SystemType.EndsWith("char") OrElse SystemType.EndsWith("binary") Then baseType &= "(" & Length & ")"
            If SystemType = "decimal" OrElse SystemType = "numeric" Then baseType &= "(" & NumericPrecision & ", " & NumericScale & ")"
            Return New List(Of String) From {"CREATE TYPE " & Quoted() & " FROM " & baseType & If(Nullable, " NULL", " NOT NULL")}
        End Function
    End Class

    ''' <summary>
    ''' A rule or default; a column or data type is bound to it when its "rule" or "default"
    ''' attribute, with the matching schema attribute, names it.
    ''' </summary>
    Public MustInherit Class DefaultRuleBase
        Inherits ScriptSchemaObjectBase

        Private ReadOnly _kind As String

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database, ByVal kind As String)
            MyBase.New(node, database)
            _kind = kind
        End Sub

        Public ReadOnly Property CreateDate() As DateTime
            Get
                Return AsDate(Attr("createDate"))
            End Get
        End Property

        Public ReadOnly Property TextBody() As String
            Get
                Return Attr("text")
            End Get
        End Property

        Public Function EnumBoundColumns() As SqlSmoObject()
            Dim bound As New List(Of SqlSmoObject)
            For Each boundTable As Table In Parent.Tables
                For Each boundColumn As Column In boundTable.Columns
                    If IsBound(boundColumn) Then bound.Add(boundColumn)
                Next
            Next
            Return bound.ToArray()
        End Function

        Public Function EnumBoundDataTypes() As SqlSmoObject()
            Dim bound As New List(Of SqlSmoObject)
            For Each boundType As UserDefinedDataType In Parent.UserDefinedDataTypes
                If IsBound(boundType) Then bound.Add(boundType)
            Next
            Return bound.ToArray()
        End Function

        Private Function IsBound(ByVal candidate As SqlSmoObject) As Boolean
            Return candidate.Attr(_kind) = Name AndAlso candidate.Attr(_kind & "Schema") = Schema
        End Function

        ''' <summary>
        ''' The options are ignored here too, so the rule or default is always scripted the same
        ''' way, whatever ScriptingOptions the caller passes.
        ''' </summary>
        Friend Overrides Function Script(ByVal options As ScriptingOptions) As List(Of String)
            Return New List(Of String) From {"CREATE " & _kind.ToUpperInvariant() & " " & Quoted() & " AS" & vbCrLf & TextBody}
        End Function
    End Class

    Public Class Rule
        Inherits DefaultRuleBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database, "rule")
        End Sub
    End Class

    Public Class [Default]
        Inherits DefaultRuleBase

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database, "default")
        End Sub
    End Class

End Namespace
