' Builds an HTML report page for one SQL Server user-defined function, reading its metadata
' through SMO. Generate drives everything: each block method appends its HTML to the shared
' _pageHtml buffer, so the order of calls in Generate is the order of sections on the page. The
' properties, creation-option and parameter tables all share one row pattern built from the row
' and column markup constants. The return section branches on the function type. Scalar functions
' get a one-row data type table, and table-valued functions get one row per returned column.
Imports Microsoft.SqlServer.Management.Smo

Friend Class FunctionReport
    Inherits BaseReport
    ''' <summary>
    ''' The SMO function that every block reads from. It is set once in the constructor and not
    ''' reassigned afterwards.
    ''' </summary>
    Private _function As UserDefinedFunction

    Friend Sub New(ByVal smoFunction As UserDefinedFunction, ByVal saveLocation As String)
        MyBase.New(saveLocation)

        _function = smoFunction

        ' Schema-qualified display name; for example, schema dbo and name fnTotal give
        ' "dbo.fnTotal". It is set here so it is ready before CreateHeader writes it.
        _objectName = _function.Schema & "." & _function.Name
    End Sub

    Protected Overrides Sub CreateHeader()
        ' The header also opens the DIV with class main, which this method leaves unclosed; every
        ' block appended after it lands inside that DIV.
        _pageHtml.Append("<DIV class=""header""><IMG src=""udf.gif"" alt=""User Defined Function Icon"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub

    Protected Overrides Sub CreatePropertiesBlock()
        ' Every data row follows the same pattern: START_ROW_HTML, label, START_COLUMN_HTML,
        ' value, END_ROW_HTML. That pattern gives a two-cell Name/Value row matching this header.
        _pageHtml.Append("<P class=""heading"">Function Properties</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Function Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Owner")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_function.Schema)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_function.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Type")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_function.FunctionType.ToString())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Schema Bound")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_function.IsSchemaBound)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Deterministic")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_function.IsDeterministic)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Encrypted")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_function.IsEncrypted)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Execute As")
        _pageHtml.Append(START_COLUMN_HTML)
        ' ExecutionContext and ImplementationType can raise UnknownPropertyException for the
        ' connected server. The catch writes UNAVAILABLE_MESSAGE into the already-opened cell, so
        ' the row still closes and the report carries on.
        Try
            ' CInt writes the execution context as its numeric enum value, not its name.
            _pageHtml.Append(CInt(_function.ExecutionContext))
        Catch ex As UnknownPropertyException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        End Try
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Implementation Type")
        _pageHtml.Append(START_COLUMN_HTML)
        Try
            _pageHtml.Append(_function.ImplementationType.ToString())
        Catch ex As UnknownPropertyException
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
        ' A True status writes ON_VALUE and anything else writes OFF_VALUE. Both
        ' UnknownPropertyException and PropertyCannotBeRetrievedException fall back to
        ' UNAVAILABLE_MESSAGE, so the row is always completed.
        Try
            If _function.QuotedIdentifierStatus Then
                _pageHtml.Append(ON_VALUE)
            Else
                _pageHtml.Append(OFF_VALUE)
            End If
        Catch ex As UnknownPropertyException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        Catch ex2 As PropertyCannotBeRetrievedException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        End Try
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("ANSI_NULLS")
        _pageHtml.Append(START_COLUMN_HTML)
        Try
            If _function.AnsiNullsStatus Then
                _pageHtml.Append(ON_VALUE)
            Else
                _pageHtml.Append(OFF_VALUE)
            End If
        Catch ex As UnknownPropertyException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        Catch ex2 As PropertyCannotBeRetrievedException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        End Try
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    ''' <summary>
    ''' Writes one five-cell row: name, SQL data type name, length, direction and default value. The
    ''' cell order must match the five header columns written by CreateParametersBlock.
    ''' </summary>
    Private Sub CreateParameterHtml(ByVal smoParameter As UserDefinedFunctionParameter)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoParameter.Name)
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(smoParameter.DataType.SqlDataType.ToString())
        _pageHtml.Append(START_COLUMN_HTML)
        ' The Length cell depends on the type. Character types show MaximumLength. Decimal and
        ' Numeric show precision and scale, e.g. decimal(10,2) as "(10,2)". Every other type
        ' gets "&nbsp;" so the cell is not empty. The same switch appears in
        ' CreateScalarReturnBlock and CreateTableReturnColumnHtml, so keep all three in step.
        Select Case smoParameter.DataType.SqlDataType
            Case SqlDataType.Char, SqlDataType.NChar, SqlDataType.NVarCharMax, SqlDataType.VarCharMax, SqlDataType.VarChar, SqlDataType.NVarChar
                _pageHtml.Append(smoParameter.DataType.MaximumLength)
            Case SqlDataType.Decimal, SqlDataType.Numeric
                _pageHtml.Append("(")
                _pageHtml.Append(smoParameter.DataType.NumericPrecision)
                _pageHtml.Append(",")
                _pageHtml.Append(smoParameter.DataType.NumericScale)
                _pageHtml.Append(")")
            Case Else
                _pageHtml.Append("&nbsp;")
        End Select
        _pageHtml.Append(START_COLUMN_HTML)
        ' Every parameter is labeled with the fixed INPUT_MESSAGE; no direction is read from the
        ' parameter itself.
        _pageHtml.Append(INPUT_MESSAGE)
        _pageHtml.Append(START_COLUMN_HTML)
        ' The default value is appended as the parameter reports it, with no placeholder for an
        ' empty value.
        _pageHtml.Append(smoParameter.DefaultValue)
        _pageHtml.Append(END_ROW_HTML)
    End Sub

    ''' <summary>
    ''' Loops over the collection passed in; Generate passes _function.Parameters. After the table
    ''' it prints the count, so a function with no parameters gets a header-only table and "Total:
    ''' 0".
    ''' </summary>
    Private Sub CreateParametersBlock(ByVal functionParameters As UserDefinedFunctionParameterCollection)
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
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Default Value")
        _pageHtml.Append(END_HEADER_HTML)

        Dim parameter As UserDefinedFunctionParameter
        For Each parameter In functionParameters
            CreateParameterHtml(parameter)
        Next

        _pageHtml.Append(END_TABLE_HTML)
        _pageHtml.Append("<P>Total: ")
        _pageHtml.Append(functionParameters.Count)
        _pageHtml.Append(" parameters(s)</P>")
    End Sub

    ''' <summary>
    ''' Reads the return type from _function.DataType and uses the same Length rules as parameters.
    ''' CreateReturnBlock calls it only for scalar functions.
    ''' </summary>
    Private Sub CreateScalarReturnBlock()
        _pageHtml.Append("<P class=""heading"">Return Type</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Return Type"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Data Type")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Length")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(_function.DataType.SqlDataType.ToString())
        _pageHtml.Append(START_COLUMN_HTML)
        Select Case _function.DataType.SqlDataType
            Case SqlDataType.Char, SqlDataType.NChar, SqlDataType.NVarCharMax, SqlDataType.VarCharMax, SqlDataType.VarChar, SqlDataType.NVarChar
                _pageHtml.Append(_function.DataType.MaximumLength)
            Case SqlDataType.Decimal, SqlDataType.Numeric
                _pageHtml.Append("(")
                _pageHtml.Append(_function.DataType.NumericPrecision)
                _pageHtml.Append(",")
                _pageHtml.Append(_function.DataType.NumericScale)
                _pageHtml.Append(")")
            Case Else
                _pageHtml.Append("&nbsp;")
        End Select
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    ''' <summary>
    ''' Writes one three-cell row per returned column, matching the Name/Data Type/Length header in
    ''' CreateTableReturnBlock.
    ''' </summary>
    Private Sub CreateTableReturnColumnHtml(ByVal smoColumn As Column)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoColumn.Name)
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(smoColumn.DataType.SqlDataType.ToString())
        _pageHtml.Append(START_COLUMN_HTML)
        Select Case smoColumn.DataType.SqlDataType
            Case SqlDataType.Char, SqlDataType.NChar, SqlDataType.NVarCharMax, SqlDataType.VarCharMax, SqlDataType.VarChar, SqlDataType.NVarChar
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
        _pageHtml.Append(END_ROW_HTML)
    End Sub

    Private Sub CreateTableReturnBlock()
        _pageHtml.Append("<P class=""heading"">Recordset Returned</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Recordset Returned"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Data Type")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Length")
        _pageHtml.Append(END_HEADER_HTML)

        Dim smoColumn As Column

        ' _function.Columns supplies the columns of the table the function returns, in collection
        ' order.
        For Each smoColumn In _function.Columns
            CreateTableReturnColumnHtml(smoColumn)
        Next

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    Private Sub CreateReturnBlock()
        ' Only the Scalar and Table types write a section. Any other FunctionType value matches no
        ' case, and the page then has no return section at all.
        Select Case _function.FunctionType
            Case UserDefinedFunctionType.Scalar
                CreateScalarReturnBlock()
            Case UserDefinedFunctionType.Table
                CreateTableReturnBlock()
        End Select
    End Sub

    ''' <summary>
    ''' The order of calls matters. OpenDocument runs first and CloseDocument runs after every block
    ''' has appended its HTML. MyBase.Generate is called only once the page is complete.
    ''' </summary>
    Friend Overloads Sub Generate()
        OpenDocument()
        CreateHeader()
        CreatePropertiesBlock()
        CreateCreationOptionsBlock()
        CreateParametersBlock(_function.Parameters)
        CreateReturnBlock()
        ' Object permissions are rendered with the ObjectView permission type.
        GeneratePermissionBlock(_function.EnumObjectPermissions(), BaseReport.PermissionType.ObjectView)
        ' _function.Parent.Parent is the server that owns the function's database. It is passed
        ' together with the function's Urn so the script block can locate this object.
        GenerateScriptBlock(_function.Parent.Parent, _function.Urn)
        CloseDocument()

        MyBase.Generate()
    End Sub
End Class
