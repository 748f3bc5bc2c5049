Imports Microsoft.SqlServer.Management.Common
Imports Xunit

''' <summary>
''' Listing servers, connecting and listing databases, through SmoHelper as the main form calls it,
''' against the stand-in's sample servers file.
''' </summary>
Public Class SmoHelperTests

    <Fact()> _
    Public Sub ServersListsTheSampleServer()
        ' Servers returns a table, and its first row is the sample server split into name and
        ' instance columns.
        Dim server As DataRow = SmoHelper.Servers.Rows(0)
        Assert.Equal("LOCALHOST", server(SmoHelper.SERVER_NAME_KEY))
        Assert.Equal("SQLEXPRESS", server(SmoHelper.SERVER_INSTANCE_KEY))
    End Sub

    <Fact()> _
    Public Sub SqlServerLoginListsTheDatabases()
        ' This overload logs in with a SQL Server user name and password.
        Dim helper As SmoHelper = SmoHelper.CreateSmoHelper("LOCALHOST\SQLEXPRESS", "docuser", "secret")
        Assert.Equal(New String() {"Shop"}, helper.Databases)
    End Sub

    <Fact()> _
    Public Sub WrongPasswordOrUnknownServerIsRefused()
        Dim wrongPassword As SmoHelper = SmoHelper.CreateSmoHelper("LOCALHOST\SQLEXPRESS", "docuser", "wrong")
        ' The wrong password fails only when Databases is read, not when the helper is created,
        ' and the exception message names the login.
        Assert.Contains("docuser", Assert.Throws(Of ConnectionFailureException)(Function() wrongPassword.Databases).Message)
        ' With only a server name, this overload uses Windows authentication, and the message for
        ' an unknown server names that server.
        Dim unknownServer As SmoHelper = SmoHelper.CreateSmoHelper("NOSUCHSERVER")
        Assert.Contains("NOSUCHSERVER", Assert.Throws(Of ConnectionFailureException)(Function() unknownServer.Databases).Message)
    End Sub
End Class
