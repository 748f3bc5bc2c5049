Imports System
Imports System.Collections.Specialized
Imports Microsoft.SqlServer.Management.Smo

''' <summary>
''' RoleReport is responsible for generating the documentation for 
''' the selected Role object
''' </summary>
Friend Class RoleReport
    Inherits BaseReport
    Private _role As DatabaseRole
    Private Const SYSTEM_MESSAGE As String = "System Role"
    Private Const USER_DEFINED_MESSAGE As String = "User Defined Role"

#Region "Constructor"
    ''' <summary>
    ''' The role's name becomes the object name. The header shows it, and the menu's role
    ''' entries link to it.
    ''' </summary>
    Friend Sub New(ByVal smoRole As DatabaseRole, ByVal saveLocation As String)
        MyBase.New(saveLocation)

        _role = smoRole
        _objectName = _role.Name
    End Sub
#End Region


#Region " Create Header "
    ''' <summary>
    ''' Create Header is responsible for generating the header information for
    ''' the role documentation
    ''' </summary>
    Protected Overrides Sub CreateHeader()
        _pageHtml.Append("<DIV class=""header""><IMG src=""role.gif"" alt=""Role Icon"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />&nbsp;")
        ' The role name is inserted as given.
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub
#End Region


#Region " Create Properties Block "
    ''' <summary>
    ''' Create Properties Block is responsible for generating the html which documents 
    ''' the Roles properties
    ''' </summary>
    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">Role Properties</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Role Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        'Date created information
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The date is appended through the builder's Date overload, so its text follows the
        ' current culture's format.
        _pageHtml.Append(_role.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        'Type information
        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Type")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Fixed roles are reported as system roles. All others are reported as user defined.
        If _role.IsFixedRole Then
            _pageHtml.Append(SYSTEM_MESSAGE)
        Else
            _pageHtml.Append(USER_DEFINED_MESSAGE)
        End If
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
#End Region


#Region " Member Block "
    ''' <summary>
    ''' Create Member Block is responsible for generating the html to document the members of
    ''' the role
    ''' </summary>
    Private Sub CreateMembersBlock()
        _pageHtml.Append("<P class=""heading"">Role Members</P>")
        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Role Members"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        ' This is a single-column table, so there is no partition cell between header names.
        _pageHtml.Append(END_HEADER_HTML)

        ' Each member name becomes one row. A role with no members produces just the header
        ' row.
        Dim members As StringEnumerator = _role.EnumMembers().GetEnumerator()
        While members.MoveNext()
            _pageHtml.Append(START_ROW_HTML)
            _pageHtml.Append(members.Current)
            _pageHtml.Append(END_ROW_HTML)
        End While

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
#End Region


#Region " Generate "
    ''' <summary>
    ''' Generate is responsible for ensuring that all of the information about the role
    ''' gets documented
    ''' </summary>
    Friend Sub Generate()
        OpenDocument()
        CreateHeader()
        CreatePropertiesBlock()
        CreateMembersBlock()
        ' An InvalidCastException while listing or rendering permissions drops the permission
        ' block only. The rest of the page is still generated.
        Try
            GeneratePermissionBlock(_role.Parent.EnumObjectPermissions(_role.Name), PermissionType.UserView)
        Catch ex As InvalidCastException
            ' Do nothing
        End Try
        ' The script block is given the role's parent's parent and the role's Urn.
        GenerateScriptBlock(_role.Parent.Parent, _role.Urn)
        CloseDocument()

        ' The base Generate runs only after every block and the closing markup have been
        ' appended.
        MyBase.Generate()
    End Sub
#End Region
End Class
