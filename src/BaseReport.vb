' Adds report sections built from SQL Server management objects (permissions, indexes and the
' object's creation script) to the page inherited from BaseHtml. Derived reports supply
' CreateHeader and CreatePropertiesBlock. Each shared Generate method appends a heading paragraph
' followed by a table, a message or preformatted text to _pageHtml, so the order of calls sets the
' order of sections on the page. Permission tables are built by PriviligeReport, and its HTML is
' appended unchanged.
Imports System.Web
Imports Microsoft.SqlServer.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Friend MustInherit Class BaseReport
    Inherits BaseHtml

#Region " Constants "
    ''' <summary>
    ''' Fixed texts for report cells. ASC and DESC mark the sort direction of each indexed column.
    ''' </summary>
    Protected Const UNAVAILABLE_MESSAGE = "Unavailable"
    Protected Const ASCENDING_MESSAGE = "ASC"
    Protected Const DESCENDING_MESSAGE = "DESC"
    Protected Const INPUT_MESSAGE = "INPUT"
    Protected Const OUTPUT_MESSAGE = "OUTPUT"
    Protected Const ON_VALUE = "ON"
    Protected Const OFF_VALUE = "OFF"
#End Region

#Region " Abstract Functions "
    Protected MustOverride Sub CreateHeader()
    Protected MustOverride Sub CreatePropertiesBlock()
#End Region

    Protected Sub New(ByVal saveLocation As String)
        MyBase.New(saveLocation)
    End Sub

#Region " Protected Functions "
    ''' <summary>
    ''' UserView maps to the user-centred PriviligeReport layout, and any other value falls back to
    ''' ObjectView. An empty array gives a message instead of a table, and a Nothing array throws on
    ''' Length.
    ''' </summary>
    Protected Sub GeneratePermissionBlock(ByVal permissions() As Smo.ObjectPermissionInfo, ByVal typeOfPermission As PermissionType)
        _pageHtml.Append("<P class=""heading"">Permissions</P>")
        If permissions.Length = 0 Then
            _pageHtml.Append("<P>No direct permissions defined</P>")
        Else
            Dim objectReport As PriviligeReport
            Dim reportType As PriviligeReport.PriviligeReportType
            If typeOfPermission = PermissionType.UserView Then
                reportType = PriviligeReport.PriviligeReportType.UserView
            Else
                reportType = PriviligeReport.PriviligeReportType.ObjectView
            End If
            objectReport = New PriviligeReport(permissions, reportType)
            _pageHtml.Append(objectReport.GenerateHtml)
        End If
    End Sub

    ''' <summary>
    ''' Emits one row with five cells, in the same order as the header from GenerateIndexBlock.
    ''' Because the Do body runs before the count is checked, the index must have at least one
    ''' indexed column. Columns A (descending) and B give "A&amp;nbsp;DESC, B&amp;nbsp;ASC".
    ''' </summary>
    Private Sub GenerateIndexHtml(ByVal smoIndex As Smo.Index)
        Dim indexColumn As IndexedColumn
        Dim count As Integer = 0
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoIndex.Name)
        ' The flag cells are opened with the centered class rather than START_COLUMN_HTML, so the
        ' check images line up under their headers.
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoIndex.IndexKeyType = IndexKeyType.DriPrimaryKey Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Primary Key"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoIndex.IsUnique Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Unique Index"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If
        _pageHtml.Append("</TD><TD class=""centered"">")
        If smoIndex.IsClustered Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Clustered Index"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If
        _pageHtml.Append(START_COLUMN_HTML)
        Do
            indexColumn = smoIndex.IndexedColumns(count)
            _pageHtml.Append(indexColumn.Name)
            _pageHtml.Append("&nbsp;")
            If indexColumn.Descending Then
                _pageHtml.Append(DESCENDING_MESSAGE)
            Else
                _pageHtml.Append(ASCENDING_MESSAGE)
            End If
            count += 1
            If count < smoIndex.IndexedColumns.Count Then
                _pageHtml.Append(", ")
            End If
        Loop Until count = smoIndex.IndexedColumns.Count
        _pageHtml.Append(END_ROW_HTML)
    End Sub

    ''' <summary>
    ''' An empty collection gets a message and no table at all, so no empty table frame is written.
    ''' </summary>
    Protected Sub GenerateIndexBlock(ByVal smoIndexes As Smo.IndexCollection)
        Dim smoIndex As Smo.Index
        _pageHtml.Append("<P class=""heading"">Indexes</P>")
        If smoIndexes.Count = 0 Then
            _pageHtml.Append("<P>No indexes exist.</P>")
            Exit Sub
        End If

        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Indexes"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Index</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">Primary</TH>")
        _pageHtml.Append("<TH scope=""col"" class=""centered"">Unique</TH>")
        ' The Clustered cell is closed by PARTITION_HEADER_HTML, which also opens the Columns
        ' cell, giving five header cells.
        _pageHtml.Append("<TH scope=""col"" class=""centered"">Clustered")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Columns")
        _pageHtml.Append(END_HEADER_HTML)
        For Each smoIndex In smoIndexes
            GenerateIndexHtml(smoIndex)
        Next
        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    ''' <summary>
    ''' Scripts only the object named by the URN, with its indexes but without drop statements or
    ''' dependent objects.
    ''' </summary>
    Protected Sub GenerateScriptBlock(ByVal smoServer As Smo.Server, ByVal smoUrn As Smo.Urn)
        Dim smoScripter As New Scripter(smoServer)
        smoScripter.Options.ScriptDrops = False
        smoScripter.Options.WithDependencies = False
        smoScripter.Options.Indexes = True
        ' Script takes an array of URNs, so the single URN is wrapped in a one-element array.
        Dim smoUrns(0) As Smo.Urn
        smoUrns(0) = smoUrn
        Dim sqlCode As Specialized.StringCollection = smoScripter.Script(smoUrns)
        _pageHtml.Append("<P class=""heading"">SQL</P><BLOCKQUOTE><PRE>")
        Dim sql As String
        For Each sql In sqlCode
            ' Encoding makes <, > and & in the SQL show as literal text inside PRE instead of
            ' being read as markup.
            _pageHtml.Append(HttpUtility.HtmlEncode(sql))
            ' Batches not ending in a line break get one so consecutive statements don't run
            ' together.
            If Not sql.EndsWith(ControlChars.CrLf) Then
                _pageHtml.Append(ControlChars.CrLf)
            End If
        Next
        _pageHtml.Append("</PRE></BLOCKQUOTE>")
    End Sub
#End Region

#Region " Protected Enumerations "
    ''' <summary>
    ''' Tells GeneratePermissionBlock whether permissions are listed from the object's or the user's
    ''' point of view.
    ''' </summary>
    Protected Enum PermissionType
        ObjectView
        UserView
    End Enum
#End Region

End Class
