' Wraps an SMO Server connection. Callers build it through the shared factory methods, then read
' the database names or fetch an SMO Database by name. The shared Servers property lists SQL
' Server instances visible on the network and needs no connection.
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Class SmoHelper

    Public Const SERVER_NAME_KEY As String = "Server"
    Public Const SERVER_INSTANCE_KEY As String = "Instance"

    Public Shared ReadOnly Property Servers() As DataTable
        Get
            Return SmoApplication.EnumAvailableSqlServers()
        End Get
    End Property

    Private _server As Server
    ''' <summary>
    ''' Filled on the first read of Databases and kept afterwards, so databases added later do not
    ''' appear.
    ''' </summary>
    Private _databases As List(Of String)

    Public ReadOnly Property Databases() As List(Of String)
        Get
            If _databases Is Nothing Then
                _databases = New List(Of String)
                For Each smoDatabase As Database In _server.Databases
                    _databases.Add(smoDatabase.Name)
                Next
            End If
            Return _databases
        End Get
    End Property

    Private Sub New(ByVal serverName As String)
        _server = New Server(serverName)
    End Sub

    ''' <summary>
    ''' Passing a login and password makes the connection use SQL Server authentication instead of
    ''' the default integrated login.
    ''' </summary>
    Private Sub New(ByVal serverName As String, ByVal username As String, ByVal password As String)
        Dim info As New ServerConnection(serverName, username, password)
        _server = New Server(info)
    End Sub

    Public Shared Function CreateSmoHelper(ByVal serverName As String) As SmoHelper
        Return New SmoHelper(serverName)
    End Function

    Public Shared Function CreateSmoHelper(ByVal serverName As String, ByVal username As String, ByVal password As String) As SmoHelper
        Return New SmoHelper(serverName, username, password)
    End Function

    Public Function GetSmoDatabase(ByVal databaseName As String) As Database
        Return _server.Databases(databaseName)
    End Function

End Class
