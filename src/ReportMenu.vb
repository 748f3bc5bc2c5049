' Builds the frame-side navigation page of the database documentation as a collapsible HTML tree.
' Callers fill the ten name lists through the read-only properties and then call Generate.
' Generate writes the head (title, CSS and the toggle script), then the menu tree, then the
' document end, and runs the base Generate last. The tree depends on one id rule: a header DIV bN
' holds the toggle image iN and book image bkN, and its children sit in DIV b(N+1), which the
' script finds by adding one to N. Each list is sorted in place just before its links are written,
' so Generate changes the order callers see.
Imports System.Collections.Generic
Imports System.Web
Imports Microsoft.SqlServer.Management.Smo

Friend Class ReportMenu
    Inherits BaseHtml
    ''' <summary>
    ''' Assigned to _objectName in the constructor, giving the menu page the fixed object name menu
    ''' instead of a database object's name.
    ''' </summary>
    Private Const FILENAME As String = "menu"
    ''' <summary>
    ''' Closes the title that OpenDocument opens with START_DOCUMENT_HTML and its title text, and
    ''' declares ISO-8859-1 as the page encoding.
    ''' </summary>
    Private Const CLOSE_TITLE_HTML As String = "</TITLE><META http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"" />"
    ''' <summary>
    ''' Ends the head and opens the body; the CSS and script must already be appended before this,
    ''' or they land inside BODY.
    ''' </summary>
    Protected Const START_BODY_HTML As String = "</HEAD><BODY>"

#Region "Class Properties"
    ''' <summary>
    ''' Each list is created empty in the constructor, filled by callers through the matching
    ''' property, and sorted and read only when Generate runs.
    ''' </summary>
    Private _tables As List(Of String)
    Private _views As List(Of String)
    Private _triggers As List(Of String)
    Private _storedProcedures As List(Of String)
    Private _functions As List(Of String)
    Private _defaults As List(Of String)
    Private _rules As List(Of String)
    Private _userDefinedDatatypes As List(Of String)
    Private _roles As List(Of String)
    Private _users As List(Of String)

    ''' <summary>
    ''' ReadOnly only stops the list from being replaced; callers add names through the returned
    ''' reference, and every property works the same way.
    ''' </summary>
    Friend ReadOnly Property Tables() As List(Of String)
        Get
            Return _tables
        End Get
    End Property

    Friend ReadOnly Property Views() As List(Of String)
        Get
            Return _views
        End Get
    End Property

    Friend ReadOnly Property Triggers() As List(Of String)
        Get
            Return _triggers
        End Get
    End Property

    Friend ReadOnly Property StoredProcedures() As List(Of String)
        Get
            Return _storedProcedures
        End Get
    End Property

    Friend ReadOnly Property Functions() As List(Of String)
        Get
            Return _functions
        End Get
    End Property

    Friend ReadOnly Property Defaults() As List(Of String)
        Get
            Return _defaults
        End Get
    End Property

    Friend ReadOnly Property Rules() As List(Of String)
        Get
            Return _rules
        End Get
    End Property

    Friend ReadOnly Property UserDefinedDataTypes() As List(Of String)
        Get
            Return _userDefinedDatatypes
        End Get
    End Property

    Friend ReadOnly Property Roles() As List(Of String)
        Get
            Return _roles
        End Get
    End Property

    Friend ReadOnly Property Users() As List(Of String)
        Get
            Return _users
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Creating every list here means no property ever returns Nothing; a category nobody fills
    ''' still gets its header, with an empty child block.
    ''' </summary>
    Friend Sub New(ByVal saveLocation As String)
        MyBase.New(saveLocation)

        'Initialise data containers
        _tables = New List(Of String)()
        _views = New List(Of String)()
        _triggers = New List(Of String)()
        _storedProcedures = New List(Of String)()
        _functions = New List(Of String)()
        _defaults = New List(Of String)()
        _rules = New List(Of String)()
        _userDefinedDatatypes = New List(Of String)()
        _roles = New List(Of String)()
        _users = New List(Of String)()
        ' Create the object name for this menu
        _objectName = FILENAME
    End Sub ' New

    ''' <summary>
    ''' The style rules sit inside HTML comment markers, so browsers that do not know STYLE do not
    ''' show them as text. They set a 10px Verdana font and black, undecorated links in every link
    ''' state.
    ''' </summary>
    Private Sub GenerateCss()
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("<STYLE type=""text/css"">")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("<!--")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("body,td,th {")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "font-family: Verdana, Arial, Helvetica, sans-serif;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "font-size: 10px;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("a:link {")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "color: #000000;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "text-decoration: none;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("a:visited {")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "text-decoration: none;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "color: #000000;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("a:hover {")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "text-decoration: none;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("a:active {")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "text-decoration: none;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("-->")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("</STYLE>")
        _pageHtml.Append(vbCrLf)
    End Sub ' GenerateCss

    ''' <summary>
    ''' The emitted expandContractBranch(n) reads the elements iN, bkN and b(N+1), so every header
    ''' that calls it must have all three ids. A missing id makes getElementById return null, and
    ''' the function fails on its first property access.
    ''' </summary>
    Private Sub GenerateJavaScript()
        _pageHtml.Append("<SCRIPT language=""javascript"" type=""text/javascript"">")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("<!--")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("function expandContractBranch(branchNumber){")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "var imageId = 'i' + branchNumber;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "var image = document.getElementById(imageId);")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "var bookImageId = 'bk' + branchNumber;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "var bookImage = document.getElementById(bookImageId);")
        _pageHtml.Append(vbCrLf)
        ' The number is incremented before it is joined to 'b'; 'b' + branchNumber + 1 would
        ' concatenate instead. For example, 3 gives 4 and then 'b4', whereas the concatenated form
        ' would give 'b31'.
        _pageHtml.Append(vbTab & "var childBlockId = branchNumber + 1;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "childBlockId = 'b' + childBlockId;")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "var childBlock = document.getElementById(childBlockId);")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "")
        _pageHtml.Append(vbCrLf)
        ' The toggle image's alt text is the branch state: 'Expand' means collapsed. The markup
        ' must therefore start every branch with alt Expand, plus.gif and a hidden child block to
        ' match.
        _pageHtml.Append(vbTab & "if (image.alt == 'Expand')")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "{")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "image.src = 'minus.gif';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "image.alt = 'Contract';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "bookImage.src = 'openbook.gif';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "bookImage.alt = 'Open Book';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "childBlock.style.display = '';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "else")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "{")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "image.src = 'plus.gif';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "image.alt = 'Expand';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "bookImage.src = 'closedbook.gif';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "bookImage.alt = 'Closed Book';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & vbTab & "childBlock.style.display = 'none';")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append(vbTab & "}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("}")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("-->")
        _pageHtml.Append(vbCrLf)
        _pageHtml.Append("</SCRIPT>")
        _pageHtml.Append(vbCrLf)
    End Sub ' GenerateJavaScript

    ''' <summary>
    ''' The order matters: title text, then CLOSE_TITLE_HTML, then CSS and script inside HEAD, and
    ''' only then START_BODY_HTML.
    ''' </summary>
    Protected Overrides Sub OpenDocument()
        _pageHtml.Append(BaseHtml.START_DOCUMENT_HTML)
        _pageHtml.Append("Database Documentation Menu")
        _pageHtml.Append(CLOSE_TITLE_HTML)

        'Generate css classes and javascript functions
        GenerateCss()
        GenerateJavaScript()

        _pageHtml.Append(START_BODY_HTML)
    End Sub ' OpenDocument

    ''' <summary>
    ''' Appends BaseHtml's closing markup after the menu; Generate calls this once GenerateMenu has
    ''' finished.
    ''' </summary>
    Protected Overrides Sub CloseDocument()
        _pageHtml.Append(BaseHtml.END_DOCUMENT_HTML)
    End Sub

    ''' <summary>
    ''' Writes one leaf line of the tree: a link that loads the object's page into the frame named
    ''' body, showing objectName as its text.
    ''' </summary>
    Private Sub GenerateBlockHtml(ByVal objectName As String, Optional ByVal pageName As String = Nothing)
        ' Three spacers put leaves one level deeper than category headers, which have one spacer
        ' plus their toggle image. Top-level headers have no spacer.
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        ' The link is the name of the object's page, pageName where its report gives the page
        ' another name than objectName, URL-encoded twice, plus FILE_EXTENSION: Generate saves
        ' the page under the URL-encoded name, and a browser decodes the link once to find it.
        _pageHtml.Append(vbTab & vbTab & "<A href=""")
        ' The two-argument If returns pageName unless it is Nothing, so only callers that pass a
        ' page name change the link target. For example, table x y becomes x+y after one encoding
        ' and x%2by after the second.
        _pageHtml.Append(HttpUtility.UrlEncode(HttpUtility.UrlEncode(If(pageName, objectName))))
        _pageHtml.Append(FILE_EXTENSION)
        _pageHtml.Append(""" target=""body""><IMG src=""document.gif"" alt=""Document"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(objectName)
        _pageHtml.Append("</A>")
        _pageHtml.Append("<BR />")

    End Sub ' GenerateBlockHtml

    ''' <summary>
    ''' List.Sort uses the default string comparer. An empty list writes nothing, leaving the
    ''' table's child DIV b4 empty.
    ''' </summary>
    Private Sub GenerateTableHtml()
        ' Sort the tables before generating the blocks
        Tables.Sort()

        ' Tables go into DIV b4 because GenerateMenu calls this between that DIV's opening and
        ' closing tags, the same arrangement every category uses.
        For Each table As String In Tables
            GenerateBlockHtml(table)
        Next
    End Sub ' GenerateTableHtml

    ''' <summary>
    ''' Views are sorted and written into b6 the same way as tables.
    ''' </summary>
    Private Sub GenerateViewHtml()
        ' Sort the views before generating the blocks
        Views.Sort()

        For Each view As String In Views
            GenerateBlockHtml(view)
        Next
    End Sub ' GenerateViewHtml

    ''' <summary>
    ''' Trigger names are written into b8, sorted by the same default comparer.
    ''' </summary>
    Private Sub GenerateTriggerHtml()
        ' Sort the triggers before generating the blocks
        Triggers.Sort()

        For Each trigger As String In Triggers
            GenerateBlockHtml(trigger)
        Next
    End Sub ' GenerateTriggerHtml

    ''' <summary>
    ''' Stored procedure names fill b10.
    ''' </summary>
    Private Sub GenerateStoredProcedureHtml()
        ' Sort the stored procedures before generating the blocks
        StoredProcedures.Sort()

        For Each storedProcedure As String In StoredProcedures
            GenerateBlockHtml(storedProcedure)
        Next
    End Sub ' GenerateStoredProcedureHtml

    ''' <summary>
    ''' Function names fill b12, the child block of the User Defined Functions header.
    ''' </summary>
    Private Sub GenerateFunctionHtml()
        ' Sort the functions before generating the blocks
        Functions.Sort()

        For Each userDefinedFunction As String In Functions
            GenerateBlockHtml(userDefinedFunction)
        Next
    End Sub ' GenerateFunctionHtml

    ''' <summary>
    ''' Fills b14 from the UserDefinedDataTypes list.
    ''' </summary>
    Private Sub GenerateDatatypeHtml()
        ' Sort the datatypes before generating the blocks
        UserDefinedDataTypes.Sort()

        For Each datatype As String In UserDefinedDataTypes
            GenerateBlockHtml(datatype)
        Next
    End Sub ' GenerateDatatypeHtml

    ''' <summary>
    ''' Fills b24; defaults use the 23/24 id pair even though they appear between datatypes and
    ''' rules.
    ''' </summary>
    Private Sub GenerateDefaultHtml()
        ' Sort the defaults before generating the blocks
        Defaults.Sort()

        For Each defaultObject As String In Defaults
            GenerateBlockHtml(defaultObject)
        Next
    End Sub ' GenerateDefaultHtml

    ''' <summary>
    ''' Rule names fill b16.
    ''' </summary>
    Private Sub GenerateRuleHtml()
        ' Sort the rules before generating the blocks
        Rules.Sort()

        For Each rule As String In Rules
            GenerateBlockHtml(rule)
        Next
    End Sub ' GenerateRuleHtml

    ''' <summary>
    ''' Users are the only category that passes a page name, so their link text stays the raw name
    ''' while the target differs.
    ''' </summary>
    Private Sub GenerateUserHtml()
        ' Sort the users before generating the blocks
        Users.Sort()

        ' Example: user a b gives pageName a+b. GenerateBlockHtml encodes that twice more to
        ' a%252bb, which the browser decodes once to a%2bb, the encoded form of a+b.
        For Each user As String In Users
            ' UserReport names its page with the URL-encoded user name.
            GenerateBlockHtml(user, HttpUtility.UrlEncode(user))
        Next
    End Sub ' GenerateUserHtml

    ''' <summary>
    ''' Roles pass no page name, so their links are built from the role name itself, like tables.
    ''' </summary>
    Private Sub GenerateRoleHtml()
        ' Sort the roles before generating the blocks
        Roles.Sort()

        For Each role As String In Roles
            GenerateBlockHtml(role)
        Next
    End Sub ' GenerateRoleHtml

    ''' <summary>
    ''' Top level: b1, Database Object Index, with every category inside b2, followed by b21,
    ''' Database Information, with b22. Category pairs are 3/4 through 13/14, then 23/24, 15/16,
    ''' 17/18 and 19/20. Display order does not follow id order; only the header-odd,
    ''' children-plus-one pairing matters. A new category needs an unused pair such as 25/26.
    ''' </summary>
    Private Sub GenerateMenu()
        _pageHtml.Append("<DIV id=""b1"">")
        ' Clicking the plus image toggles branch 1; its alt Expand matches b2 starting hidden.
        _pageHtml.Append(vbTab & "<IMG id=""i1"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(1);"" border=""0""/>")
        ' A single click on the link loads doi.html into the body frame, and double-clicking the
        ' book image also toggles the branch.
        _pageHtml.Append(vbTab & "<A href=""doi.html"" target=""body""><img id=""bk1"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(1);""/>Database Object Index</A>")
        _pageHtml.Append("</DIV>")
        ' Starts hidden so the whole tree opens collapsed, consistent with i1 showing Expand.
        _pageHtml.Append("<DIV id=""b2"" style=""display: none;"">")
        _pageHtml.Append(vbTab & "<DIV id=""b3"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i3"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(3);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""tables.html"" target=""body""><img id=""bk3"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(3);""/>Tables</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        ' Hidden child block of the Tables header; its id must be one more than the header's 3.
        _pageHtml.Append(vbTab & "<DIV id=""b4""  style=""display: none;"">")
        GenerateTableHtml()
        _pageHtml.Append(vbTab & "</DIV>  ")
        _pageHtml.Append(vbTab & "<DIV id=""b5"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i5"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(5);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""views.html"" target=""body""><img id=""bk5"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(5);""/>Views</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b6""  style=""display: none;"">")
        GenerateViewHtml()
        _pageHtml.Append(vbTab & "</DIV>  ")
        _pageHtml.Append(vbTab & "<DIV id=""b7"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i7"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(7);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""triggers.html"" target=""body""><img id=""bk7"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(7);""/>Triggers</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b8""  style=""display: none;"">")
        GenerateTriggerHtml()
        _pageHtml.Append(vbTab & "</DIV>  ")
        _pageHtml.Append(vbTab & "<DIV id=""b9"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i9"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(9);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""storedprocs.html"" target=""body""><img id=""bk9"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(9);""/>Stored Procedures </A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b10""  style=""display: none;"">")
        GenerateStoredProcedureHtml()
        _pageHtml.Append(vbTab & "</DIV>  ")
        _pageHtml.Append(vbTab & "<DIV id=""b11"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i11"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(11);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""udf.html"" target=""body""><img id=""bk11"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(11);""/>User Defined Functions </A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b12""  style=""display: none;"">")
        GenerateFunctionHtml()
        _pageHtml.Append(vbTab & "</DIV>  ")
        _pageHtml.Append(vbTab & "<DIV id=""b13"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i13"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(13);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""datatypes.html"" target=""body""><img id=""bk13"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(13);""/>Datatypes</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b14""  style=""display: none;"">")
        GenerateDatatypeHtml()
        _pageHtml.Append(vbTab & "</DIV>")

        ' Defaults take ids 23/24 because 21/22 belong to Database Information; any unused pair
        ' works as long as the child id is the header id plus one.
        _pageHtml.Append(vbTab & "<DIV id=""b23"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i23"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(23);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""defaults.html"" target=""body""><img id=""bk23"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(23);""/>Defaults</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b24""  style=""display: none;"">")
        GenerateDefaultHtml()
        _pageHtml.Append(vbTab & "</DIV>")

        _pageHtml.Append(vbTab & "<DIV id=""b15"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i15"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(15);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""rules.html"" target=""body""><img id=""bk15"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(15);""/>Rules</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b16""  style=""display: none;"">")
        GenerateRuleHtml()
        _pageHtml.Append(vbTab & "</DIV>")

        _pageHtml.Append(vbTab & "<DIV id=""b17"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i17"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(17);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""users.html"" target=""body""><img id=""bk17"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(17);""/>Users</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b18""  style=""display: none;"">")
        GenerateUserHtml()
        _pageHtml.Append(vbTab & "</DIV>")

        _pageHtml.Append(vbTab & "<DIV id=""b19"">")
        _pageHtml.Append(vbTab & vbTab & "<IMG src=""blank.gif"" alt=""Spacer"" border=""0"" align=""absmiddle"" />")
        _pageHtml.Append(vbTab & vbTab & "<IMG id=""i19"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(19);"" border=""0""/>")
        _pageHtml.Append(vbTab & vbTab & "<A href=""roles.html"" target=""body""><img id=""bk19"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(19);""/>Roles</A>")
        _pageHtml.Append(vbTab & "</DIV>")
        _pageHtml.Append(vbTab & "<DIV id=""b20""  style=""display: none;"">")
        GenerateRoleHtml()
        _pageHtml.Append(vbTab & "</DIV>")
        ' Closes b2, which makes every category from Tables to Roles a child of Database Object
        ' Index.
        _pageHtml.Append("</DIV>")

        ' Second top-level header, at the same level as b1 and with no spacer.
        _pageHtml.Append("<DIV id=""b21"">")
        _pageHtml.Append(vbTab & "<IMG id=""i21"" src=""plus.gif"" alt=""Expand"" width=""16"" height=""16"" align=""absmiddle"" onclick=""expandContractBranch(21);"" border=""0""/>")
        _pageHtml.Append(vbTab & "<A href=""dbi.html"" target=""body""><img id=""bk21"" src=""closedbook.gif"" alt=""Closed Book"" width=""16"" height=""16"" align=""absmiddle"" border=""0"" ondblclick=""expandContractBranch(21);""/>Database Information </A>")
        _pageHtml.Append("</DIV>")
        ' b22 is empty, so toggling Database Information only swaps its icons; the div exists so
        ' the script finds b22 and does not fail.
        _pageHtml.Append("<DIV id=""b22"" style=""display: none;"">")
        _pageHtml.Append("</DIV>")
    End Sub ' GenerateMenu


    ''' <summary>
    ''' Builds the page in a fixed order: open, menu, close. The base Generate runs last, once
    ''' _pageHtml holds the whole page. Each call also re-sorts the lists in place.
    ''' </summary>
    Friend Sub Generate()
        OpenDocument()
        'Generate the menu
        GenerateMenu()
        CloseDocument()
        MyBase.Generate()
    End Sub
End Class
