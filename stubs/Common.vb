' Stand-in for SQL Server and the SMO client (Microsoft.SqlServer.Management.Common): the real
' package cannot connect under Mono and no SQL Server can be had here. See Smo.vb.
Namespace Microsoft.SqlServer.Management.Common

    ''' <summary>
    ''' A SQL Server login for one server; Server checks it on its first read of Databases.
    ''' </summary>
    Public Class ServerConnection
        Friend ReadOnly ServerInstance As String
        Friend ReadOnly Login As String
        Friend ReadOnly Password As String

        Public Sub New(ByVal serverInstance As String, ByVal userName As String, ByVal password As String)
            Me.ServerInstance = serverInstance
            Login = userName
            Me.Password = password
        End Sub
    End Class

    Public Class ConnectionFailureException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
