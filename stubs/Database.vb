' Stand-in for SQL Server and the SMO client: a database, its files, users and roles. See Smo.vb.
Imports System.Collections.Specialized
Imports System.Xml

Namespace Microsoft.SqlServer.Management.Smo

    Public Class Database
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal server As Server)
            MyBase.New(node, server)
        End Sub

        Public ReadOnly Property Parent() As Server
            Get
                Return CType(Container, Server)
            End Get
        End Property

        Public ReadOnly Property Collation() As String
            Get
                Return Attr("collation")
            End Get
        End Property

        Public ReadOnly Property CompatibilityLevel() As CompatibilityLevel
            Get
                Return Parse(Of CompatibilityLevel)(Attr("compatibilityLevel"))
            End Get
        End Property

        Public ReadOnly Property CreateDate() As DateTime
            Get
                Return AsDate(Attr("createDate"))
            End Get
        End Property

        Public ReadOnly Property DataSpaceUsage() As Double
            Get
                Return Number("dataSpaceUsage")
            End Get
        End Property

        Public ReadOnly Property ID() As Integer
            Get
                Return CInt(Number("id"))
            End Get
        End Property

        Public ReadOnly Property IndexSpaceUsage() As Double
            Get
                Return Number("indexSpaceUsage")
            End Get
        End Property

        Public ReadOnly Property IsFullTextEnabled() As Boolean
            Get
                Return Flag("fullTextEnabled")
            End Get
        End Property

        Public ReadOnly Property Owner() As String
            Get
                Return Attr("owner")
            End Get
        End Property

        Public ReadOnly Property Size() As Double
            Get
                Return Number("size")
            End Get
        End Property

        Public ReadOnly Property SpaceAvailable() As Double
            Get
                Return Number("spaceAvailable")
            End Get
        End Property

        Public ReadOnly Property Status() As DatabaseStatus
            Get
                Return Parse(Of DatabaseStatus)(Attr("status"))
            End Get
        End Property

        Public ReadOnly Property Version() As Integer
            Get
                Return CInt(Number("version"))
            End Get
        End Property

        ''' <summary>
        ''' Every read builds a new collection of new objects from the XML, so two reads never give
        ''' the same instances and reference comparisons between them fail. SMO returns one
        ''' collection per database, filled once and reused.
        ''' </summary>
        Public ReadOnly Property FileGroups() As FileGroupCollection
            Get
                Return New FileGroupCollection(Me, Items("fileGroup", Function(e) New FileGroup(e, Me)))
            End Get
        End Property

        Public ReadOnly Property Tables() As TableCollection
            Get
                Return New TableCollection(Me, Items("table", Function(e) New Table(e, Me)))
            End Get
        End Property

        Public ReadOnly Property Views() As ViewCollection
            Get
                Return New ViewCollection(Me, Items("view", Function(e) New View(e, Me)))
            End Get
        End Property

        Public ReadOnly Property StoredProcedures() As StoredProcedureCollection
            Get
                Return New StoredProcedureCollection(Me, Items("storedProcedure", Function(e) New StoredProcedure(e, Me)))
            End Get
        End Property

        Public ReadOnly Property UserDefinedFunctions() As UserDefinedFunctionCollection
            Get
                Return New UserDefinedFunctionCollection(Me, Items("function", Function(e) New UserDefinedFunction(e, Me)))
            End Get
        End Property

        Public ReadOnly Property UserDefinedDataTypes() As UserDefinedDataTypeCollection
            Get
                Return New UserDefinedDataTypeCollection(Me, Items("dataType", Function(e) New UserDefinedDataType(e, Me)))
            End Get
        End Property

        Public ReadOnly Property Rules() As RuleCollection
            Get
                Return New RuleCollection(Me, Items("rule", Function(e) New Rule(e, Me)))
            End Get
        End Property

        Public ReadOnly Property Defaults() As DefaultCollection
            Get
                Return New DefaultCollection(Me, Items("default", Function(e) New [Default](e, Me)))
            End Get
        End Property

        Public ReadOnly Property Users() As UserCollection
            Get
                Return New UserCollection(Me, Items("user", Function(e) New User(e, Me)))
            End Get
        End Property

        Public ReadOnly Property Roles() As DatabaseRoleCollection
            Get
                Return New DatabaseRoleCollection(Me, Items("role", Function(e) New DatabaseRole(e, Me)))
            End Get
        End Property

        ''' <summary>The permissions granted to or denied the user or role named.</summary>
        Public Function EnumObjectPermissions(ByVal granteeName As String) As ObjectPermissionInfo()
            Return Permissions(Function(p) p.GetAttribute("grantee") = granteeName)
        End Function

        Friend Function Permissions(ByVal match As Func(Of XmlElement, Boolean)) As ObjectPermissionInfo()
            Return Items("permission", Function(e) e).FindAll(Function(e) match(e)) _
                .ConvertAll(Function(e) New ObjectPermissionInfo(e)).ToArray()
        End Function

        ''' <summary>The names of the roles whose members include the user or role named.</summary>
        Friend Function RolesOf(ByVal memberName As String) As StringCollection
            Dim names As New StringCollection
            For Each role As DatabaseRole In Roles
                If role.EnumMembers().Contains(memberName) Then names.Add(role.Name)
            Next
            Return names
        End Function
    End Class

    Public Class FileGroup
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Files() As DataFileCollection
            Get
                Return New DataFileCollection(Me, Items("file", Function(e) New DataFile(e, Me)))
            End Get
        End Property

        Public ReadOnly Property IsDefault() As Boolean
            Get
                Return Flag("default")
            End Get
        End Property

        Public ReadOnly Property [ReadOnly]() As Boolean
            Get
                Return Flag("readOnly")
            End Get
        End Property
    End Class

    Public Class DataFile
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal fileGroup As FileGroup)
            MyBase.New(node, fileGroup)
        End Sub

        Public ReadOnly Property FileName() As String
            Get
                Return Attr("fileName")
            End Get
        End Property

        Public ReadOnly Property Growth() As Double
            Get
                Return Number("growth")
            End Get
        End Property

        Public ReadOnly Property GrowthType() As FileGrowthType
            Get
                Return Parse(Of FileGrowthType)(Attr("growthType"))
            End Get
        End Property
    End Class

    Public Class User
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Parent() As Database
            Get
                Return CType(Container, Database)
            End Get
        End Property

        Public ReadOnly Property CreateDate() As DateTime
            Get
                Return AsDate(Attr("createDate"))
            End Get
        End Property

        Public ReadOnly Property Login() As String
            Get
                Return Attr("login")
            End Get
        End Property

        Public ReadOnly Property LoginType() As LoginType
            Get
                Return Parse(Of LoginType)(Attr("loginType"))
            End Get
        End Property

        Public Function EnumRoles() As StringCollection
            Return Parent.RolesOf(Name)
        End Function

        Public Function IsMember(ByVal role As String) As Boolean
            Return EnumRoles().Contains(role)
        End Function

        ''' <summary>
        ''' The options argument is ignored, so the statement never changes with ScriptingOptions,
        ''' whereas SMO's scripting follows them, for example for existence checks.
        ''' </summary>
        Friend Overrides Function Script(ByVal options As ScriptingOptions) As List(Of String)
            If Login = "" Then Return New List(Of String) From {"CREATE USER [" & Name & "] WITHOUT LOGIN"}
            Return New List(Of String) From {"CREATE USER [" & Name & "] FOR LOGIN [" & Login & "]"}
        End Function
    End Class

    Public Class DatabaseRole
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal database As Database)
            MyBase.New(node, database)
        End Sub

        Public ReadOnly Property Parent() As Database
            Get
                Return CType(Container, Database)
            End Get
        End Property

        Public ReadOnly Property CreateDate() As DateTime
            Get
                Return AsDate(Attr("createDate"))
            End Get
        End Property

        Public ReadOnly Property IsFixedRole() As Boolean
            Get
                Return Flag("fixed")
            End Get
        End Property

        Public Function EnumMembers() As StringCollection
            Dim names As New StringCollection
            names.AddRange(Items("member", Function(e) e.GetAttribute("name")).ToArray())
            Return names
        End Function

        ''' <summary>
        ''' As with User, the options are ignored here, while SMO's Script applies them.
        ''' </summary>
        Friend Overrides Function Script(ByVal options As ScriptingOptions) As List(Of String)
            Return New List(Of String) From {"CREATE ROLE [" & Name & "]"}
        End Function
    End Class

End Namespace
