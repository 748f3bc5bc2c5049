' Produces the HTML page for one user-defined data type. The constructor fixes the display name as
' schema.name. Generate then fills the inherited page buffer in a set order: document opening,
' header, property table, script block and closing. It calls the base Generate last.
Imports System
Imports Microsoft.SqlServer.Management.Smo

Friend Class DatatypeReport
  Inherits BaseReport

#Region "Class Members"
  Private _datatype As UserDefinedDataType
#End Region

#Region "Class Constructors"
  Friend Sub New(ByVal smoDatatype As UserDefinedDataType, ByVal saveLocation As String)
    MyBase.New(saveLocation)
    _datatype = smoDatatype
    ' Set here because CreateHeader reads it; a type Phone in schema dbo becomes dbo.Phone,
    ' matching the name DatabaseReport lists in the menu.
    _objectName = _datatype.Schema & "." & _datatype.Name
  End Sub
#End Region

#Region "Overrides"
  Protected Overrides Sub CreateHeader()
    ' Uses udt.gif, one of the images DatabaseReport copies into the output folder; the main DIV
    ' opened here stays open for the blocks that follow.
    _pageHtml.Append("<DIV class=""header""><IMG src=""udt.gif"" alt=""User Defined Datatype Icon"" width=""15"" height=""14"" border=""0"" align=""absmiddle"" />&nbsp;")
    _pageHtml.Append(_objectName)
    _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
  End Sub

  ''' <summary>
  ''' Builds a two-column Name/Value table in which each row is START_ROW_HTML, label,
  ''' START_COLUMN_HTML, value, END_ROW_HTML. Numeric and Boolean properties go through
  ''' StringBuilder's typed Append overloads, so Nullable shows as True or False.
  ''' </summary>
  Protected Overrides Sub CreatePropertiesBlock()
    _pageHtml.Append("<P class=""heading"">Datatype Properties</P>")
    _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Datatype Properties"">")
    _pageHtml.Append(START_HEADER_HTML)
    _pageHtml.Append("Name")
    _pageHtml.Append(PARTITION_HEADER_HTML)
    _pageHtml.Append("Value")
    _pageHtml.Append(END_HEADER_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Owner")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.Schema)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Type")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.SystemType)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Length")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.Length)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Precision")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.NumericPrecision)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Scale")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.NumericScale)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Allow NULLs")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.Nullable)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Rule")
    _pageHtml.Append(START_COLUMN_HTML)
    ' The Rule cell stays empty when the type has no bound rule name; otherwise it shows
    ' schema.rule, for example dbo.PhoneRule.
    If _datatype.Rule <> "" Then _pageHtml.Append(_datatype.RuleSchema & "." & _datatype.Rule)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Default")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.Default)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(START_ROW_HTML)
    _pageHtml.Append("Allow Identity")
    _pageHtml.Append(START_COLUMN_HTML)
    _pageHtml.Append(_datatype.AllowIdentity)
    _pageHtml.Append(END_ROW_HTML)
    _pageHtml.Append(END_TABLE_HTML)
  End Sub
#End Region

#Region "Public Generate Method"
  Friend Sub Generate()
    OpenDocument()
    CreateHeader()
    CreatePropertiesBlock()
    ' The type's Parent is the Database and that Parent is the Server; the script block receives
    ' the Server together with the type's Urn.
    GenerateScriptBlock(_datatype.Parent.Parent, _datatype.Urn)
    CloseDocument()

    ' Called only after CloseDocument, so the base class works on the completed page.
    MyBase.Generate()
  End Sub
#End Region

End Class
