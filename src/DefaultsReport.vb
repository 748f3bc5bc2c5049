' Produces the HTML page for one SMO Default object. The page holds a property table, then the
' columns and user-defined data types the default is bound to, then a script block. Generate runs
' these blocks in a fixed order into the inherited page buffer. Each bound-object block writes a
' single note when the default is unbound, or else a table filled row by row by a helper.
Imports Microsoft.SqlServer.Management.Smo


Friend Class DefaultsReport
  Inherits BaseReport

#Region "Class Members"
  Private _default As [Default]
#End Region

#Region "Class Constructors"
  Friend Sub New(ByVal smoDefault As [Default], ByVal saveLocation As String)
    MyBase.New(saveLocation)
    _default = smoDefault
    ' Uses schema.name, the same form DatabaseReport adds to its Defaults menu list, and
    ' CreateHeader reads it.
    _objectName = _default.Schema & "." & _default.Name
  End Sub
#End Region

#Region "Overrides"
  Protected Overrides Sub CreateHeader()
    ' Reuses the udt.gif icon with default-specific alt text.
    _pageHtml.Append("<DIV class=""header""><IMG src=""udt.gif"" alt=""Default Icon"" width=""15"" height=""14"" border=""0"" align=""absmiddle"" />&nbsp;")
    _pageHtml.Append(_objectName)
    _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
  End Sub

  Protected Overrides Sub CreatePropertiesBlock()
    _pageHtml.Append("<P class=""heading"">Default Properties</P>")
    _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Default Properties"">")
    _pageHtml.Append(START_HEADER_HTML)
    _pageHtml.Append("Name")
    _pageHtml.Append(PARTITION_HEADER_HTML)
    _pageHtml.Append("Value")
    _pageHtml.Append(END_HEADER_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Name")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_default.Name)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Owner")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_default.Schema)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Created")
    _pageHtml.Append(START_COLUMN_HTML)
    ' CreateDate and TextBody are appended as SMO returns them; TextBody is the default's defining
    ' text.
    _pageHtml.Append(_default.CreateDate)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Value")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_default.TextBody)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(END_TABLE_HTML)
  End Sub

  ''' <summary>
  ''' Casts each item returned by EnumBoundDataTypes to UserDefinedDataType and writes an Owner,
  ''' Data Type row, matching the header order in CreateBoundDataTypeBlock.
  ''' </summary>
  Private Sub CreateBoundDataTypeHtml(ByVal boundDataType As SqlSmoObject)
    Dim objUDDT As UserDefinedDataType = CType(boundDataType, UserDefinedDataType)

    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append(objUDDT.Schema)
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(objUDDT.Name)
    _pageHtml.Append(END_ROW_HTML)
  End Sub
  Private Sub CreateBoundDataTypeBlock()
    _pageHtml.Append("<P class=""heading"">Bound Data Types</P>")
    ' EnumBoundDataTypes is called once to test for emptiness and again to iterate; with zero
    ' results only a sentence is written and no table appears.
    If _default.EnumBoundDataTypes().Length = 0 Then
      _pageHtml.Append("<P>Not bound to any data type(s)</P>")
    Else
      _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Bound Data Types"">")
      _pageHtml.Append(START_HEADER_HTML)
      _pageHtml.Append("Owner")
      _pageHtml.Append(PARTITION_HEADER_HTML)
      _pageHtml.Append("Data Type")
      _pageHtml.Append(END_HEADER_HTML)

      For Each boundDataType As SqlSmoObject In _default.EnumBoundDataTypes()
        CreateBoundDataTypeHtml(boundDataType)
      Next

      _pageHtml.Append(END_TABLE_HTML)
    End If
  End Sub

  ''' <summary>
  ''' Casts the bound object to Column and its Parent to Table, then writes table name, schema and
  ''' column name in the same order as the Table, Owner, Column headers.
  ''' </summary>
  Private Sub CreateBoundColumnHtml(ByVal boundColumn As SqlSmoObject)
    Dim objColumn As Column = CType(boundColumn, Column)
    Dim objTable As Table = CType(objColumn.Parent, Table)

    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append(objTable.Name)
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(objTable.Schema)
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(objColumn.Name)
    _pageHtml.Append(END_ROW_HTML)
  End Sub
  Private Sub CreateBoundColumnsBlock()
    _pageHtml.Append("<P class=""heading"">Bound Columns</P>")
    ' Makes the same choice as the data type block: with no bound columns the page gets one
    ' paragraph instead of a table.
    If _default.EnumBoundColumns().Length = 0 Then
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

      For Each column As SqlSmoObject In _default.EnumBoundColumns()
        CreateBoundColumnHtml(column)
      Next

      _pageHtml.Append(END_TABLE_HTML)
    End If
  End Sub
#End Region

#Region "Public Generate Method"
  ''' <summary>
  ''' Bound columns appear before bound data types; the script block receives the Server (the
  ''' Database's parent) and the default's Urn.
  ''' </summary>
  Friend Sub Generate()
    OpenDocument()
    CreateHeader()
    CreatePropertiesBlock()
    CreateBoundColumnsBlock()
    CreateBoundDataTypeBlock()
    GenerateScriptBlock(_default.Parent.Parent, _default.Urn)
    CloseDocument()

    ' Runs after CloseDocument, once the page body is complete.
    MyBase.Generate()
  End Sub
#End Region

End Class
