' Builds an HTML report page describing a whole SQL Server database through SMO. The page has a
' property table followed by one row per file group, and each row lists that group's data files.
' Generate appends each section to the shared _pageHtml buffer in call order, between OpenDocument
' and CloseDocument, and then calls the base Generate. The object name is the fixed FILENAME
' constant, not a value taken from the database.
Imports Microsoft.SqlServer.Management.Smo

Friend Class InformationReport
    Inherits BaseReport
    Private _database As Database
    ''' <summary>
    ''' A fixed object name, so this page gets the same name whichever database is passed in.
    ''' </summary>
    Private Const FILENAME As String = "dbi"
    ''' <summary>
    ''' Line break used to separate the details of each file within a single Files cell.
    ''' </summary>
    Private Const BREAK_HTML As String = "<BR/>"

    Friend Sub New(ByVal smoDatabase As Database, ByVal saveLocation As String)
        MyBase.New(saveLocation)

        _database = smoDatabase

        _objectName = FILENAME
    End Sub

    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header"">Database Information</DIV><BR/><DIV class=""main"">")
    End Sub

    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">Database Information</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Database Information"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Name)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Owner")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Owner)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("ID")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.ID)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Version")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Version)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Compatability Level")
        _pageHtml.Append(START_COLUMN_HTML)
        ' CInt writes the compatibility level as its underlying integer value rather than the enum
        ' name.
        _pageHtml.Append(CInt(_database.CompatibilityLevel))
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Collation")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Collation)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Creation Date")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        ' Size and space values are appended unconverted, so the MB and KB in these labels are the
        ' only unit information shown on the page.
        _pageHtml.Append("Size MB")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Size)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Space Available KB")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.SpaceAvailable)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Data Space Usage KB")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.DataSpaceUsage)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Index Space Usage KB")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.IndexSpaceUsage)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Full Text Enabled")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.IsFullTextEnabled)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Status")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_database.Status.ToString())
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    ''' <summary>
    ''' Writes one four-cell row: name, Is Default flag, Read Only flag, and a Files cell listing
    ''' every data file in the group.
    ''' </summary>
    Private Sub GenerateFileGroupHtml(ByVal smoFileGroup As FileGroup)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append(smoFileGroup.Name)
        ' A centered cell is written in place of START_COLUMN_HTML so the check image sits under
        ' the centered Is Default header.
        _pageHtml.Append("</TD><TD class=""centered"">")
        ' A flag that is set shows a check image; a flag that is clear gets "&nbsp;" so the cell
        ' is not empty.
        If smoFileGroup.IsDefault Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Is Default"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(START_COLUMN_HTML)
        If smoFileGroup.ReadOnly Then
            _pageHtml.Append("<IMG src=""check-a.gif"" alt=""Read Only"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />")
        Else
            _pageHtml.Append("&nbsp;")
        End If

        _pageHtml.Append(START_COLUMN_HTML)
        ' spaceSeparated is False only before the first file, so two breaks go between files and
        ' none before the first. For example, files A and B give "File: A … <BR/><BR/>File: B …".
        ' A group with no files leaves the cell empty.
        Dim spaceSeparated As Boolean = False
        Dim smoFile As DataFile
        For Each smoFile In smoFileGroup.Files
            If spaceSeparated Then
                _pageHtml.Append(BREAK_HTML)
                _pageHtml.Append(BREAK_HTML)
            Else
                spaceSeparated = True
            End If
            _pageHtml.Append("File: ")
            _pageHtml.Append(smoFile.FileName)
            _pageHtml.Append(BREAK_HTML)
            _pageHtml.Append("File Growth: ")
            _pageHtml.Append(smoFile.Growth)
            _pageHtml.Append(BREAK_HTML)
            _pageHtml.Append("Growth Type: ")
            _pageHtml.Append(smoFile.GrowthType.ToString)
        Next

        _pageHtml.Append(END_ROW_HTML)
    End Sub

    Private Sub GenerateFileGroupBlock()
        _pageHtml.Append("<P class=""heading"">File Groups</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Column Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        ' Literal centered header cells are used instead of PARTITION_HEADER_HTML for the two flag
        ' columns, to match the centered data cells written per row.
        _pageHtml.Append("</TH><TH scope=""col"" class=""centered"">Is Default</TH><TH scope=""col"" class=""centered"">Read Only")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Files</TH>")
        _pageHtml.Append(END_HEADER_HTML)

        Dim smoFileGroup As FileGroup
        ' Writes one row per file group, in the order the database's FileGroups collection returns
        ' them.
        For Each smoFileGroup In _database.FileGroups
            GenerateFileGroupHtml(smoFileGroup)
        Next

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    Friend Overloads Sub Generate()
        ' Sections are appended in this order. CloseDocument runs after the last block, and the
        ' base Generate runs only after CloseDocument.
        OpenDocument()
        CreateHeader()
        CreatePropertiesBlock()
        GenerateFileGroupBlock()
        CloseDocument()
        MyBase.Generate()
    End Sub
End Class
