' Stand-in for SQL Server and the SMO client (Microsoft.SqlServer.Management.Smo). The real SMO
' package cannot connect under Mono, and no SQL Server can be had on these machines, so this
' library plays both: what a server holds (servers, logins, databases and their objects) is read
' from one XML file, named by the environment variable SMO_SERVERS, else servers.xml beside the
' running program. Scripts, permissions, memberships and bindings are worked out from that file.
' It holds only the members the program calls.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Xml

Namespace Microsoft.SqlServer.Management.Smo

    ''' <summary>
    ''' Every object wraps the element of the servers file that describes it, and knows the
    ''' object that holds it.
    ''' </summary>
    Public MustInherit Class SqlSmoObject
        Friend Node As XmlElement
        Friend ReadOnly Container As SqlSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal owner As SqlSmoObject)
            Me.Node = node
            Container = owner
        End Sub

        Public ReadOnly Property Urn() As Urn
            Get
                Return New Urn(Me)
            End Get
        End Property

        ''' <summary>The attribute's text, or "" where the file gives none.</summary>
        Friend Function Attr(ByVal name As String) As String
            Return Node.GetAttribute(name)
        End Function

        Friend Function Flag(ByVal name As String) As Boolean
            Return Attr(name) = "true"
        End Function

        Friend Function Number(ByVal name As String) As Double
            If Attr(name) = "" Then Return 0
            Return Double.Parse(Attr(name), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' A property that the server's version does not have: the file leaves it out, and
        ''' reading it raises UnknownPropertyException as SMO does.
        ''' </summary>
        Friend Function Known(ByVal name As String) As String
            If Not Node.HasAttribute(name) Then Throw New UnknownPropertyException(name)
            Return Attr(name)
        End Function

        Friend Shared Function AsDate(ByVal value As String) As DateTime
            Return DateTime.Parse(value, CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function Parse(Of T As Structure)(ByVal value As String) As T
            If value = "" Then Return Nothing
            Return DirectCast([Enum].Parse(GetType(T), value), T)
        End Function

        Friend Function Items(Of T)(ByVal tag As String, ByVal make As Func(Of XmlElement, T)) As List(Of T)
            Dim list As New List(Of T)
            For Each element As XmlElement In Node.SelectNodes(tag)
                list.Add(make(element))
            Next
            Return list
        End Function

        ''' <summary>The CREATE script; by default the definition text the server stores.</summary>
        Friend Overridable Function Script(ByVal options As ScriptingOptions) As List(Of String)
            Return New List(Of String) From {Node.SelectSingleNode("definition").InnerText.Trim()}
        End Function
    End Class

    Public MustInherit Class NamedSmoObject
        Inherits SqlSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal owner As SqlSmoObject)
            MyBase.New(node, owner)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return Attr("name")
            End Get
        End Property
    End Class

    Public MustInherit Class ScriptSchemaObjectBase
        Inherits NamedSmoObject

        Friend Sub New(ByVal node As XmlElement, ByVal owner As SqlSmoObject)
            MyBase.New(node, owner)
        End Sub

        Public ReadOnly Property Schema() As String
            Get
                Return Attr("schema")
            End Get
        End Property

        Public ReadOnly Property Parent() As Database
            Get
                Return CType(Container, Database)
            End Get
        End Property

        Friend Function Quoted() As String
            Return "[" & Schema & "].[" & Name & "]"
        End Function

        ''' <summary>The permissions granted or denied on this object.</summary>
        Friend Function ObjectPermissions() As ObjectPermissionInfo()
            Return Parent.Permissions(Function(p) p.GetAttribute("schema") = Schema AndAlso p.GetAttribute("object") = Name)
        End Function
    End Class

    ''' <summary>Names an object for Scripter.</summary>
    Public NotInheritable Class Urn
        Friend ReadOnly Target As SqlSmoObject

        Friend Sub New(ByVal target As SqlSmoObject)
            Me.Target = target
        End Sub
    End Class

    Public Class ScriptingOptions
        Public Property ScriptDrops() As Boolean
        Public Property WithDependencies() As Boolean
        Public Property Indexes() As Boolean
    End Class

    Public Class Scripter
        Private ReadOnly _options As New ScriptingOptions

        Public Sub New(ByVal server As Server)
        End Sub

        Public ReadOnly Property Options() As ScriptingOptions
            Get
                Return _options
            End Get
        End Property

        ''' <summary>One batch a statement, for each object named, in the order given.</summary>
        Public Function Script(ByVal urns() As Urn) As StringCollection
            Dim batches As New StringCollection
            For Each objectUrn As Urn In urns
                batches.AddRange(objectUrn.Target.Script(_options).ToArray())
            Next
            Return batches
        End Function
    End Class

    Public Class UnknownPropertyException
        Inherits Exception

        Public Sub New(ByVal propertyName As String)
            MyBase.New("Unknown property " & propertyName)
        End Sub
    End Class

    Public Class PropertyCannotBeRetrievedException
        Inherits Exception

        Public Sub New(ByVal propertyName As String)
            MyBase.New("Property " & propertyName & " cannot be retrieved")
        End Sub
    End Class

    Public NotInheritable Class SmoApplication
        ''' <summary>One row a server in the servers file: Name, Server and Instance.</summary>
        Public Shared Function EnumAvailableSqlServers() As DataTable
            Dim servers As New DataTable
            servers.Columns.Add("Name")
            servers.Columns.Add("Server")
            servers.Columns.Add("Instance")
            For Each server As XmlElement In LoadServers().SelectNodes("/servers/server")
                servers.Rows.Add(FullName(server), server.GetAttribute("name"), server.GetAttribute("instance"))
            Next
            Return servers
        End Function

        Friend Shared Function LoadServers() As XmlDocument
            Dim path As String = Environment.GetEnvironmentVariable("SMO_SERVERS")
            If String.IsNullOrEmpty(path) Then
                path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "servers.xml")
            End If
            Dim document As New XmlDocument
            document.Load(path)
            Return document
        End Function

        ''' <summary>"Server\Instance", or "Server" for a default instance.</summary>
        Friend Shared Function FullName(ByVal server As XmlElement) As String
            If server.GetAttribute("instance") = "" Then Return server.GetAttribute("name")
            Return server.GetAttribute("name") & "\" & server.GetAttribute("instance")
        End Function
    End Class

    ''' <summary>
    ''' Making one never fails; the first read of Databases connects, checking the server name
    ''' and, for SQL Server authentication, the login and password against the file.
    ''' </summary>
    Public Class Server
        Inherits SqlSmoObject

        Private ReadOnly _name As String
        Private ReadOnly _connection As Common.ServerConnection

        Public Sub New(ByVal name As String)
            MyBase.New(Nothing, Nothing)
            _name = name
        End Sub

        Public Sub New(ByVal connection As Common.ServerConnection)
            Me.New(connection.ServerInstance)
            _connection = connection
        End Sub

        Public ReadOnly Property Databases() As DatabaseCollection
            Get
                If Node Is Nothing Then Connect()
                Return New DatabaseCollection(Me, Items("database", Function(e) New Database(e, Me)))
            End Get
        End Property

        Private Sub Connect()
            Dim found As XmlElement = Nothing
            For Each server As XmlElement In SmoApplication.LoadServers().SelectNodes("/servers/server")
                If String.Equals(SmoApplication.FullName(server), _name, StringComparison.OrdinalIgnoreCase) Then found = server
            Next
            If found Is Nothing Then
                Throw New Common.ConnectionFailureException("Failed to connect to server " & _name & ": the server was not found or was not accessible.")
            End If
            If _connection IsNot Nothing Then
                Dim loginMatches As Boolean = False
                For Each login As XmlElement In found.SelectNodes("login")
                    If login.GetAttribute("name") = _connection.Login AndAlso login.GetAttribute("password") = _connection.Password Then loginMatches = True
                Next
                If Not loginMatches Then
                    Throw New Common.ConnectionFailureException("Failed to connect to server " & _name & ": login failed for user '" & _connection.Login & "'.")
                End If
            End If
            Node = found
        End Sub
    End Class

    Public Class PermissionInfo
        Private ReadOnly _node As XmlElement

        Friend Sub New(ByVal node As XmlElement)
            _node = node
        End Sub

        Public ReadOnly Property Grantee() As String
            Get
                Return _node.GetAttribute("grantee")
            End Get
        End Property

        Public ReadOnly Property Grantor() As String
            Get
                Return _node.GetAttribute("grantor")
            End Get
        End Property

        Public ReadOnly Property ObjectName() As String
            Get
                Return _node.GetAttribute("object")
            End Get
        End Property

        Public ReadOnly Property PermissionState() As PermissionState
            Get
                Return SqlSmoObject.Parse(Of PermissionState)(_node.GetAttribute("state"))
            End Get
        End Property
    End Class

    ''' <summary>One GRANT or DENY on one object to one user or role.</summary>
    Public Class ObjectPermissionInfo
        Inherits PermissionInfo

        Private ReadOnly _set As ObjectPermissionSet

        Friend Sub New(ByVal node As XmlElement)
            MyBase.New(node)
            _set = New ObjectPermissionSet(node)
        End Sub

        Public ReadOnly Property PermissionType() As ObjectPermissionSet
            Get
                Return _set
            End Get
        End Property
    End Class

    Public Class ObjectPermissionSet
        Private ReadOnly _node As XmlElement

        Friend Sub New(ByVal node As XmlElement)
            _node = node
        End Sub

        Public ReadOnly Property [Select]() As Boolean
            Get
                Return _node.GetAttribute("select") = "true"
            End Get
        End Property

        Public ReadOnly Property Insert() As Boolean
            Get
                Return _node.GetAttribute("insert") = "true"
            End Get
        End Property

        Public ReadOnly Property Update() As Boolean
            Get
                Return _node.GetAttribute("update") = "true"
            End Get
        End Property

        Public ReadOnly Property Delete() As Boolean
            Get
                Return _node.GetAttribute("delete") = "true"
            End Get
        End Property

        Public ReadOnly Property Execute() As Boolean
            Get
                Return _node.GetAttribute("execute") = "true"
            End Get
        End Property

        Public ReadOnly Property References() As Boolean
            Get
                Return _node.GetAttribute("references") = "true"
            End Get
        End Property
    End Class

End Namespace
