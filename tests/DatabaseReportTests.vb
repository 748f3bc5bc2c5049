Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The sample database documented once, as the main form does it: SmoHelper connects with
''' Windows authentication and DatabaseReport writes into a new folder, reporting progress.
''' </summary>
Public Class SampleDocumentation
    ''' <summary>
    ''' A new GUID-named folder under the temp path keeps each run's output apart from earlier runs
    ''' and from other test processes.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "docs-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Collects each name raised by ObjectReportGenerated, in the order the events arrive; the
    ''' first test compares this sequence entry by entry.
    ''' </summary>
    Public ReadOnly Progress As New List(Of String)

    ''' <summary>
    ''' xUnit builds this fixture once for DatabaseReportTests, so every test in that class reads
    ''' the pages of a single Generate call.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim report As New DatabaseReport(SmoHelper.CreateSmoHelper("LOCALHOST\SQLEXPRESS").GetSmoDatabase("Shop"))
        ' The handler has to be attached before Generate runs, or the progress list stays empty.
        AddHandler report.ObjectReportGenerated, AddressOf Progress.Add
        report.Generate(Folder)
    End Sub

    ''' <summary>
    ''' A missing page raises an exception from File.ReadAllText, which fails the calling test.
    ''' </summary>
    Public Function Page(ByVal fileName As String) As String
        Return File.ReadAllText(Path.Combine(Folder, fileName))
    End Function
End Class

Public Class DatabaseReportTests
    Implements IClassFixture(Of SampleDocumentation)

    ''' <summary>
    ''' Each mark closes the previous cell and opens a centred one, so a row is matched as its name
    ''' followed by one CELL-prefixed mark per column.
    ''' </summary>
    Private Const CELL As String = "</TD><TD class=""centered"">"
    Private Const NO_MARK As String = CELL & "&nbsp;"
    ''' <summary>
    ''' The image markup must match the generated attributes exactly, because assertions compare
    ''' whole substrings.
    ''' </summary>
    Private Const GRANTED As String = CELL & "<IMG src=""check-a.gif"" alt=""Execute Allowed"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />"
    Private Const DENIED As String = CELL & "<IMG src=""denied.gif"" alt=""Execute Denied"" width=""8"" height=""8"" border=""0"" align=""absmiddle"" />"

    Private ReadOnly _docs As SampleDocumentation

    Public Sub New(ByVal docs As SampleDocumentation)
        _docs = docs
    End Sub

    <Fact()> _
    Public Sub GenerateWritesEveryPageWithItsObjectAndSql()
        For Each fileName As String In New String() {"index.html", "menu.html", "doi.html", "dbi.html", "tables.html", "views.html", "triggers.html", "storedprocs.html", "udf.html", "datatypes.html", "defaults.html", "rules.html", "users.html", "roles.html"}
            Assert.True(File.Exists(Path.Combine(_docs.Folder, fileName)), fileName)
        Next
        ' Each key is the object name shown in the page heading, and its value is the opening of
        ' the script shown in that page's PRE block.
        Dim scripts As New Dictionary(Of String, String) From {
            {"dbo.Customers", "CREATE TABLE [dbo].[Customers]("}, {"dbo.Orders", "CREATE TABLE [dbo].[Orders]("},
            {"dbo.Audit Log", "CREATE TABLE [dbo].[Audit Log]("}, {"dbo.vCustomerOrders", "CREATE VIEW [dbo].[vCustomerOrders]"},
            {"dbo.uspCustomerOrders", "CREATE PROCEDURE [dbo].[uspCustomerOrders]"}, {"dbo.fnOrderTotal", "CREATE FUNCTION [dbo].[fnOrderTotal]"},
            {"dbo.fnCustomerOrders", "CREATE FUNCTION [dbo].[fnCustomerOrders]"}, {"db_owner", "CREATE ROLE [db_owner]"},
            {"db_datareader", "CREATE ROLE [db_datareader]"}, {"SalesRole", "CREATE ROLE [SalesRole]"},
            {"dbo.Quantity", "CREATE TYPE [dbo].[Quantity] FROM [int] NOT NULL"},
            {"dbo.rQuantity", "CREATE RULE [dbo].[rQuantity] AS"}, {"dbo.dfZero", "CREATE DEFAULT [dbo].[dfZero] AS"},
            {"dbo", "CREATE USER [dbo] FOR LOGIN [sa]"}, {"webuser", "CREATE USER [webuser] FOR LOGIN [webuser]"},
            {"reporter", "CREATE USER [reporter] FOR LOGIN [reporter]"},
            {"trgOrders Audit", "CREATE TRIGGER [dbo].[trgOrders Audit]"}, {"trgCustomerOrdersInsert", "CREATE TRIGGER [dbo].[trgCustomerOrdersInsert]"}}
        For Each objectPage As KeyValuePair(Of String, String) In scripts
            ' Spaces in a name become "+" in its file name, so "dbo.Audit Log" is read from
            ' "dbo.Audit+Log.html".
            Dim html As String = _docs.Page(objectPage.Key.Replace(" ", "+") & ".html")
            Assert.Contains("&nbsp;" & objectPage.Key & "</DIV>", html)
            Assert.Contains("<PRE>" & objectPage.Value, html)
        Next
        ' Each object but the triggers reports its progress once, in the order Generate documents them.
        Dim expected As List(Of String) = New List(Of String)(scripts.Keys).FindAll(Function(name) Not name.StartsWith("trg"))
        ' One more entry is expected right after reporter, for an object that has no page listed
        ' above.
        expected.Insert(expected.IndexOf("reporter") + 1, "LIBRARY\ann")
        ' Assert.Equal compares the two lists position by position, so both the names and their
        ' order must match.
        Assert.Equal(expected, _docs.Progress)
    End Sub

    <Fact()> _
    Public Sub TableScriptPutsEachIndexOnItsOwnLine()
        ' The CRLF on both sides of the ALTER TABLE line shows that the index statement is written
        ' as a line of its own, after the table's ON [PRIMARY].
        Assert.Contains(") ON [PRIMARY]" & vbCrLf & "ALTER TABLE [dbo].[Customers] ADD CONSTRAINT [PK_Customers] PRIMARY KEY CLUSTERED ([CustomerId] ASC)" & vbCrLf, _docs.Page("dbo.Customers.html"))
    End Sub

    <Fact()> _
    Public Sub SystemObjectsAreSkipped()
        Assert.False(File.Exists(Path.Combine(_docs.Folder, "dbo.dtproperties.html")))
        Assert.False(File.Exists(Path.Combine(_docs.Folder, "dbo.sp_upgraddiagrams.html")))
        ' The totals count only user objects: three tables and one procedure.
        Assert.Contains("Total: 3 table(s)", _docs.Page("tables.html"))
        Assert.Contains("Total: 1 stored procedure(s)", _docs.Page("storedprocs.html"))
        Assert.DoesNotContain("dtproperties", _docs.Page("menu.html"))
        ' Replace turns the "<TD>" before 3 into "</TD><TD>", giving "Tables</A></TD><TD>3</TD>".
        Assert.Contains("<A href=""tables.html"">Tables</A><TD>3</TD>".Replace("<TD>", "</TD><TD>"), _docs.Page("doi.html"))
    End Sub

    <Fact()> _
    Public Sub IdentityBlockNamesTheIdentityColumnOrSaysThereIsNone()
        ' The cells after the column name are its seed and increment: Customers starts at 1 and
        ' Orders at 1000, both stepping by 1.
        Assert.Contains("<TR><TD>CustomerId</TD><TD>1</TD><TD>1</TD>", _docs.Page("dbo.Customers.html"))
        Assert.Contains("<TR><TD>OrderId</TD><TD>1000</TD><TD>1</TD>", _docs.Page("dbo.Orders.html"))
        Assert.Contains("<P>No identity column exists</P>", _docs.Page("dbo.Audit+Log.html"))
    End Sub

    <Fact()> _
    Public Sub PermissionTablesMarkGrantsAndDenials()
        Dim orders As String = _docs.Page("dbo.Orders.html")
        Assert.Contains("<TR><TH scope=""col"">User/Role</TH>", orders)
        ' The six cells follow the column order of the permission table: SalesRole has the first
        ' two marks granted and the rest empty.
        Assert.Contains("<TR><TD>SalesRole" & GRANTED & GRANTED & NO_MARK & NO_MARK & NO_MARK & NO_MARK & "</TD></TR>", orders)
        Assert.Contains("<TR><TD>webuser" & NO_MARK & NO_MARK & NO_MARK & DENIED & NO_MARK & NO_MARK & "</TD></TR>", orders)
        ' A grant with grant option that follows a denial is still a grant.
        Assert.Contains("<TR><TD>reporter" & GRANTED & NO_MARK & NO_MARK & NO_MARK & NO_MARK & NO_MARK & "</TD></TR>", orders)
        ' A user's page shows the same marks from the other side, with one row per object instead
        ' of one per user or role.
        Assert.Contains("<TR><TH scope=""col"">Object</TH>", _docs.Page("webuser.html"))
        Assert.Contains("<TR><TD>dbo.Orders" & NO_MARK & NO_MARK & NO_MARK & DENIED & NO_MARK & NO_MARK & "</TD></TR>", _docs.Page("webuser.html"))
        Assert.Contains("<TR><TD>dbo.uspCustomerOrders" & NO_MARK & NO_MARK & NO_MARK & NO_MARK & GRANTED & NO_MARK & "</TD></TR>", _docs.Page("SalesRole.html"))
        Assert.Contains("<P>No direct permissions defined</P>", _docs.Page("dbo.Audit+Log.html"))
    End Sub

    <Fact()> _
    Public Sub IndexTableMarksEveryIndexThatEnforcesUniqueness()
        Dim uniqueMark As String = CELL & "<IMG src=""check-a.gif"" alt=""Unique Index"""
        Dim customers As String = _docs.Page("dbo.Customers.html")
        ' The primary key row carries the unique mark directly after its key mark, so a primary
        ' key also counts as unique.
        Assert.Contains("alt=""Primary Key"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />" & uniqueMark, customers)
        ' A unique constraint and a unique index are both marked unique, with an empty primary key
        ' cell before the mark.
        Assert.Contains("<TR><TD>UQ_Customers_Email" & NO_MARK & uniqueMark, customers)
        Assert.Contains("<TR><TD>UX_Customers_Name" & NO_MARK & uniqueMark, customers)
        ' A non-unique index gets empty cells in both positions.
        Assert.Contains("<TR><TD>IX_Orders_Customer" & NO_MARK & NO_MARK, _docs.Page("dbo.Orders.html"))
    End Sub

    <Fact()> _
    Public Sub DatabaseInformationGivesSizeInMegabytes()
        ' Only the row label and the opening of its value cell are matched, because the size
        ' depends on the server.
        Assert.Contains("<TR><TD>Size MB</TD><TD>", _docs.Page("dbi.html"))
    End Sub

    <Fact()> _
    Public Sub EmptyIndexAndTriggerListsSayNoneExist()
        Dim auditLog As String = _docs.Page("dbo.Audit+Log.html")
        Assert.Contains("<P>No indexes exist.</P>", auditLog)
        ' These phrases are matched as written, so any change to the generated wording breaks the
        ' assertions.
        Assert.Contains("<P>No Triggers exists</P>", auditLog)
        ' A view page also carries the index block, and here it reports that the view has no
        ' indexes.
        Assert.Contains("<P>No indexes exist.</P>", _docs.Page("dbo.vCustomerOrders.html"))
        Assert.DoesNotContain("No indexes exist.", _docs.Page("dbo.Orders.html"))
        Assert.DoesNotContain("No Triggers exists", _docs.Page("dbo.Orders.html"))
    End Sub

    <Fact()> _
    Public Sub MenuEntriesAreSorted()
        Dim menu As String = _docs.Page("menu.html")
        ' The groups are tables, triggers and roles, and each is checked pair by pair for its
        ' order in the menu.
        For Each group As String() In New String()() {
                New String() {"dbo.Audit Log", "dbo.Customers", "dbo.Orders"},
                New String() {"trgCustomerOrdersInsert", "trgOrders Audit"},
                New String() {"db_datareader", "db_owner", "SalesRole"}}
            For i As Integer = 1 To group.Length - 1
                ' SalesRole must come after db_owner, so the order ignores case: an ordinal
                ' comparison would put the capital S before the lowercase d.
                Assert.True(menu.IndexOf(">" & group(i - 1) & "</A>") < menu.IndexOf(">" & group(i) & "</A>"), group(i - 1) & " before " & group(i))
            Next
        Next
    End Sub

    <Fact()> _
    Public Sub StyleSheetAndIconsAreWrittenAndOverviewAndListLinksOpen()
        ' Only a non-zero length is checked for each support file, not its content.
        For Each fileName As String In New String() {"style.css", "tables.gif", "column.gif", "index.gif", "identity.gif", "check-a.gif", "sproc.jpg", "key.gif", "constraint.jpg", "user.jpg", "plus.gif", "minus.gif", "openbook.gif", "closedbook.gif", "document.gif", "blank.gif", "denied.gif", "role.gif", "view.gif", "udf.gif", "udt.gif"}
            Assert.True(New FileInfo(Path.Combine(_docs.Folder, fileName)).Length > 0, fileName)
        Next
        ' Each href is read as a browser reads it, its %XX decoded, before the file is looked up.
        For Each listPage As String In New String() {"menu.html", "doi.html", "tables.html", "views.html", "triggers.html", "storedprocs.html", "udf.html", "datatypes.html", "defaults.html", "rules.html", "users.html", "roles.html"}
            ' Quotes and colons are excluded from the captured href, so links carrying a scheme
            ' such as http: are not looked up as local files.
            For Each link As Match In Regex.Matches(_docs.Page(listPage), "href=""([^"":]+)""")
                ' UnescapeDataString decodes %XX sequences but leaves "+" unchanged, so
                ' "dbo.Audit+Log.html" still names the file on disk.
                Assert.True(File.Exists(Path.Combine(_docs.Folder, Uri.UnescapeDataString(link.Groups(1).Value))), listPage & ": " & link.Groups(1).Value)
            Next
        Next
    End Sub
End Class
