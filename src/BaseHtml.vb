' Builds one HTML page in memory and writes it to disk. The page is well formed only when
' OpenDocument runs first, content is then appended to the shared _pageHtml builder, CloseDocument
' closes the body, and Generate writes the result. The output file is named after _objectName,
' URL-encoded and given an .html extension, inside the folder passed to the constructor.
Imports System.Text
Imports System.IO
Imports System.Web


Friend MustInherit Class BaseHtml

#Region " Constants "
    ''' <summary>
    ''' Appended to the save folder so that a plain string join with the file name gives a full
    ''' path.
    ''' </summary>
    Private Const PATH_SPLITTER As String = "\"

    Protected Const START_DOCUMENT_HTML As String = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd""><HTML><HEAD><TITLE>"
    Protected Const END_DOCUMENT_HTML As String = "</BODY></HTML>"
    Protected Const START_BODY_HTML As String = "</TITLE><META http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"" /><LINK rel=""stylesheet"" type=""text/css"" href=""style.css""/></HEAD><BODY>"
    Protected Const END_TABLE_HTML As String = "</TABLE>"
    Protected Const START_HEADER_HTML As String = "<TR><TH scope=""col"">"
    Protected Const END_HEADER_HTML As String = "</TH></TR>"
    Protected Const PARTITION_HEADER_HTML As String = "</TH><TH>"
    Protected Const START_ROW_HTML As String = "<TR><TD>"
    Protected Const END_ROW_HTML As String = "</TD></TR>"
    Protected Const START_COLUMN_HTML As String = "</TD><TD>"
    Protected Const FILE_EXTENSION As String = ".html"
#End Region

#Region " Protected Variables "
    Protected _objectName As String
    Protected _pageHtml As New StringBuilder
#End Region

#Region " Private Variables "
    Private _saveLocation As String
#End Region

#Region " Protected Functions"
    Protected Overridable Sub CloseDocument()
        _pageHtml.Append("<HR size=""1"" /><P><DIV class=""footnote"">Generated on ")
        ' Uses the current culture's default date and time format, so the footer text differs
        ' between machines.
        _pageHtml.Append(Date.Now.ToString)
        _pageHtml.Append(" by <A href=""http://www.documenter-vendor.example"" target=""_blank"">DatabaseDocumenter</A>.</DIV><P><BR/>")
        _pageHtml.Append(END_DOCUMENT_HTML)
    End Sub

    Protected Overridable Sub OpenDocument()
        _pageHtml.Append(START_DOCUMENT_HTML)
        _pageHtml.Append(_objectName)
        _pageHtml.Append(" Report")
        _pageHtml.Append(START_BODY_HTML)
    End Sub

    ''' <summary>
    ''' A missing trailing separator is added: "C:\out" becomes "C:\out\", and "C:\out\" is left as
    ''' is. A Nothing location throws on EndsWith.
    ''' </summary>
    Protected Sub New(ByVal saveLocation As String)
        _saveLocation = saveLocation
        If Not _saveLocation.EndsWith(PATH_SPLITTER) Then
            _saveLocation &= PATH_SPLITTER
        End If
    End Sub

    Protected Sub Generate()
        Dim encodedName As String = _objectName & FILE_EXTENSION
        ' Encoding keeps characters such as "\" or ":" in the object name from splitting the path.
        ' For example, "dbo.My Table.html" becomes "dbo.My+Table.html".
        encodedName = HttpUtility.UrlEncode(encodedName)

        Dim write As StreamWriter
        Dim fs As FileStream
        Dim filename As String = _saveLocation & encodedName
        ' FileMode.Create replaces any earlier report with the same name.
        fs = New FileStream(filename, FileMode.Create)
        write = New StreamWriter(fs)
        Try
            ' Flush pushes the buffered text to the stream before the streams are closed in
            ' Finally.
            write.WriteLine(_pageHtml.ToString)
            write.Flush()
        Finally
            write.Close()
            fs.Close()
        End Try
    End Sub
#End Region

End Class
