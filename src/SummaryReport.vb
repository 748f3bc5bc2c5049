' Builds a set of linked HTML summary pages for one SQL Server database read through SMO: a top
' page of object counts and ten list pages, one each for tables, views, triggers, stored
' procedures, functions, user-defined datatypes, defaults, rules, users and roles. The constructor
' builds every nested list report up front from the database's collections. Generate then writes
' the top page and calls each nested report's Generate in turn. Every report runs the same steps:
' OpenDocument, CreateHeader, CreatePropertiesBlock, CloseDocument, then the base Generate. One
' trigger list is shared across reports: the table and view pages fill it as they walk non-system
' objects, and the trigger page sorts and lists it, so the order of their calls is fixed.
Imports Microsoft.SqlServer.Management.Smo

''' <summary>
''' The top-level report for one database. It owns the ten nested list reports and the trigger list
''' they share, and its own page uses FILENAME as its _objectName. The nested classes are Private,
''' so nothing outside this class can build or run them directly.
''' </summary>
Friend Class SummaryReport
    Inherits BaseReport
#Region "Variable declarations and Constants - SummaryReport.vb"
    ''' <summary>
    ''' Set once in the constructor and read by every count helper and by
    ''' InitialiseObjectSummaryReports. Counts are taken from its collections each time the page is
    ''' generated, not stored at construction.
    ''' </summary>
    Private _database As Microsoft.SqlServer.Management.Smo.Database

    ''' <summary>
    ''' Created empty here and passed to the table, view and trigger reports, in that order, by
    ''' GenerateObjectSummaryReports. The first two append the triggers of each non-system table and
    ''' view, and the trigger report sorts and prints the result. All three work on this same List
    ''' object, not on copies of it.
    ''' </summary>
    Private _triggers As New List(Of Trigger)
    ''' <summary>
    ''' One nested report per object kind. Each is Nothing until the constructor has run
    ''' InitialiseObjectSummaryReports, and each is run once per call by
    ''' GenerateObjectSummaryReports.
    ''' </summary>
    Private _tableSummaryReport As TableSummaryReport
    Private _viewSummaryReport As ViewSummaryReport
    Private _triggerSummaryReport As TriggerSummaryReport
    Private _storedProcedureSummaryReport As StoredProcedureSummaryReport
    Private _functionSummaryReport As FunctionSummaryReport
    Private _datatypeSummaryReport As DatatypeSummaryReport
    Private _defaultSummaryReport As DefaultSummaryReport
    Private _ruleSummaryReport As RuleSummaryReport
    Private _userSummaryReport As UserSummaryReport
    Private _roleSummaryReport As RoleSummaryReport

    ''' <summary>
    ''' Becomes this report's _objectName. Each nested report has its own FILENAME constant in the
    ''' same role, and those names match the hrefs written in CreatePropertiesBlock.
    ''' </summary>
    Private Const FILENAME As String = "doi"
#End Region

#Region "Private SummaryReport methods"
    ''' <summary>
    ''' Gives each nested report the matching SMO collection from _database and the same save
    ''' location. The trigger report gets only the database name, because it has no SMO collection
    ''' of its own whose Parent it could read. Its triggers arrive later, through its Generate
    ''' argument.
    ''' </summary>
    Private Sub InitialiseObjectSummaryReports(ByVal saveLocation As String)
        _tableSummaryReport = New TableSummaryReport(_database.Tables, saveLocation)
        _viewSummaryReport = New ViewSummaryReport(_database.Views, saveLocation)
        _triggerSummaryReport = New TriggerSummaryReport(_database.Name, saveLocation)
        _storedProcedureSummaryReport = New StoredProcedureSummaryReport(_database.StoredProcedures, saveLocation)
        _functionSummaryReport = New FunctionSummaryReport(_database.UserDefinedFunctions, saveLocation)
        _datatypeSummaryReport = New DatatypeSummaryReport(_database.UserDefinedDataTypes, saveLocation)
        _defaultSummaryReport = New DefaultSummaryReport(_database.Defaults, saveLocation)
        _ruleSummaryReport = New RuleSummaryReport(_database.Rules, saveLocation)
        _userSummaryReport = New UserSummaryReport(_database.Users, saveLocation)
        _roleSummaryReport = New RoleSummaryReport(_database.Roles, saveLocation)
    End Sub
#End Region

#Region "Constructor - SummaryReport.vb"
    ''' <summary>
    ''' _database is set before InitialiseObjectSummaryReports because that method reads its
    ''' collections. _objectName is assigned after MyBase.New, so the base constructor runs
    ''' before it is set.
    ''' </summary>
    Friend Sub New( _
        ByVal smoDatabase As Microsoft.SqlServer.Management.Smo.Database, _
        ByVal saveLocation As String)

        MyBase.New(saveLocation)
        _database = smoDatabase
        _objectName = FILENAME

        InitialiseObjectSummaryReports(saveLocation)
    End Sub
#End Region

#Region "Protected methods - SummaryReport.vb"
    ''' <summary>
    ''' Writes the title as the database name followed by " Information", so a database named Sales
    ''' gives "Sales Information". It then opens a DIV with class main and leaves it open here for
    ''' the properties block that follows.
    ''' </summary>
    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header"">")
        _pageHtml.Append(_database.Name)
        _pageHtml.Append(" Information</DIV><BR/><DIV class=""main"">")

    End Sub

    ''' <summary>
    ''' Counts tables whose IsSystemObject is False, the same test TableSummaryReport uses, so this
    ''' number matches the Total line on that page. For example, five tables of which one is a
    ''' system table give 4.
    ''' </summary>
    Private Function GetTableCount() As Integer
        Dim count As Integer = 0

        For Each smoTable As Table In _database.Tables
            If smoTable.IsSystemObject = False Then
                count = count + 1
            End If
        Next

        Return count
    End Function

    ''' <summary>
    ''' Counts only views with IsSystemObject False, the same filter ViewSummaryReport applies, so
    ''' the Views row and that page's Total line agree.
    ''' </summary>
    Private Function GetViewCount() As Integer
        Dim count As Integer = 0

        For Each smoView As View In _database.Views
            If smoView.IsSystemObject = False Then
                count = count + 1
            End If
        Next

        Return count
    End Function

    ''' <summary>
    ''' Sums the Triggers count of every non-system table and every non-system view. This mirrors
    ''' what the table and view reports add to the shared trigger list, so it matches the trigger
    ''' page total. A user table with two triggers and a user view with one give 3, and triggers on
    ''' system tables or views are left out.
    ''' </summary>
    Private Function GetTriggerCount() As Integer
        Dim count As Integer = 0

        For Each smoTable As Table In _database.Tables
            If smoTable.IsSystemObject = False Then
                count = count + smoTable.Triggers.Count
            End If
        Next
        For Each smoView As View In _database.Views
            If smoView.IsSystemObject = False Then
                count = count + smoView.Triggers.Count
            End If
        Next

        Return count
    End Function

    ''' <summary>
    ''' Counts non-system stored procedures with the same IsSystemObject test as
    ''' StoredProcedureSummaryReport, so both pages show the same figure.
    ''' </summary>
    Private Function GetStoredProcedureCount() As Integer
        Dim count As Integer = 0

        For Each smoStoredProcedure As StoredProcedure In _database.StoredProcedures
            If smoStoredProcedure.IsSystemObject = False Then
                count = count + 1
            End If
        Next

        Return count
    End Function

    ''' <summary>
    ''' Counts non-system user-defined functions with the same filter FunctionSummaryReport applies
    ''' when it writes its rows and total.
    ''' </summary>
    Private Function GetFunctionCount() As Integer
        Dim count As Integer = 0

        For Each smoFunction As UserDefinedFunction In _database.UserDefinedFunctions
            If smoFunction.IsSystemObject = False Then
                count = count + 1
            End If
        Next

        Return count
    End Function

    ''' <summary>
    ''' Writes a two-column table of object kind and total, with one row per kind. Each row puts a
    ''' link in the first cell and a count in the second, so every row needs exactly one
    ''' START_COLUMN_HTML between them to line up with the two headers. Each href is a nested
    ''' report's FILENAME plus .html, so renaming either side means renaming the other.
    ''' </summary>
    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Object Summary"">")

        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Objects")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Total")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""tables.html"">Tables</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(GetTableCount())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""views.html"">Views</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(GetViewCount())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""triggers.html"">Triggers</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The trigger total is computed here from tables and views, not from _triggers. This page
        ' is built before the nested reports run, so on the first Generate call that list is still
        ' empty.
        _pageHtml.Append(GetTriggerCount())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""storedprocs.html"">Stored Procedures</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(GetStoredProcedureCount())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""udf.html"">User Defined Functions</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(GetFunctionCount())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""datatypes.html"">Datatypes</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The last five kinds use the collection Count directly, with no IsSystemObject filter.
        ' This matches their nested pages, which also list and total every member of those
        ' collections.
        _pageHtml.Append(_database.UserDefinedDataTypes.Count)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""defaults.html"">Defaults</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Defaults.Count)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""rules.html"">Rules</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Rules.Count)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""users.html"">Users</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Users.Count)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("<A href=""roles.html"">Roles</A>")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Roles.Count)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
#End Region

#Region "Report generation - SummaryReport.vb"
#Region "Private methods - SummaryReport.vb"
    ''' <summary>
    ''' Order matters here. The table and view reports must run before the trigger report, because
    ''' they fill _triggers while they build their pages, and the trigger report only sorts and
    ''' prints what is already in the list. Running the trigger report first would give a page with
    ''' "Total: 0 trigger(s)". The remaining seven reports depend on nothing shared and could run in
    ''' any order.
    ''' </summary>
    Private Sub GenerateObjectSummaryReports()
        _tableSummaryReport.Generate(_triggers)
        _viewSummaryReport.Generate(_triggers)
        _triggerSummaryReport.Generate(_triggers)
        _storedProcedureSummaryReport.Generate()
        _functionSummaryReport.Generate()
        _datatypeSummaryReport.Generate()
        _defaultSummaryReport.Generate()
        _ruleSummaryReport.Generate()
        _userSummaryReport.Generate()
        _roleSummaryReport.Generate()
    End Sub
#End Region

#Region "Internal methods - SummaryReport.vb"
    ''' <summary>
    ''' The top page is finished and handed to the base Generate before any nested report runs. The
    ''' overridden header and properties steps write between OpenDocument and CloseDocument, so they
    ''' must keep that position.
    ''' </summary>
    Friend Overloads Sub Generate()
        OpenDocument()

        CreateHeader()
        CreatePropertiesBlock()

        CloseDocument()

        MyBase.Generate()

        GenerateObjectSummaryReports()
    End Sub
#End Region
#End Region

#Region "Nested object report classes"
    ''' <summary>
    ''' Lists non-system tables with owner, data and index space, creation date, column count and
    ''' row count. As a side effect of building that list, it appends the triggers of each listed
    ''' table to the shared list passed to Generate.
    ''' </summary>
    Private Class TableSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.TableSummaryReport"
        Private _tables As TableCollection
        ''' <summary>
        ''' Nothing until Generate assigns it. CreatePropertiesBlock adds to it, so that method must
        ''' only run through Generate.
        ''' </summary>
        Private _triggers As List(Of Trigger)
        Private Const FILENAME As String = "tables"
#End Region

#Region "Constructor - SummaryReport.TableSummaryReport"
        Friend Sub New( _
            ByVal smoTables As Microsoft.SqlServer.Management.Smo.TableCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _tables = smoTables
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.TableSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            ' Takes the database name from the collection's Parent. The CType assumes the
            ' collection belongs to a Database and throws an InvalidCastException at run time if
            ' it does not. A database named Sales gives the title "Sales Tables Information".
            _pageHtml.Append(CType(_tables.Parent, Database).Name & " Tables")
            _pageHtml.Append(" Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.TableSummaryReport"
        ''' <summary>
        ''' Writes one row, and the cells must line up one-for-one with the seven headers in
        ''' CreatePropertiesBlock. The link is the schema, a dot and the name, each URL-encoded
        ''' twice: Generate saves the page under the URL-encoded name, and a browser decodes the
        ''' link once before it looks for the file. Schema dbo and table Orders give
        ''' dbo.Orders.html, and a schema "my schema" is written as my%2bschema.
        ''' </summary>
        Private Sub GenerateTableListHtml(ByVal smoTable As Table)
            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoTable.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoTable.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoTable.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTable.Schema)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTable.DataSpaceUsed)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTable.IndexSpaceUsed)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTable.CreateDate)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTable.Columns.Count)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTable.RowCount)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        ''' <summary>
        ''' Writes the header row, then one row per non-system table, then a Total paragraph placed
        ''' after the table is closed.
        ''' </summary>
        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Table List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Data Size KB")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Index Size KB")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Creation Date")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Cols")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Rows")
            _pageHtml.Append(END_HEADER_HTML)


            ' Counts only the rows actually written, so the Total line always equals the number of
            ' rows above it and the Tables figure on the top page.
            Dim intTableCount As Integer = 0

            ' A single pass both writes rows and gathers triggers, so system tables are left out
            ' of the page, the total and the trigger list alike. With three user tables and two
            ' system tables, the page reads "Total: 3 table(s)".
            For Each smoTable As Table In _tables
                If smoTable.IsSystemObject = False Then
                    GenerateTableListHtml(smoTable)
                    ' Triggers are appended in collection order, and sorting happens later in the
                    ' trigger report. The list is only appended to, never replaced, so anything it
                    ' already holds is kept.
                    For Each smoTrigger As Trigger In smoTable.Triggers
                        _triggers.Add(smoTrigger)
                    Next
                    intTableCount = intTableCount + 1
                End If

            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(intTableCount)
            _pageHtml.Append(" table(s)</P>")
        End Sub
#End Region

        ''' <summary>
        ''' Stores the caller's list itself, so the triggers added during CreatePropertiesBlock land
        ''' in the list that SummaryReport later passes to the trigger report. This assignment must
        ''' come before CreatePropertiesBlock, which dereferences _triggers.
        ''' </summary>
        Friend Overloads Sub Generate(ByRef triggerList As System.Collections.Generic.List(Of Trigger))
            _triggers = triggerList

            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists non-system views with owner, schema-binding and encryption flags and creation date. It
    ''' appends each listed view's triggers to the shared list, after the ones the table report
    ''' added.
    ''' </summary>
    Private Class ViewSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.ViewSummaryReport"
        Private _views As ViewCollection
        ''' <summary>
        ''' Nothing until Generate sets it to the shared list, which by then already holds the table
        ''' triggers.
        ''' </summary>
        Private _triggers As List(Of Trigger)

        Private Const FILENAME As String = "views"
#End Region

#Region "Constructor - SummaryReport.ViewSummaryReport"
        Friend Sub New( _
            ByVal smoViews As Microsoft.SqlServer.Management.Smo.ViewCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _views = smoViews
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.ViewSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            ' The database name comes from the views collection's Parent, with the same cast as
            ' the table page, so a database Sales gives "Sales View Information".
            _pageHtml.Append(CType(_views.Parent, Database).Name & " View")
            _pageHtml.Append(" Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.ViewSummaryReport"
        ''' <summary>
        ''' Uses the same link scheme as the table page: schema, a dot and the name, each
        ''' URL-encoded twice. The row then writes name, owner, two flag cells and the creation
        ''' date, five cells for five headers.
        ''' </summary>
        Private Sub GenerateViewListHtml(ByVal smoView As View)
            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoView.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoView.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoView.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoView.Schema)
            ' Flag cells are opened centered. A false flag writes &nbsp; so the cell is never
            ' empty; each row still has the five cells the header declares.
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoView.IsSchemaBound Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Is Schema Bound"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoView.IsEncrypted Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Is Encrypted"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoView.CreateDate)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""View List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Schema Bound")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Encrypted")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Creation Date")
            _pageHtml.Append(END_HEADER_HTML)

            Dim intViewCount As Integer = 0

            ' Applies the same filter and side effect as the table loop. Each non-system view adds
            ' one row, one to the total, and all of its triggers to the shared list.
            For Each smoView As View In _views
                If smoView.IsSystemObject = False Then
                    GenerateViewListHtml(smoView)
                    For Each smoTrigger As Trigger In smoView.Triggers
                        _triggers.Add(smoTrigger)
                    Next
                    intViewCount = intViewCount + 1
                End If

            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(intViewCount)
            _pageHtml.Append(" view(s)</P>")
        End Sub
#End Region

        ''' <summary>
        ''' Assigns the shared list before building the page, since CreatePropertiesBlock appends
        ''' view triggers to it.
        ''' </summary>
        Friend Overloads Sub Generate(ByRef triggerList As System.Collections.Generic.List(Of Trigger))
            _triggers = triggerList

            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists the triggers gathered by the table and view reports, sorted by name. It does no
    ''' filtering of its own, so the page shows exactly what the shared list holds when Generate is
    ''' called.
    ''' </summary>
    Private Class TriggerSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.TriggerSummaryReport"
        Private _triggers As List(Of Trigger)
        ''' <summary>
        ''' Used only in the header. It starts as an empty string and is replaced by the constructor
        ''' argument.
        ''' </summary>
        Private _databaseName As String = ""

        Private Const FILENAME As String = "triggers"
#End Region

#Region "Constructor - SummaryReport.TriggerSummaryReport"
        Friend Sub New( _
            ByVal databaseName As String, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _databaseName = databaseName
            _objectName = FILENAME
        End Sub
#End Region

#Region "Private methods - SummaryReport.TriggerSummaryReport"
        ''' <summary>
        ''' The comparison passed to List.Sort. Nothing sorts before any trigger, and two Nothings
        ''' are equal. Otherwise it compares the names with String.CompareTo, which is
        ''' culture-sensitive, so trgAudit comes before trgBackup. Two triggers with the same name
        ''' on different tables compare equal, and List.Sort is not stable, so their relative order
        ''' is not guaranteed.
        ''' </summary>
        Private Shared Function CompareTriggerNames( _
            ByVal x As Trigger, _
            ByVal y As Trigger) _
            As Int32

            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.Name.CompareTo(y.Name)
                End If
            End If
        End Function
#End Region

#Region "Protected methods - SummaryReport.TriggerSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(_databaseName)
            _pageHtml.Append(" Trigger Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.TriggerSummaryReport"
        ''' <summary>
        ''' Writes one row of the trigger page. The link uses the trigger name only, with no
        ''' schema part, URL-encoded twice, so a trigger named trgAudit links to trgAudit.html.
        ''' </summary>
        Private Sub GenerateTriggerListHtml(ByVal smoTrigger As Trigger)
            ' Builds four cells to match the four headers: linked name, Instead Of flag, parent
            ' name and creation date.
            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoTrigger.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoTrigger.Name)
            _pageHtml.Append("</A>")
            ' The Instead Of cell is centered. It holds the check image only when InsteadOf is
            ' True and holds &nbsp; otherwise, so the cell never collapses.
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoTrigger.InsteadOf Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Instead Of"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append(START_COLUMN_HTML)
            ' Fills the parent cell by exact runtime type. A Table or View parent writes its bare
            ' name, without a schema. Any other parent type leaves the cell empty while the row
            ' still keeps its four cells. Because Is GetType tests for the exact type, a subclass
            ' of Table or View would also fall through to the empty case.
            If smoTrigger.Parent.GetType Is GetType(Table) Then
                _pageHtml.Append(CType(smoTrigger.Parent, Table).Name)
            ElseIf smoTrigger.Parent.GetType Is GetType(View) Then
                _pageHtml.Append(CType(smoTrigger.Parent, View).Name)
            End If
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoTrigger.CreateDate)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""View List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Instead Of")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Table/View")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Creation Date")
            _pageHtml.Append(END_HEADER_HTML)

            ' No IsSystemObject check is needed here. Filtering already happened when the table
            ' and view reports filled the list.
            For Each smoTrigger As Trigger In _triggers
                GenerateTriggerListHtml(smoTrigger)
            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            ' The total is the list length, which equals the number of rows written above because
            ' every entry gets a row.
            _pageHtml.Append(_triggers.Count)
            _pageHtml.Append(" trigger(s)</P>")
        End Sub
#End Region

        ''' <summary>
        ''' Sorts in place on the caller's list. ByVal passes a reference to the same List, so
        ''' afterwards SummaryReport's _triggers is in name order too. The sort must run before
        ''' CreatePropertiesBlock, which prints the triggers in list order.
        ''' </summary>
        Friend Overloads Sub Generate(ByVal smoTriggers As System.Collections.Generic.List(Of Trigger))
            _triggers = smoTriggers

            _triggers.Sort(AddressOf CompareTriggerNames)

            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists non-system stored procedures with owner, parameter count, startup and encryption flags
    ''' and creation date. Unlike the table and view reports, it reads and writes no shared state.
    ''' </summary>
    Private Class StoredProcedureSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.StoredProcedureSummaryReport"
        Private _storedProcedures As StoredProcedureCollection

        Private Const FILENAME As String = "storedprocs"
#End Region

#Region "Constructor - SummaryReport.StoredProcedureSummaryReport"
        Friend Sub New( _
            ByVal smoStoredProcedures As Microsoft.SqlServer.Management.Smo.StoredProcedureCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _storedProcedures = smoStoredProcedures
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.StoredProcedureSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_storedProcedures.Parent, Database).Name)

            _pageHtml.Append(" Stored Procedure Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.StoredProcedureSummaryReport"
        ''' <summary>
        ''' Writes six cells to match six headers: linked name, schema, parameter count, two
        ''' centered flag cells and creation date. The link follows the schema-dot-name,
        ''' double-encoded scheme used on the table page.
        ''' </summary>
        Private Sub GenerateProcedureListHtml( _
            ByVal smoProcedure As StoredProcedure)

            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoProcedure.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoProcedure.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoProcedure.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoProcedure.Schema)
            _pageHtml.Append(START_COLUMN_HTML)
            ' Parameters.Count is the number of declared parameters, so a procedure with no
            ' parameters shows 0.
            _pageHtml.Append(smoProcedure.Parameters.Count)
            _pageHtml.Append("</TD><TD class=""centered"">")
            ' The Startup cell gets a check image only for procedures flagged to run at server
            ' startup. Otherwise it gets &nbsp;, the same pattern as the other flag cells.
            If smoProcedure.Startup Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Startup"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoProcedure.IsEncrypted Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Is Encrypted"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoProcedure.CreateDate)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Stored Procedure List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Parameters")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Startup")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Encrypted")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Creation Date")
            _pageHtml.Append(END_HEADER_HTML)

            Dim intStoredProcedureCount = 0

            ' The same IsSystemObject filter as GetStoredProcedureCount, so the Total line here
            ' matches the Stored Procedures row on the top page.
            For Each smoStoredProcedure As StoredProcedure In _storedProcedures
                If smoStoredProcedure.IsSystemObject = False Then
                    GenerateProcedureListHtml(smoStoredProcedure)
                    intStoredProcedureCount = intStoredProcedureCount + 1
                End If

            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(intStoredProcedureCount)
            _pageHtml.Append(" stored procedure(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists non-system user-defined functions with owner, function type, three flags and creation
    ''' date, seven cells per row to match the seven headers.
    ''' </summary>
    Private Class FunctionSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.FunctionSummaryReport"
        Private _functions As UserDefinedFunctionCollection

        Private Const FILENAME As String = "udf"
#End Region

#Region "Constructor - SummaryReport.FunctionSummaryReport"
        Friend Sub New( _
            ByVal smoFunctions As Microsoft.SqlServer.Management.Smo.UserDefinedFunctionCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _functions = smoFunctions
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.FunctionSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_functions.Parent, Database).Name)
            _pageHtml.Append(" User Defined Function Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.FunctionSummaryReport"
        Private Sub GenerateFunctionListHtml( _
            ByVal smoFunction As UserDefinedFunction)

            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoFunction.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoFunction.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoFunction.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoFunction.Schema)
            _pageHtml.Append(START_COLUMN_HTML)
            ' FunctionType is an enum, so ToString writes the member's name rather than its
            ' number.
            _pageHtml.Append(smoFunction.FunctionType.ToString)
            ' Three centered flag cells follow in header order: schema bound, deterministic,
            ' encrypted. Each holds either the check image or &nbsp;.
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoFunction.IsSchemaBound Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Schema Bound"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoFunction.IsDeterministic Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Deterministic"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append("</TD><TD class=""centered"">")
            If smoFunction.IsEncrypted Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Is Encrypted"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoFunction.CreateDate)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""User Defined Function List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Type")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Schema Bound")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Deterministic")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Encrypted")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Creation Date")
            _pageHtml.Append(END_HEADER_HTML)

            Dim intFunctionCount = 0

            ' Filters on IsSystemObject, as GetFunctionCount does, so both totals stay equal.
            For Each smoFunction As UserDefinedFunction In _functions
                If smoFunction.IsSystemObject = False Then
                    GenerateFunctionListHtml(smoFunction)
                    intFunctionCount = intFunctionCount + 1
                End If

            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(intFunctionCount)
            _pageHtml.Append(" user defined function(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists every user-defined datatype with owner, base type, length, nullability and any bound
    ''' rule and default. There is no system-object filter, so the Total line is the collection
    ''' Count and agrees with the Datatypes row on the top page.
    ''' </summary>
    Private Class DatatypeSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.DatatypeSummaryReport"
        Private _datatypes As UserDefinedDataTypeCollection

        Private Const FILENAME As String = "datatypes"
#End Region

#Region "Constructor - SummaryReport.DatatypeSummaryReport"
        Friend Sub New( _
            ByVal smoDatatypes As Microsoft.SqlServer.Management.Smo.UserDefinedDataTypeCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _datatypes = smoDatatypes
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.DatatypeSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_datatypes.Parent, Database).Name)
            _pageHtml.Append(" User Defined Datatype Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.DatatypeSummaryReport"
        ''' <summary>
        ''' Seven cells per row, in header order: linked name, schema, base type, length, the
        ''' centered Allow Nulls flag, then rule and default.
        ''' </summary>
        Private Sub GenerateDatatypeListHtml( _
            ByVal smoDatatype As UserDefinedDataType)

            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoDatatype.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoDatatype.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoDatatype.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoDatatype.Schema)
            _pageHtml.Append(START_COLUMN_HTML)
            ' SystemType is the base type the datatype is built on, and Length is the length
            ' declared with it.
            _pageHtml.Append(smoDatatype.SystemType)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoDatatype.Length)
            _pageHtml.Append("</TD><TD class=""centered"">")
            ' Nullability is shown as a check image when Nullable is True, or &nbsp; when it is
            ' False.
            If smoDatatype.Nullable Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Nullable"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append(START_COLUMN_HTML)
            ' Rule and default are each written as schema, a dot and name, for example
            ' dbo.MyRule, and left blank when none is bound.
            If smoDatatype.Rule <> "" Then _pageHtml.Append(smoDatatype.RuleSchema & "." & smoDatatype.Rule)
            _pageHtml.Append(START_COLUMN_HTML)
            If smoDatatype.Default <> "" Then _pageHtml.Append(smoDatatype.DefaultSchema & "." & smoDatatype.Default)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""User Defined Datatype List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Type")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Length")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Allow Nulls")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Rule")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Default")
            _pageHtml.Append(END_HEADER_HTML)

            ' Every datatype gets a row, so the row count always equals the Count-based total
            ' written after the table.
            For Each smoDatatype As UserDefinedDataType In _datatypes
                GenerateDatatypeListHtml(smoDatatype)
            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(_datatypes.Count)
            _pageHtml.Append(" user defined datatype(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists every default object with its owner and text body, three cells per row to match the
    ''' Name, Owner and Value headers.
    ''' </summary>
    Private Class DefaultSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.DefaultSummaryReport"
        Private _defaults As DefaultCollection

        Private Const FILENAME As String = "defaults"
#End Region

#Region "Constructor - SummaryReport.DefaultSummaryReport"
        Friend Sub New( _
            ByVal smoDefaults As Microsoft.SqlServer.Management.Smo.DefaultCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _defaults = smoDefaults
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.DefaultSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_defaults.Parent, Database).Name)
            _pageHtml.Append(" Default Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.DefaultSummaryReport"
        Private Sub GenerateDefaultListHtml( _
            ByVal smoDefault As [Default])

            ' Uses the same double-encoded schema-dot-name link as the other schema-scoped pages,
            ' then writes the schema and TextBody into the Value cell.
            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoDefault.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoDefault.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoDefault.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoDefault.Schema)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoDefault.TextBody)
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Default List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Value")
            _pageHtml.Append(END_HEADER_HTML)

            ' Lists every member without filtering, so the Count-based total equals the number of
            ' rows and the Defaults figure on the top page.
            For Each smoDefault As [Default] In _defaults
                GenerateDefaultListHtml(smoDefault)
            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(_defaults.Count)
            _pageHtml.Append(" default(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists every rule object with owner and its expression text, three cells per row to match the
    ''' Name, Owner and Expression headers.
    ''' </summary>
    Private Class RuleSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.RuleSummaryReport"
        Private _rules As RuleCollection

        Private Const FILENAME As String = "rules"
#End Region

#Region "Constructor - SummaryReport.RuleSummaryReport"
        Friend Sub New( _
            ByVal smoRules As Microsoft.SqlServer.Management.Smo.RuleCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _rules = smoRules
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.RuleSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_rules.Parent, Database).Name)
            _pageHtml.Append(" Rule Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.RuleSummaryReport"
        Private Sub GenerateRuleListHtml( _
            ByVal smoRule As Rule)

            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoRule.Schema)))
            _pageHtml.Append(".")
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoRule.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoRule.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(smoRule.Schema)
            _pageHtml.Append(START_COLUMN_HTML)
            ' HTML-encodes the rule text so comparison operators display as text. A body of
            ' "@value < 10" is written as "@value &lt; 10" and cannot be read as the start of a
            ' tag.
            _pageHtml.Append(System.Web.HttpUtility.HtmlEncode(smoRule.TextBody))
            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Rule List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Expression")
            _pageHtml.Append(END_HEADER_HTML)

            ' Every rule is listed, and the total uses the collection Count, so both always agree.
            For Each smoRule As Rule In _rules
                GenerateRuleListHtml(smoRule)
            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(_rules.Count)
            _pageHtml.Append(" rule(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists every database user with its login and the roles it belongs to. Users are not filtered
    ''' by IsSystemObject, so every member of the collection is listed and counted.
    ''' </summary>
    Private Class UserSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.UserSummaryReport"
        Private _users As UserCollection

        Private Const FILENAME As String = "users"
#End Region

#Region "Constructor - SummaryReport.UserSummaryReport"
        Friend Sub New( _
            ByVal smoUsers As Microsoft.SqlServer.Management.Smo.UserCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _users = smoUsers
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.UserSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_users.Parent, Database).Name)
            _pageHtml.Append(" User Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.UserSummaryReport"
        Private Sub GenerateUserListHtml( _
            ByVal smoUser As User)

            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            ' User links use the user name only, with no schema part. UserReport URL-encodes the
            ' name and Generate encodes the file name again, so the link encodes it three times:
            ' a name containing a backslash is written with %25255c in the href.
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoUser.Name))))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoUser.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            ' The Login cell holds the user's Login property as it is, with no encoding.
            _pageHtml.Append(smoUser.Login)
            _pageHtml.Append(START_COLUMN_HTML)

            ' Joins role names with a comma and a space and no trailing separator. A user in
            ' db_owner and db_datareader gets "db_owner, db_datareader", and a user in no role
            ' gets an empty cell.
            Dim blnFirst As Boolean = True

            For Each roleName As String In smoUser.EnumRoles
                If blnFirst Then
                    blnFirst = False
                Else
                    _pageHtml.Append(", ")
                End If
                _pageHtml.Append(roleName)
            Next

            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""User List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Login")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Assigned Roles")
            _pageHtml.Append(END_HEADER_HTML)

            ' One row per user. The total after the table is the collection Count, so it matches
            ' both the row count and the Users row on the top page.
            For Each smoUser As User In _users
                GenerateUserListHtml(smoUser)
            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(_users.Count)
            _pageHtml.Append(" user(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class

    ''' <summary>
    ''' Lists every database role with its kind and members. The kind label comes from the two
    ''' message constants.
    ''' </summary>
    Private Class RoleSummaryReport
        Inherits BaseReport

#Region "Variable declarations and Constants - SummaryReport.RoleSummaryReport"
        Private _roles As DatabaseRoleCollection

        Private Const FILENAME As String = "roles"
        ''' <summary>
        ''' The labels for the Role Type column, chosen by IsFixedRole in GenerateRoleListHtml.
        ''' </summary>
        Private Const SYSTEM_MESSAGE As String = "System Role"
        Private Const USER_DEFINED_MESSAGE As String = "User Defined Role"
#End Region

#Region "Constructor - SummaryReport.RoleSummaryReport"
        Friend Sub New( _
            ByVal smoRoles As Microsoft.SqlServer.Management.Smo.DatabaseRoleCollection, _
            ByVal saveLocation As String)

            MyBase.New(saveLocation)
            _roles = smoRoles
            _objectName = FILENAME
        End Sub
#End Region

#Region "Protected methods - SummaryReport.RoleSummaryReport"
        Protected Overrides Sub CreateHeader()
            _pageHtml.Append("<DIV class=""header"">")
            _pageHtml.Append(CType(_roles.Parent, Database).Name)
            _pageHtml.Append(" Role Information</DIV><BR/><DIV class=""main"">")
        End Sub

#Region "Private methods - SummaryReport.RoleSummaryReport"
        Private Sub GenerateRoleListHtml( _
            ByVal smoRole As DatabaseRole)

            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append("<A href=""")
            ' Role links use the role name only, with no schema part, URL-encoded twice.
            _pageHtml.Append(System.Web.HttpUtility.UrlEncode(System.Web.HttpUtility.UrlEncode(smoRole.Name)))
            _pageHtml.Append(".html"">")
            _pageHtml.Append(smoRole.Name)
            _pageHtml.Append("</A>")
            _pageHtml.Append(START_COLUMN_HTML)
            ' IsFixedRole picks the label. Fixed roles such as db_owner show "System Role", and
            ' all others show "User Defined Role".
            If smoRole.IsFixedRole Then
                _pageHtml.Append(SYSTEM_MESSAGE)
            Else
                _pageHtml.Append(USER_DEFINED_MESSAGE)
            End If
            _pageHtml.Append(START_COLUMN_HTML)

            ' Joins member names the same way the user page joins role names, comma and space with
            ' no trailing separator. A role with no members gets an empty cell.
            Dim blnFirst As Boolean = True

            For Each username As String In smoRole.EnumMembers
                If blnFirst Then
                    blnFirst = False
                Else
                    _pageHtml.Append(", ")
                End If
                _pageHtml.Append(username)
            Next

            _pageHtml.Append(END_ROW_HTML)
        End Sub
#End Region

        Protected Overrides Sub CreatePropertiesBlock()
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Role List"">")

            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Role Type")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Members")
            _pageHtml.Append(END_HEADER_HTML)

            ' Every role is listed, including fixed ones, and the total uses the collection Count,
            ' so it matches the Roles row on the top page.
            For Each smoRole As DatabaseRole In _roles
                GenerateRoleListHtml(smoRole)
            Next

            _pageHtml.Append(END_TABLE_HTML)
            _pageHtml.Append("<P>Total: ")
            _pageHtml.Append(_roles.Count)
            _pageHtml.Append(" role(s)</P>")
        End Sub
#End Region

        Friend Overloads Sub Generate()
            OpenDocument()

            CreateHeader()
            CreatePropertiesBlock()

            CloseDocument()

            MyBase.Generate()
        End Sub
    End Class
#End Region
End Class
