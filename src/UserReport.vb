' Builds an HTML report page for one database user. Generate opens the document and appends a
' header, a properties table, the user's object permissions and a script block for the user. It
' then closes the document and hands off to the base report.
Imports Microsoft.SqlServer.Management.Smo

Imports System.Web

Class UserReport
    Inherits BaseReport

    Dim _user As User

    Friend Sub New(ByVal smoUser As User, ByVal saveLocation As String)
        MyBase.New(saveLocation)

        _user = smoUser
        ' The name is URL-encoded here, so the header shows the encoded form, for example a
        ' backslash in the name appears as %5c, while the properties table shows the raw name.
        _objectName = HttpUtility.UrlEncode(smoUser.Name)
    End Sub

    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header""><IMG src=""user.jpg"" alt=""User Icon"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub
    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">User Properties</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""User Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_user.Name)
        _pageHtml.Append(END_ROW_HTML)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Login")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_user.Login)
        _pageHtml.Append(END_ROW_HTML)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Type")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_user.LoginType.ToString)
        _pageHtml.Append(END_ROW_HTML)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_user.CreateDate)
        _pageHtml.Append(END_ROW_HTML)
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Roles")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Role names are joined with commas, and the flag keeps a separator off the first match,
        ' so roles A and B give A, B and no membership leaves the cell empty.
        Dim first As Boolean = True
        For Each role As DatabaseRole In _user.Parent.Roles
            If _user.IsMember(role.Name) Then
                If Not first Then
                    _pageHtml.Append(", ")
                Else
                    first = False
                End If
                _pageHtml.Append(role.Name)
            End If
        Next
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub

    Friend Overloads Sub Generate()
        OpenDocument()

        CreateHeader()
        CreatePropertiesBlock()

        Try
            ' Permissions are enumerated on the parent database and filtered to this user's name;
            ' an InvalidCastException there leaves the permission block out and the report
            ' continues.
            GeneratePermissionBlock(_user.Parent.EnumObjectPermissions(_user.Name), PermissionType.UserView)
        Catch ex As InvalidCastException

        End Try

        GenerateScriptBlock(_user.Parent.Parent, _user.Urn)

        CloseDocument()

        MyBase.Generate()
    End Sub
End Class
