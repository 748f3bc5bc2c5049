''' <summary>
''' Builds an HTML report page for one SQL Server rule by appending markup to the shared _pageHtml
''' buffer inherited from BaseReport. The constructor stores the rule and fixes the schema-qualified
''' name shown in the header. Generate then writes the page in a fixed order: open document, header,
''' properties, bound columns, bound data types, script block, close. Each block writes a heading
''' and then either a table or a short message. The tables use the base class's row and column
''' markup constants so that cells line up with the header partitions.
''' </summary>
Friend Class RulesReport
    Inherits BaseReport

    ''' <summary>
    ''' SMO rule this report describes; set once in the constructor and read by every block method.
    ''' </summary>
    Dim _rule As Microsoft.SqlServer.Management.Smo.Rule

#Region " Constructor - Default Hidden "

    Friend Sub New(ByVal smoRule As Microsoft.SqlServer.Management.Smo.Rule, ByVal saveLocation As String)
        MyBase.New(saveLocation)
        _rule = smoRule
        ' Schema-qualified display name, so schema dbo and rule PositiveOnly give
        ' "dbo.PositiveOnly" in the page header.
        _objectName = _rule.Schema & "." & _rule.Name
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Writes the title bar with the icon and qualified name, then opens the main DIV. That DIV is
    ''' left open here for the following blocks to write into.
    ''' </summary>
    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header""><IMG src=""udt.gif"" alt=""Rule Icon"" width=""15"" height=""14"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub

    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">Rule Properties</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Rule Properties"">")

        ' The header has two partitions, so each row below supplies exactly one START_COLUMN_HTML
        ' to fill the Value cell.
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_rule.Name)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Owner")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_rule.Schema)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_rule.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Expression")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The rule text is HTML-encoded because an expression such as @value < 0 contains
        ' characters that would otherwise be read as markup; the other values in this table are
        ' appended as they are.
        _pageHtml.Append(System.Web.HttpUtility.HtmlEncode(_rule.TextBody))
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)

    End Sub

    ''' <summary>
    ''' Writes one Owner/Data Type row. The assignment narrows SqlSmoObject to UserDefinedDataType
    ''' implicitly, so an element of any other type raises an InvalidCastException.
    ''' </summary>
    Private Sub CreateBoundDataTypeHtml(ByVal boundDataType As Microsoft.SqlServer.Management.Smo.SqlSmoObject)
        Dim dataType As Microsoft.SqlServer.Management.Smo.UserDefinedDataType = boundDataType
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(dataType.Schema)
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(dataType.Name)
        _pageHtml.Append(END_ROW_HTML)
    End Sub

    Private Sub CreateBoundDataTypeBlock()
        _pageHtml.Append("<P class=""heading"">Bound Data Types</P>")
        ' When the rule has no bound types, a message paragraph replaces the table, so no
        ' header-only table is emitted.
        If _rule.EnumBoundDataTypes.Length = 0 Then
            _pageHtml.Append("<P>Not bound to any data type(s)</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Bound Data Types"">")
            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Data Type")
            _pageHtml.Append(END_HEADER_HTML)
            Dim boundDataType As Microsoft.SqlServer.Management.Smo.SqlSmoObject
            For Each boundDataType In _rule.EnumBoundDataTypes
                CreateBoundDataTypeHtml(boundDataType)
            Next
            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub

    ''' <summary>
    ''' Writes one Table/Owner/Column row in the same order as the header in
    ''' CreateBoundColumnsBlock. The column's Parent is converted to Table implicitly, so a column
    ''' owned by a non-table object raises an InvalidCastException.
    ''' </summary>
    Private Sub CreateBoundColumnHtml(ByVal boundColumn As Microsoft.SqlServer.Management.Smo.SqlSmoObject)
        Dim column As Microsoft.SqlServer.Management.Smo.Column = boundColumn
        Dim parentTable As Microsoft.SqlServer.Management.Smo.Table = column.Parent
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(parentTable.Name)
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(parentTable.Schema)
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(column.Name)
        _pageHtml.Append(END_ROW_HTML)
    End Sub

    Private Sub CreateBoundColumnsBlock()
        _pageHtml.Append("<P class=""heading"">Bound Columns</P>")
        ' When there are no bound columns, a message is written instead of an empty table, as in
        ' the data type block.
        If _rule.EnumBoundColumns.Length = 0 Then
            _pageHtml.Append("<P>Not bound to any column(s)</P>")
        Else
            _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Bound Columns"">")
            _pageHtml.Append(START_HEADER_HTML)
            _pageHtml.Append("Table")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Owner")
            _pageHtml.Append(PARTITION_HEADER_HTML)
            _pageHtml.Append("Column")
            _pageHtml.Append(END_HEADER_HTML)
            Dim boundColumn As Microsoft.SqlServer.Management.Smo.SqlSmoObject
            For Each boundColumn In _rule.EnumBoundColumns
                CreateBoundColumnHtml(boundColumn)
            Next
            _pageHtml.Append(END_TABLE_HTML)
        End If
    End Sub

#End Region

#Region " Friend Methods "

    Friend Overloads Sub Generate()

        ' The call order sets the order of sections on the page; OpenDocument comes before any
        ' block and CloseDocument after the last one.
        OpenDocument()

        CreateHeader()
        CreatePropertiesBlock()
        CreateBoundColumnsBlock()
        CreateBoundDataTypeBlock()
        ' The rule's Parent is its database and that database's Parent is the server, which is
        ' passed with the rule's URN to build the script section.
        GenerateScriptBlock(_rule.Parent.Parent, _rule.Urn)

        CloseDocument()

        ' The base Generate is called last, after the page has been closed.
        MyBase.Generate()

    End Sub

#End Region

End Class
