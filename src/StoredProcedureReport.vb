''' <summary>
''' Builds an HTML report page for one stored procedure, appending markup to the _pageHtml buffer
''' inherited from BaseReport. The constructor stores the procedure and its schema-qualified name.
''' Generate writes the page in a fixed order: header, properties, creation options, parameters,
''' permissions, script. The document is opened before these blocks and closed after them, and the
''' base Generate is called at the end. Each table is a header row built with PARTITION_HEADER_HTML,
''' followed by rows whose cells are separated by START_COLUMN_HTML. Every row must therefore carry
''' one column marker fewer than the number of columns.
''' </summary>
Friend Class StoredProcedureReport
    Inherits BaseReport

    ''' <summary>
    ''' SMO stored procedure this report describes; assigned in the constructor and read by every
    ''' block method.
    ''' </summary>
    Dim _storedProcedure As Microsoft.SqlServer.Management.Smo.StoredProcedure

#Region " Constructor - Default Hidden "

    Friend Sub New(ByVal smoStoredProcedure As Microsoft.SqlServer.Management.Smo.StoredProcedure, ByVal saveLocation As String)
        MyBase.New(saveLocation)
        _storedProcedure = smoStoredProcedure
        ' Schema-qualified display name, so schema dbo and procedure GetOrders give
        ' "dbo.GetOrders" for the header.
        _objectName = _storedProcedure.Schema + "." + _storedProcedure.Name
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Writes the title bar with the procedure icon and qualified name, then opens the main DIV
    ''' that the following blocks write into.
    ''' </summary>
    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header""><IMG src=""sproc.jpg"" alt=""Stored Procedure Icon"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub

    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">Stored Procedure Properties</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Stored Procedure Properties"">")

        ' Two-column Name/Value table; each row below fills the Value cell after a single
        ' START_COLUMN_HTML.
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Owner")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_storedProcedure.Schema)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_storedProcedure.Name)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_storedProcedure.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("For Replication")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_storedProcedure.ForReplication)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Recompile")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_storedProcedure.Recompile)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Encrypted")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_storedProcedure.IsEncrypted)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Execute As")
        _pageHtml.Append(START_COLUMN_HTML)
        ' If SMO raises UnknownPropertyException for ExecutionContext on this server, the cell
        ' shows UNAVAILABLE_MESSAGE instead of the exception aborting the whole report.
        Try
            ' The cast writes the enum's numeric value, not its member name, so the cell shows a
            ' number.
            _pageHtml.Append(CType(_storedProcedure.ExecutionContext, Integer))
        Catch ex As Microsoft.SqlServer.Management.Smo.UnknownPropertyException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        End Try
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    Private Sub CreateCreationOptionsBlock()
        _pageHtml.Append("<P class=""heading"">Creation Options</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Creation Options"">")

        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("QUOTED_IDENTIFIER")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Each creation option is rendered as ON_VALUE or OFF_VALUE rather than as a Boolean,
        ' matching how the SET options are written in T-SQL.
        If _storedProcedure.QuotedIdentifierStatus = True Then
            _pageHtml.Append(ON_VALUE)
        Else
            _pageHtml.Append(OFF_VALUE)
        End If
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("ANSI_NULLS")
        _pageHtml.Append(START_COLUMN_HTML)
        If _storedProcedure.AnsiNullsStatus = True Then
            _pageHtml.Append(ON_VALUE)
        Else
            _pageHtml.Append(OFF_VALUE)
        End If
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    ''' <summary>
    ''' Writes one four-cell row (Name, Data Type, Length, Type) in the same order as the header in
    ''' CreateParametersBlock, so three START_COLUMN_HTML markers separate the cells.
    ''' </summary>
    Private Sub CreateParameterHtml(ByVal smoParameter As Microsoft.SqlServer.Management.Smo.StoredProcedureParameter)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoParameter.Name)
        _pageHtml.Append(START_COLUMN_HTML)
        ' Only the SqlDataType enum name, such as NVarChar, goes in this cell; the size detail
        ' goes in the Length cell.
        _pageHtml.Append(smoParameter.DataType.SqlDataType.ToString)
        _pageHtml.Append(START_COLUMN_HTML)
        ' Only character types fill the Length cell. Decimal and numeric show precision and scale,
        ' so decimal(10,2) gives "(10,2)". Every other type gets &nbsp; so the cell is not empty.
        Select Case smoParameter.DataType.SqlDataType
            Case Microsoft.SqlServer.Management.Smo.SqlDataType.Char, _
                Microsoft.SqlServer.Management.Smo.SqlDataType.NChar, _
                Microsoft.SqlServer.Management.Smo.SqlDataType.NVarChar, _
                Microsoft.SqlServer.Management.Smo.SqlDataType.NVarCharMax, _
                Microsoft.SqlServer.Management.Smo.SqlDataType.VarChar, _
                Microsoft.SqlServer.Management.Smo.SqlDataType.VarCharMax
                _pageHtml.Append(smoParameter.DataType.MaximumLength)
            Case Microsoft.SqlServer.Management.Smo.SqlDataType.Decimal, _
                Microsoft.SqlServer.Management.Smo.SqlDataType.Numeric
                _pageHtml.Append("(")
                _pageHtml.Append(smoParameter.DataType.NumericPrecision)
                _pageHtml.Append(",")
                _pageHtml.Append(smoParameter.DataType.NumericScale)
                _pageHtml.Append(")")
            Case Else
                _pageHtml.Append("&nbsp;")
        End Select
        ' Fourth cell: a parameter flagged as output shows OUTPUT_MESSAGE and every other
        ' parameter shows INPUT_MESSAGE.
        _pageHtml.Append(START_COLUMN_HTML)
        If smoParameter.IsOutputParameter = True Then
            _pageHtml.Append(OUTPUT_MESSAGE)
        Else
            _pageHtml.Append(INPUT_MESSAGE)
        End If
        _pageHtml.Append(END_ROW_HTML)
    End Sub

    ''' <summary>
    ''' Writes the parameter table and then a total line. The collection is passed in by Generate
    ''' rather than read from the field here.
    ''' </summary>
    Private Sub CreateParametersBlock(ByVal smoParameters As Microsoft.SqlServer.Management.Smo.StoredProcedureParameterCollection)
        _pageHtml.Append("<P class=""heading"">Parameters</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Parameter Properties"">")

        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Data Type")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Length")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Type")
        _pageHtml.Append(END_HEADER_HTML)

        Dim smoParameter As Microsoft.SqlServer.Management.Smo.StoredProcedureParameter
        ' One row per parameter in collection order; with no parameters the table has only its
        ' header row, and the total below reads 0.
        For Each smoParameter In smoParameters
            CreateParameterHtml(smoParameter)
        Next

        _pageHtml.Append(END_TABLE_HTML)

        ' The count comes from the collection itself, not from the loop, so it matches the number
        ' of rows written above.
        _pageHtml.Append("<P>Total: ")
        _pageHtml.Append(smoParameters.Count())
        _pageHtml.Append(" parameters(s)</P>")

    End Sub

#End Region

#Region " Friend Methods "

    Friend Overloads Sub Generate()

        ' The call order sets the order of sections on the page; OpenDocument comes before any
        ' block and CloseDocument after the last one.
        OpenDocument()

        CreateHeader()
        CreatePropertiesBlock()
        CreateCreationOptionsBlock()
        CreateParametersBlock(_storedProcedure.Parameters)
        ' Object-level permissions are rendered by the base class using its ObjectView layout.
        GeneratePermissionBlock(_storedProcedure.EnumObjectPermissions, BaseReport.PermissionType.ObjectView)
        ' The procedure's Parent is its database and that database's Parent is the server, which
        ' is passed with the procedure's URN to build the script section.
        GenerateScriptBlock(_storedProcedure.Parent.Parent, _storedProcedure.Urn)

        CloseDocument()

        ' The base Generate is called last, after CloseDocument has finished the page.
        MyBase.Generate()

    End Sub

#End Region

End Class
