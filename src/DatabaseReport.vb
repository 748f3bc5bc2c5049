' Builds a browsable set of HTML documentation pages for one SMO Database in a chosen folder.
' Generate is the only entry point. It stores the output folder, creates a ReportMenu, copies the
' embedded images and stylesheet, and writes the frameset page. It then runs one Create* step per
' object kind. Each step hands an object to its report class, records a display name in the
' matching menu list and raises ObjectReportGenerated so a listener can follow progress. The menu
' is written only after every name has been collected, and the information and summary pages are
' written last.
Imports Microsoft.SqlServer.Management.Smo
Imports System.Collections
Imports System.IO

Friend Class DatabaseReport

    ''' <summary>
    ''' Listeners receive the same display name that goes into the menu: schema.name such as
    ''' dbo.Orders for schema-bound objects, or a bare name for users and roles.
    ''' </summary>
    Delegate Sub ObjectReportGeneratedEventHandler(ByVal objectName As String)
    Public Event ObjectReportGenerated As ObjectReportGeneratedEventHandler

#Region "Class Members"
    ''' <summary>
    ''' Supplied once by the constructor; every Create* method and the information and summary
    ''' reports read their collections from it.
    ''' </summary>
    Private _database As Database
    ''' <summary>
    ''' Output folder, set on each Generate call; every file path is built as this folder, a
    ''' backslash and a file name.
    ''' </summary>
    Private _saveLocation As String
    ''' <summary>
    ''' Holds the per-category name lists for the current run; it is replaced on each Generate call,
    ''' so names never carry over between runs.
    ''' </summary>
    Private _menu As ReportMenu

    ''' <summary>
    ''' Serves both as the output file name and, with the resource prefix, as the embedded resource
    ''' name.
    ''' </summary>
    Private Const CSS_FILENAME As String = "style.css"
#End Region

#Region "Class Constructors"
    Public Sub New(ByVal databaseDetails As Database)
        _database = databaseDetails
    End Sub
#End Region

#Region "Initialization Methods"
    ''' <summary>
    ''' Copies each listed picture out of the assembly's embedded resources into the output folder,
    ''' so that IMG tags in the pages resolve locally, such as udt.gif in the datatype and default
    ''' headers. A name whose resource is not found is skipped without error, and FileMode.Create
    ''' overwrites any existing file.
    ''' </summary>
    Private Sub CreateImages()
        Dim arrImages As New ArrayList()
        arrImages.Add("tables.gif")
        arrImages.Add("column.gif")
        arrImages.Add("index.gif")
        arrImages.Add("identity.gif")
        arrImages.Add("check-a.gif")
        arrImages.Add("sproc.jpg")
        arrImages.Add("key.gif")
        arrImages.Add("constraint.jpg")
        arrImages.Add("user.jpg")
        arrImages.Add("plus.gif")
        arrImages.Add("minus.gif")
        arrImages.Add("openbook.gif")
        arrImages.Add("closedbook.gif")
        arrImages.Add("document.gif")
        arrImages.Add("blank.gif")
        arrImages.Add("denied.gif")
        arrImages.Add("role.gif")
        arrImages.Add("view.gif")
        arrImages.Add("udf.gif")
        arrImages.Add("udt.gif")

        For Each strFilename As String In arrImages
            ' The resource name is the fixed prefix plus the file name, so each list entry must
            ' match an embedded file name exactly, extension included.
            Dim objStream As Stream = Me.GetType().Assembly.GetManifestResourceStream("DatabaseDocumenter." & strFilename)
            If (Not objStream Is Nothing) Then
                Dim objFile As New FileStream(_saveLocation & "\" & strFilename, FileMode.Create)
                Dim objWriter As New BinaryWriter(objFile)
                Dim objReader As New BinaryReader(objStream)

                ' Sizes the buffer to the whole resource so that one Read call copies all of it; a
                ' 10-byte resource gives indexes 0 to 9.
                Dim arrData(CInt(objStream.Length) - 1) As Byte
                objReader.Read(arrData, 0, CInt(objStream.Length))
                objWriter.Write(arrData)

                objWriter.Flush()
                objWriter.Close()
                objReader.Close()
                objFile.Close()
                objStream.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the embedded stylesheet line by line into the output folder; nothing is written when
    ''' the resource is absent.
    ''' </summary>
    Private Sub CreateCssFile()
        Dim strFilename As String
        Dim strResourceName As String
        Dim objStream As Stream

        strFilename = New System.Text.StringBuilder().Append(_saveLocation).Append("\").Append(CSS_FILENAME).ToString()
        strResourceName = New System.Text.StringBuilder().Append("DatabaseDocumenter.").Append(CSS_FILENAME).ToString()
        objStream = Me.GetType().Assembly.GetManifestResourceStream(strResourceName)

        If Not objStream Is Nothing Then
            Dim objReader As New StreamReader(objStream)
            Dim strLine As String
            Dim objFile As New FileStream(strFilename, FileMode.Create)
            Dim objWriter As New StreamWriter(objFile)
            ' The loop test comes after the write, so the final ReadLine result of Nothing is also
            ' passed to WriteLine, adding one trailing line break before the loop ends.
            Do
                strLine = objReader.ReadLine()
                objWriter.WriteLine(strLine)
                objWriter.Flush()
            Loop While Not strLine Is Nothing
            objReader.Close()
            objWriter.Close()
            objFile.Close()
            objStream.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes index.html, the entry page: a frameset with menu.html in the left frame at a quarter
    ''' of the width, and doi.html in the frame named body.
    ''' </summary>
    Private Sub GenerateFrameSetFile()
        Dim strHtml As String
        Dim objFile As FileStream
        Dim objWriter As StreamWriter

        strHtml = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Frameset//EN"" ""http://www.w3.org/TR/html4/frameset.dtd"">"
        strHtml &= "<html>"
        strHtml &= "<head>"
        strHtml &= "<title>Database Report</title>"
        strHtml &= "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">"
        strHtml &= "</head>"
        strHtml &= ""
        strHtml &= "<frameset cols=""25%,*"" frameborder=""yes"" border=""1"" framespacing=""1"">"
        strHtml &= "  <frame src=""menu.html"" name=""leftFrame"" scrolling=""auto"" title=""leftFrame"">"
        strHtml &= "  <frame src=""doi.html"" name=""body"" title=""body"">"
        strHtml &= "</frameset>"
        strHtml &= "<noframes><body>"
        strHtml &= "</body></noframes>"
        strHtml &= "</html>"

        objFile = New FileStream(_saveLocation & "\index.html", FileMode.Create)
        objWriter = New StreamWriter(objFile)

        objWriter.WriteLine(strHtml)
        objWriter.Flush()
        objWriter.Close()
        objFile.Close()
    End Sub

#End Region

#Region "Create Individual Report Methods"
    ''' <summary>
    ''' Gathers non-system triggers from non-system tables and views and adds only their bare names
    ''' to the menu; no report object is created and ObjectReportGenerated is not raised for them.
    ''' </summary>
    Private Sub CreateTriggerReports()
        Dim arrTriggers As New List(Of Trigger)

        For Each objTable As Table In _database.Tables
            If Not objTable.IsSystemObject Then
                For Each objTrigger As Trigger In objTable.Triggers
                    If Not objTrigger.IsSystemObject Then arrTriggers.Add(objTrigger)
                Next
            End If
        Next

        For Each objView As View In _database.Views
            If Not objView.IsSystemObject Then
                For Each objTrigger As Trigger In objView.Triggers
                    If Not objTrigger.IsSystemObject Then arrTriggers.Add(objTrigger)
                Next
            End If
        Next

        ' Names are added in collection order, with table triggers first and view triggers second.
        For Each objTrigger As Trigger In arrTriggers
            _menu.Triggers.Add(objTrigger.Name)
        Next
    End Sub
    ''' <summary>
    ''' Writes one page per database user and lists it by bare name; there is no IsSystemObject
    ''' filter, so every user in the collection is included.
    ''' </summary>
    Private Sub CreateUserReports()
        Dim objReport As UserReport
        Dim strObjectName As String

        For Each objUser As User In _database.Users
            objReport = New UserReport(objUser, _saveLocation)
            objReport.Generate()

            strObjectName = objUser.Name
            _menu.Users.Add(strObjectName)

            ' Raised only after the report's Generate returns, so a listener hears about an object
            ' once its page is done.
            RaiseEvent ObjectReportGenerated(strObjectName)
        Next
    End Sub
    Private Sub CreateDefaultsReports()
        Dim objReport As DefaultsReport
        Dim strObjectName As String

        For Each objDefault As [Default] In _database.Defaults
            objReport = New DefaultsReport(objDefault, _saveLocation)
            objReport.Generate()

            ' The display name is schema.name, so a default Zero in schema dbo becomes dbo.Zero,
            ' the same text DefaultsReport uses as its _objectName.
            strObjectName = objDefault.Schema & "." & objDefault.Name
            _menu.Defaults.Add(strObjectName)

            RaiseEvent ObjectReportGenerated(strObjectName)
        Next
    End Sub
    Private Sub CreateRuleReports()
        Dim objReport As RulesReport
        Dim strObjectName As String

        For Each objRule As Rule In _database.Rules
            objReport = New RulesReport(objRule, _saveLocation)
            objReport.Generate()

            strObjectName = objRule.Schema & "." & objRule.Name
            _menu.Rules.Add(strObjectName)

            RaiseEvent ObjectReportGenerated(strObjectName)
        Next
    End Sub
    Private Sub CreateDatatypeReports()
        Dim objReport As DatatypeReport
        Dim strObjectName As String

        For Each objDatatype As UserDefinedDataType In _database.UserDefinedDataTypes
            objReport = New DatatypeReport(objDatatype, _saveLocation)
            objReport.Generate()

            strObjectName = objDatatype.Schema & "." & objDatatype.Name
            _menu.UserDefinedDataTypes.Add(strObjectName)

            RaiseEvent ObjectReportGenerated(strObjectName)
        Next
    End Sub
    Private Sub CreateRoleReports()
        Dim objReport As RoleReport
        Dim strObjectName As String

        ' Like users, roles are listed by bare name and are not filtered by IsSystemObject.
        For Each objRole As DatabaseRole In _database.Roles
            objReport = New RoleReport(objRole, _saveLocation)
            objReport.Generate()

            strObjectName = objRole.Name
            _menu.Roles.Add(strObjectName)

            RaiseEvent ObjectReportGenerated(strObjectName)
        Next
    End Sub
    Private Sub CreateFunctionReports()
        Dim objReport As FunctionReport
        Dim strObjectName As String

        For Each objFunction As UserDefinedFunction In _database.UserDefinedFunctions
            ' System functions are skipped entirely: they get no page, no menu entry and no event.
            If Not objFunction.IsSystemObject Then
                objReport = New FunctionReport(objFunction, _saveLocation)
                objReport.Generate()

                strObjectName = objFunction.Schema & "." & objFunction.Name
                _menu.Functions.Add(strObjectName)

                RaiseEvent ObjectReportGenerated(strObjectName)
            End If
        Next
    End Sub
    Private Sub CreateStoredProcedureReports()
        Dim objReport As StoredProcedureReport
        Dim strObjectName As String

        For Each objProcedure As StoredProcedure In _database.StoredProcedures
            If Not objProcedure.IsSystemObject Then
                objReport = New StoredProcedureReport(objProcedure, _saveLocation)
                objReport.Generate()

                strObjectName = objProcedure.Schema & "." & objProcedure.Name
                _menu.StoredProcedures.Add(strObjectName)

                RaiseEvent ObjectReportGenerated(strObjectName)
            End If
        Next
    End Sub
    Private Sub CreateViewReports()
        Dim objReport As ViewReport
        Dim strObjectName As String

        ' Views are filtered on IsSystemObject, the same way as tables, functions and procedures.
        For Each objView As View In _database.Views
            If Not objView.IsSystemObject Then
                objReport = New ViewReport(objView, _saveLocation)
                objReport.Generate()

                strObjectName = objView.Schema & "." & objView.Name
                _menu.Views.Add(strObjectName)

                RaiseEvent ObjectReportGenerated(strObjectName)
            End If
        Next
    End Sub
    Private Sub CreateTableReports()
        Dim objReport As TableReport
        Dim strObjectName As String

        For Each objTable As Table In _database.Tables
            If Not objTable.IsSystemObject Then
                objReport = New TableReport(objTable, _saveLocation)
                objReport.Generate()

                strObjectName = objTable.Schema & "." & objTable.Name
                _menu.Tables.Add(strObjectName)

                RaiseEvent ObjectReportGenerated(strObjectName)
            End If
        Next
    End Sub
    ''' <summary>
    ''' These are database-wide pages built from the whole Database rather than from one object;
    ''' they add no menu entry and raise no event.
    ''' </summary>
    Private Sub CreateInformationReport()
        Dim objReport As New InformationReport(_database, _saveLocation)
        objReport.Generate()
    End Sub
    Private Sub CreateSummaryReport()
        Dim objReport As New SummaryReport(_database, _saveLocation)
        objReport.Generate()
    End Sub
#End Region

#Region "Public Generate Method"
    ''' <summary>
    ''' Order matters here. _saveLocation and _menu must be set before any helper runs, because
    ''' every helper builds paths from the folder and the Create* steps add to the menu.
    ''' _menu.Generate must follow every Create* step, or its lists would be incomplete.
    ''' </summary>
    Public Sub Generate(ByVal outputLocation As String)
        _saveLocation = outputLocation
        _menu = New ReportMenu(_saveLocation)

        ' Images, stylesheet and frameset do not depend on the database's objects and are written
        ' before any object page.
        CreateImages()
        CreateCssFile()
        GenerateFrameSetFile()
        CreateTableReports()
        CreateViewReports()
        CreateStoredProcedureReports()
        CreateFunctionReports()
        CreateRoleReports()
        CreateDatatypeReports()
        CreateRuleReports()
        CreateDefaultsReports()
        CreateUserReports()
        CreateTriggerReports()
        _menu.Generate()

        CreateInformationReport()
        CreateSummaryReport()
    End Sub
#End Region

End Class
