' Builds an HTML report page for one view and also writes a separate trigger report for each
' trigger on it. Generate appends the sections in page order into the shared page buffer: header,
' properties, columns, indexes, triggers, permissions and the creation script. It then closes the
' document and passes on to the base report, so the order of calls is the order on the page.
Imports Microsoft.SqlServer.Management.Smo

Class ViewReport
    Inherits BaseReport

    Dim _view As View
    ''' <summary>
    ''' Kept so that each trigger report written from the trigger block goes to the same location as
    ''' this view's report.
    ''' </summary>
    Dim _saveLocation As String = ""

    Public Sub New(ByVal smoView As View, ByVal saveLocation As String)
        MyBase.New(saveLocation)

        _view = smoView
        ' The header name is schema-qualified, for example dbo.MyView.
        _objectName = _view.Schema + "." + _view.Name
        _saveLocation = saveLocation
    End Sub

    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header""><IMG src=""view.gif"" alt=""View Icon"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub
    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">View Properties</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""View Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Owner")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_view.Schema)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_view.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        'Date last modified works for SQL Server 2005 only
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Date Last Modified")
        _pageHtml.Append(START_COLUMN_HTML)
        ' If the server does not expose this property, SMO raises UnknownPropertyException and the
        ' cell shows the unavailable message instead of failing the report.
        Try
            _pageHtml.Append(_view.DateLastModified)
        Catch ex As UnknownPropertyException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        End Try
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Encrypted")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_view.IsEncrypted.ToString)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Indexable")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_view.IsIndexable)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
    ''' <summary>
    ''' Writes one table row per column with eight cells matching the headers in CreateColumnsBlock,
    ''' so adding a header needs a matching cell here, kept in the same position.
    ''' </summary>
    Private Sub CreateColumnHtml(ByVal smoColumn As Column)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoColumn.Name)

        _pageHtml.Append(START_COLUMN_HTML)

        ' The second cell opener right after the name leaves the Description cell empty.
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(smoColumn.DataType.SqlDataType.ToString)
        _pageHtml.Append(START_COLUMN_HTML)
        ' Character types show their maximum length, and decimal and numeric show precision and
        ' scale, so decimal(10,2) shows (10,2). Other types get a non-breaking space so the cell
        ' does not collapse.
        Select Case smoColumn.DataType.SqlDataType
            Case SqlDataType.Char, SqlDataType.NChar, SqlDataType.NVarChar, SqlDataType.NVarCharMax, SqlDataType.VarChar, SqlDataType.VarCharMax

                _pageHtml.Append(smoColumn.DataType.MaximumLength)
            Case SqlDataType.Decimal, SqlDataType.Numeric
                _pageHtml.Append("(")
                _pageHtml.Append(smoColumn.DataType.NumericPrecision)
                _pageHtml.Append(",")
                _pageHtml.Append(smoColumn.DataType.NumericScale)
                _pageHtml.Append(")")
            Case Else
                _pageHtml.Append("&nbsp;")
        End Select

        _pageHtml.Append("</TD><TD class=""centered"">")
        ' Boolean columns show a check image when set and a non-breaking space otherwise; the same
        ' pattern serves RowGUIDCOL and Computed.
        If smoColumn.Nullable Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Nullable"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(START_COLUMN_HTML)

        ' If the Default property cannot be retrieved, the text of the column's default constraint
        ' is shown instead, or nothing when there is no constraint.
        Try
            _pageHtml.Append(smoColumn.Default)
        Catch ex As PropertyCannotBeRetrievedException
            Dim constraint As DefaultConstraint = smoColumn.DefaultConstraint
            If constraint IsNot Nothing Then _pageHtml.Append(constraint.Text)
        End Try

        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoColumn.RowGuidCol Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""RowGUID Column"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoColumn.Computed Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Computed Column"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(END_ROW_HTML)
    End Sub
    ''' <summary>
    ''' Where the next header cell is centered, the markup is written inline instead of using
    ''' PARTITION_HEADER_HTML.
    ''' </summary>
    Private Sub CreateColumnsBlock()
        _pageHtml.Append("<P class=""heading"">Columns</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Column Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Description")

        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Data Type")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Length</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">NULL")

        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Default</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">RowGUIDCOL</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">Computed")
        _pageHtml.Append(END_HEADER_HTML)

        For Each smoColumn As Column In _view.Columns
            CreateColumnHtml(smoColumn)
        Next
        _pageHtml.Append(END_TABLE_HTML)
        _pageHtml.Append("<P>Total: ")
        ' The total is read from the same collection that the loop walked, so it matches the
        ' number of rows written above.
        _pageHtml.Append(_view.Columns.Count)
        _pageHtml.Append(" column(s)</P>")
    End Sub
    Private Sub CreateTriggerHtml(ByVal smoTrigger As Trigger)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoTrigger.Name)
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoTrigger.Insert Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Insert Trigger"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoTrigger.Delete Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Delete Trigger"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoTrigger.Update Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Update Trigger"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(END_ROW_HTML)
    End Sub
    Private Sub CreateTriggerBlock()
        _pageHtml.Append("<P class=""heading"">Triggers</P>")
        ' With no triggers a sentence replaces the table, so no empty table is written.
        If _view.Triggers.Count = 0 Then
            _pageHtml.Append("<P>No Triggers exists</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Check Constraints"">")
            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Name</TH><TH scope=""col"" class=""centered"">Insert</TH><TH scope=""col"" class=""centered"">Delete</TH><TH scope=""col"" class=""centered"">Update")
            _pageHtml.Append(END_HEADER_HTML)
            For Each smoTrigger As Trigger In _view.Triggers
                CreateTriggerHtml(smoTrigger)
                ' Each trigger also gets its own report written to the saved location, generated
                ' while this page is still being built.
                Dim triggerReport As New TriggerReport(smoTrigger, _saveLocation)
                triggerReport.Generate()
            Next
            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub

    Public Overloads Sub Generate()
        OpenDocument()

        CreateHeader()
        CreatePropertiesBlock()
        CreateColumnsBlock()
        ' Indexes are rendered by the shared index block from the view's index collection.
        GenerateIndexBlock(_view.Indexes)

        CreateTriggerBlock()

        ' Object permissions come from the view itself, unlike the user report, which filters the
        ' parent database's permissions by user name.
        GeneratePermissionBlock(_view.EnumObjectPermissions(), PermissionType.ObjectView)

        ' The script block gets the server, two levels up from the view through its database, and
        ' the view's URN to locate the object.
        GenerateScriptBlock(_view.Parent.Parent, _view.Urn)

        CloseDocument()

        ' Called last, once the document has been closed.
        MyBase.Generate()
    End Sub

End Class
