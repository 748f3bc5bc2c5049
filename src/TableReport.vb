' Builds the HTML documentation page for one SMO table. It appends each section in turn to the
' shared _pageHtml builder inherited from BaseReport, and also creates and generates a separate
' TriggerReport for every trigger on the table. Generate sets the section order, wrapped between
' OpenDocument and CloseDocument, and then hands off to MyBase.Generate. One ordering rule
' matters: CreateColumnsBlock must run before CreateIdentityBlock, because it fills the identity
' column reference that the identity block prints.
Option Explicit On

Imports System.IO
Imports Microsoft.SqlServer.Management.Smo




Class TableReport
    Inherits BaseReport

#Region " Member Variables "
    ''' <summary>
    ''' The SMO table being documented; every block reads its properties and collections from this
    ''' one object.
    ''' </summary>
    Private _table As Table
    ''' <summary>
    ''' Kept so that each trigger's TriggerReport is created with the same save location as this
    ''' table's page.
    ''' </summary>
    Private _saveLocation As String = ""

#End Region

#Region " Constructors "
    ''' <summary>
    ''' Passes saveLocation to BaseReport as well as keeping its own copy, so the base class and the
    ''' trigger sub-reports share one target location.
    ''' </summary>
    Friend Sub New(ByVal smoTable As Table, ByVal saveLocation As String)
        MyBase.New(saveLocation)
        _table = smoTable
        ' Schema-qualified display name, for example schema "dbo" and table "Orders" give
        ' "dbo.Orders"; CreateHeader prints it as the page title.
        _objectName = _table.Schema & "." & _table.Name
        _saveLocation = saveLocation
    End Sub
#End Region

#Region " Create Html "

    '*************************************************************************
    'CreateHeader
    '
    '
    'Purpose : Generates the Table Header
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : 
    '
    'Called by : Generate
    '
    'Date   : 6/2/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Protected Overrides Sub CreateHeader()
        ' Title bar with the table icon, then the main DIV that the later blocks are appended
        ' inside.
        _pageHtml.Append("<DIV class=""header""><IMG src=""tables.gif"" alt=""Table Icon"" width=""15"" height=""14"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub
    '***********************************************************************

    '*************************************************************************
    'CreatePropertiesBlock
    '
    '
    'Purpose : Create the properites section of the HTML
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : 
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Protected Overrides Sub CreatePropertiesBlock()
        ' Two-column Name/Value grid; each row is START_ROW_HTML, label, START_COLUMN_HTML, value,
        ' END_ROW_HTML, so any new property row should keep that same five-step shape.
        _pageHtml.Append("<P class=""heading"">Table Properties</P>")

        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Table Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Owner")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The schema is shown as the owner, matching the schema part of _objectName.
        _pageHtml.Append(_table.Schema)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Non-string values such as the creation date and row count go through
        ' StringBuilder.Append overloads, so they print in their default ToString form.
        _pageHtml.Append(_table.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Located On")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_table.FileGroup)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Rows")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_table.RowCount)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Data Size KB")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The labels say KB; the numbers are written exactly as SMO returns them, with no unit
        ' conversion here.
        _pageHtml.Append(_table.DataSpaceUsed)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Index Size KB")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_table.IndexSpaceUsed)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateColumnHtml
    '
    '
    'Purpose : Standard HTML for each column in the table
    '
    'Effects : 
    '
    'Parameters : Column, is Identity
    '
    'Calls : 
    '
    'Called by : CreateColumnsBlock
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Private Sub CreateColumnHtml(ByVal smoColumn As Column, ByRef isIdentity As Boolean)
        ' Cleared on every call, so after the call the caller's flag reflects only this column and
        ' not one seen earlier.
        isIdentity = False
        ' The first cell holds marker icons; a column that is both a primary key and an identity
        ' gets both images, one after the other.
        _pageHtml.Append("<TR><TD class=""centered"">")

        ' primary ke indicator
        If smoColumn.InPrimaryKey = True Then
            _pageHtml.Append("<IMG src=""key.gif"" alt=""Primary Key"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />")
        End If

        ' identity indicator
        If smoColumn.Identity = True Then
            _pageHtml.Append("<IMG src=""identity.gif"" alt=""Identity"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />")
            isIdentity = True
        End If

        ' if neither, then put in a space
        If smoColumn.InPrimaryKey = False And smoColumn.Identity = False Then
            ' Fills the marker cell when neither icon was written, so the cell is never left
            ' empty.
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(START_COLUMN_HTML)

        ' Name
        _pageHtml.Append(smoColumn.Name)
        ' Closes the Name cell; the next START_COLUMN_HTML follows at once, which leaves the
        ' Description cell empty.
        _pageHtml.Append(START_COLUMN_HTML)

        ' Desc - Not Yet Available
        _pageHtml.Append(START_COLUMN_HTML)

        ' Data Type
        _pageHtml.Append(smoColumn.DataType.SqlDataType.ToString)
        _pageHtml.Append(START_COLUMN_HTML)

        ' Length
        Select Case smoColumn.DataType.SqlDataType
            ' Character types show their maximum length as stored, for example a varchar(50)
            ' column prints 50.
            Case SqlDataType.Char, SqlDataType.NChar, SqlDataType.NVarChar, _
                SqlDataType.NVarCharMax, SqlDataType.VarChar, SqlDataType.VarCharMax
                _pageHtml.Append(smoColumn.DataType.MaximumLength)

            ' Exact numeric types show precision and scale, for example a decimal(10,2) column
            ' prints "(10,2)".
            Case SqlDataType.Decimal, SqlDataType.Numeric
                _pageHtml.Append("(")
                _pageHtml.Append(smoColumn.DataType.NumericPrecision)
                _pageHtml.Append(",")
                _pageHtml.Append(smoColumn.DataType.NumericScale)
                _pageHtml.Append(")")

            Case Else
                ' Every other type, such as int or datetime, gets a blank Length cell.
                _pageHtml.Append("&nbsp;")
        End Select
        ' Closed by hand rather than through START_COLUMN_HTML so that the NULL cell gets the
        ' centered class, matching the centered NULL header in CreateColumnsBlock.
        _pageHtml.Append("</TD><TD class=""centered"">")

        ' Nullable
        If smoColumn.Nullable = True Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Nullable"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If
        _pageHtml.Append(START_COLUMN_HTML)

        ' Default
        ' NOTE:  This needs to be converted to a Smo.DefaultConstraint approach
        ' This should be targeted for SQL Ver 9.0 or higher!
        Try
            ' Reads the column's Default property first; if SMO throws
            ' PropertyCannotBeRetrievedException, the catch uses the DefaultConstraint text
            ' instead, or leaves the cell blank when the column has no constraint.
            _pageHtml.Append(smoColumn.Default)
        Catch exception As PropertyCannotBeRetrievedException
            ' Fallback path taken only after the exception above has been thrown.
            Dim smoDefault As DefaultConstraint = smoColumn.DefaultConstraint
            If smoDefault IsNot Nothing Then _pageHtml.Append(smoDefault.Text)
        End Try

        ' RowGUID
        _pageHtml.Append("</TD><TD class=""centered"">")
        ' The RowGUID and Computed cells each show a check image when true and a non-breaking
        ' space otherwise, in the same way as the Nullable cell.
        If smoColumn.RowGuidCol = True Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""RowGUID Column"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        ' Is This a Calculated Column
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoColumn.Computed = True Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Computed Column"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        ' Each row writes nine cells (markers, name, description, type, length, null, default,
        ' rowguid, computed) in the same order as the nine header cells in CreateColumnsBlock; the
        ' two lists must change together.
        _pageHtml.Append(END_ROW_HTML)
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateColumnsBlock
    '
    '
    'Purpose : Columns - Name, Desc, Data Type (Size), Identity, Primary Key, Nullable, Computed, RowGuid, Default
    '
    'Effects : 
    '
    'Parameters : Identity Column reference
    '
    'Calls :     CreateColumnHtml
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '10/22/2006 - Pass Identity Column reference back to caller
    '
    '*************************************************************************
    Private Sub CreateColumnsBlock(ByRef identityColumn As Column)
        ' Writes the header row, one row per column through CreateColumnHtml, then a total line,
        ' and returns the identity column through the ByRef argument.
        _pageHtml.Append("<P class=""heading"">Columns</P>")

        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Column Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("&nbsp;")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Description")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Data Type")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        ' The header cell is closed explicitly so the NULL, RowGUIDCOL and Computed headers can
        ' open as centered TH elements that line up with the centered body cells.
        _pageHtml.Append("Length</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">NULL")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Default</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">RowGUIDCOL</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">Computed")
        _pageHtml.Append(END_HEADER_HTML)

        ' Identity Column Creation
        Dim isIdentity As Boolean = False
        ' isIdentity is refreshed for every column; if more than one column reports Identity, the
        ' last one in collection order is the one that is returned.
        For Each smoColumn As Column In _table.Columns
            CreateColumnHtml(smoColumn, isIdentity)
            If isIdentity = True Then
                identityColumn = smoColumn
            End If
        Next

        _pageHtml.Append(END_TABLE_HTML)
        _pageHtml.Append("<P>Total: ")
        ' Counts every column in the table collection, so it matches the number of rows written
        ' above.
        _pageHtml.Append(_table.Columns.Count)
        _pageHtml.Append(" column(s)</P>")
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateIdentityBlock
    '
    '
    'Purpose : Include identity column information if the table has an identity column
    '
    'Effects : 
    '
    'Parameters : Identity Column
    '
    'Calls :     
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Public Sub CreateIdentityBlock(ByVal identityColumn As Column)
        ' Takes the reference filled by CreateColumnsBlock; the caller's initial Nothing stays
        ' Nothing when no column was flagged.
        _pageHtml.Append("<P class=""heading"">Indentity Column</P>")

        ' A table with no identity column still gets the heading, followed by a one-line message
        ' instead of a grid.
        If identityColumn Is Nothing Then
            _pageHtml.Append("<P>No identity column exists</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Identity Properties"">")
            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Seed")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Increment</TH>")
            _pageHtml.Append("<TH scope=""col"" class=""centered"">Not for Replication")
            _pageHtml.Append(END_HEADER_HTML)
            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append(identityColumn.Name)
            _pageHtml.Append(START_COLUMN_HTML)
            ' Seed and increment are appended as SMO returns them, for example seed 1 and
            ' increment 1 for a typical identity.
            _pageHtml.Append(identityColumn.IdentitySeed)
            _pageHtml.Append(START_COLUMN_HTML)
            _pageHtml.Append(identityColumn.IdentityIncrement)
            _pageHtml.Append(START_COLUMN_HTML)
            If identityColumn.NotForReplication = True Then
                _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Not For Replication"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
            Else
                _pageHtml.Append("&nbsp;")
            End If
            _pageHtml.Append(END_ROW_HTML)
            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateCheckHtml
    '
    '
    'Purpose : Check Constraint Html
    '
    'Effects : 
    '
    'Parameters : Check Constraint
    '
    'Calls :    
    '
    'Called by : CreateCheckBlock
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Private Sub CreateCheckHtml(ByVal smoCheck As Check)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoCheck.Name)
        _pageHtml.Append(START_COLUMN_HTML)
        ' The expression is HTML-encoded because constraint text often contains comparison
        ' operators, for example ([Qty]>(0)) is written as ([Qty]&gt;(0)).
        _pageHtml.Append(System.Web.HttpUtility.HtmlEncode(smoCheck.Text))
        _pageHtml.Append(END_ROW_HTML)
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateCheckBlock
    '
    '
    'Purpose : Include a list of all Check Constraints
    '          Name, Expression
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls :   CreateCheckHtml
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Private Sub CreateCheckBlock()
        _pageHtml.Append("<P class=""heading"">Check Constraints</P>")

        ' An empty Checks collection produces the message in place of an empty table, and
        ' CreateCheckHtml is not called at all.
        If _table.Checks.Count = 0 Then
            _pageHtml.Append("<P>No check constraints exists</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Check Constraints"">")
            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Expression")
            _pageHtml.Append(END_HEADER_HTML)

            Dim smoCheck As Check
            ' One Name/Expression row per check constraint, in collection order.
            For Each smoCheck In _table.Checks
                CreateCheckHtml(smoCheck)
            Next

            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateTriggerHtml
    '
    '
    'Purpose : The Html for the Translated Trigger List
    '
    'Effects : 
    '
    'Parameters : Trigger
    '
    'Calls :     
    '
    'Called by : CreateTriggerBlock
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '
    '*************************************************************************
    Private Sub CreateTriggerHtml(ByVal smoTrigger As Trigger)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoTrigger.Name)
        ' The Insert, Delete and Update cells are centered and show a check image or a blank,
        ' matching the three centered headers in CreateTriggerBlock.
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoTrigger.Insert = True Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Insert Trigger"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoTrigger.Delete = True Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Delete Trigger"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoTrigger.Update = True Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Update Trigger"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(END_ROW_HTML)
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateTriggerBlock
    '
    '
    'Purpose : Create a list of triggers and a report for each trigger
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : CreateTriggerHtml, TriggerReport.Generate
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Private Sub CreateTriggerBlock()
        _pageHtml.Append("<P class=""heading"">Triggers</P>")

        ' With no triggers, only the message is written and no TriggerReport pages are produced.
        If _table.Triggers.Count = 0 Then
            _pageHtml.Append("<P>No Triggers exists</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Triggers"">")
            _pageHtml.Append(START_HEADER_HTML)
            ' Only the first header cell uses the standard style; the other three are opened as
            ' centered TH elements so they line up with the centered flag cells in
            ' CreateTriggerHtml.
            _pageHtml.Append("Name</TH>" & "<TH scope=""col"" class=""centered"">Insert</TH>" & "<TH scope=""col"" class=""centered"">Delete</TH>" & _
                            "<TH scope=""col"" class=""centered"">Update")
            _pageHtml.Append(END_HEADER_HTML)

            Dim smoTrigger As Trigger
            Dim objectReport As TriggerReport
            For Each smoTrigger In _table.Triggers
                CreateTriggerHtml(smoTrigger)
                ' For each trigger, its summary row is added to this page and its own report is
                ' generated immediately, at the same save location, before the loop moves on to
                ' the next trigger.
                objectReport = New TriggerReport(smoTrigger, _saveLocation)
                objectReport.Generate()
            Next

            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateForeignKeyHtml
    '
    '
    'Purpose : Generate Html for each foreign key
    '
    'Effects : 
    '
    'Parameters : Foreign Key
    '
    'Calls : 
    '
    'Called by : CreateForeignKeyBlock
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '
    '*************************************************************************
    Private Sub CreateForeignKeyHtml(ByVal smoKey As ForeignKey)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoKey.Name)
        _pageHtml.Append(START_COLUMN_HTML)

        Dim isFirstColumn As Boolean = True
        ' Column names are joined with ", " and no separator comes before the first, for example
        ' CustomerId and RegionId print as "CustomerId, RegionId".
        For Each fkColumn As ForeignKeyColumn In smoKey.Columns
            If isFirstColumn = True Then
                isFirstColumn = False
            Else
                _pageHtml.Append(", ")
            End If
            _pageHtml.Append(fkColumn.Name)
        Next

        _pageHtml.Append(START_COLUMN_HTML)
        ' Written as schema.table, in the same form as this page's own title, for example
        ' "dbo.Customers".
        _pageHtml.Append(smoKey.ReferencedTableSchema & "." & smoKey.ReferencedTable)

        _pageHtml.Append(START_COLUMN_HTML)
        ' The name of the key in the referenced table that this foreign key points to.
        _pageHtml.Append(smoKey.ReferencedKey)

        _pageHtml.Append(END_ROW_HTML)
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateForeignKeyBlock
    '
    '
    'Purpose : Create a list of the foreign keys
    '          Name, Columns, Ref Table, Ref Key 
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : CreateForeignKeyHtml 
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Private Sub CreateForeignKeyBlock()
        _pageHtml.Append("<P class=""heading"">Foreign Keys</P>")
        ' With no foreign keys, the message replaces the table and CreateForeignKeyHtml is never
        ' called.
        If _table.ForeignKeys.Count = 0 Then
            _pageHtml.Append("<P>No Foreign Keys exists</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Foreign Key Constraints"">")
            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Columns")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Referenced Table")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Referenced Key")
            _pageHtml.Append(END_HEADER_HTML)

            Dim key As ForeignKey

            For Each key In _table.ForeignKeys
                CreateForeignKeyHtml(key)
            Next
            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub
    '********************************************************************************

    '***********************************************************************
    'Generate
    '
    '
    'Purpose : Generates a Table Report
    '
    'Effects : Saves a file to disk
    '
    'Calls :    CreateHeader, CreatePropertiesBlock, CreateColumnsBlock,
    '           CreateIdentityBlock, CreateCheckBlock, GenerateIndexBlock,
    '           CreateTriggerBlock, CreateForeignKeyBlock,
    '           GeneratePermissionBlock, GenerateScriptBlock
    '
    'Called by : WriteHtmlSummary
    '
    'Date   : 06/02/05
    '
    'Modification History:
    '10/22/2006 - Include IdentityBlock in the report
    '
    '
    '***************************************************
    Public Overloads Sub Generate()
        ' Starts as Nothing and is filled through ByRef only if a column with Identity set is
        ' found.
        Dim identityColumn As Column = Nothing
        OpenDocument()
        CreateHeader()
        CreatePropertiesBlock()
        ' Must come before CreateIdentityBlock, because it is the only place that sets
        ' identityColumn.
        CreateColumnsBlock(identityColumn)
        CreateIdentityBlock(identityColumn)
        CreateCheckBlock()
        ' Index, permission and script sections are built by BaseReport helpers from the table's
        ' indexes, object permissions and URN.
        GenerateIndexBlock(_table.Indexes)
        CreateTriggerBlock()
        CreateForeignKeyBlock()
        GeneratePermissionBlock(_table.EnumObjectPermissions(), BaseReport.PermissionType.ObjectView)
        ' SMO's Table.Parent is the Database and Database.Parent is the Server, so the script
        ' helper receives the server together with this table's URN.
        GenerateScriptBlock(_table.Parent.Parent, _table.Urn)
        CloseDocument()
        ' Called last, after CloseDocument, so the base class works on the complete page built by
        ' the steps above.
        MyBase.Generate()
    End Sub
    '***********************************************************************

#End Region

End Class
