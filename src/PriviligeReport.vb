' Builds an HTML permissions table from SMO permission records. The constructor stores the records
' and the view type. GenerateHtml folds the records into an in-memory XML document with one Object
' element per row key, writes the header row, adds one row per element in document order, then
' closes the table. Each element carries a one-letter code per permission kind, and GetImageHtml
' turns that code into an image or a blank cell. All output goes into one StringBuilder that the
' Generate methods only append to.
Imports System.Text
Imports Microsoft.SqlServer.Management.Smo


Friend Class PriviligeReport

    ''' <summary>
    ''' Picks the row key and the first column label. ObjectView keys rows by grantee under
    ''' "User/Role". UserView keys rows by grantor and object name under "Object".
    ''' </summary>
    Friend Enum PriviligeReportType
        ObjectView
        UserView

    End Enum

#Region " Member Variables "
    ''' <summary>
    ''' Working XML document whose root is loaded in the constructor, with one Object child per
    ''' distinct row key.
    ''' </summary>
    Private _priviliges As New Xml.XmlDocument
    Private _permissions() As PermissionInfo
    Private _reportType As PriviligeReportType
    Private _html As New StringBuilder

#End Region

#Region " Constants "
    Protected Const END_TABLE_HTML As String = "</TABLE>"
    Protected Const START_HEADER_HTML As String = "<TR><TH scope=""col"">"
    Protected Const END_HEADER_HTML As String = "</TH></TR>"
    Protected Const PARTITION_HEADER_HTML As String = "</TH><TH>"
    Protected Const START_ROW_HTML As String = "<TR><TD>"
    Protected Const END_ROW_HTML As String = "</TD></TR>"
    Protected Const START_COLUMN_HTML As String = "</TD><TD>"
    Private Const PRIVILIGES_ELEMENT As String = "<Priviliges/>"
    Private Const OBJECT_ELEMENT As String = "Object"
    Private Const OBJECT_NAME_ATTRIBUTE As String = "name"
    Private Const OBJECT_XPATH As String = "/Priviliges/Object[@name = concat('"
    Private Const EXECUTE_IMAGE As String = "<IMG src=""check-a.gif"" alt=""Execute Allowed"" width=""8"" height=""9"" border=""0"" align=""absmiddle"" />"
    Private Const DENIED_IMAGE As String = "<IMG src=""denied.gif"" alt=""Execute Denied"" width=""8"" height=""8"" border=""0"" align=""absmiddle"" />"
    Private Const GRANT_VALUE As String = "E"
    Private Const DENIED_VALUE As String = "D"
    Private Const NONE_VALUE As String = ""
    Private Const SELECT_ATTRIBUTE As String = "select"
    Private Const UPDATE_ATTRIBUTE As String = "update"
    Private Const DELETE_ATTRIBUTE As String = "delete"
    Private Const INSERT_ATTRIBUTE As String = "insert"
    Private Const EXECUTE_ATTRIBUTE As String = "execute"
    Private Const DRI_ATTRIBUTE As String = "dri"

#End Region


    ''' <summary>
    ''' Maps "E" to the allowed image and "D" to the denied image. Anything else becomes a
    ''' non-breaking space, including the empty string GetAttribute returns for an attribute never
    ''' set.
    ''' </summary>
    Private Shared Function GetImageHtml(ByVal permissionValue As String) As String
        Dim blockHtml As String = "&nbsp;"

        Select Case permissionValue
            Case GRANT_VALUE
                blockHtml = EXECUTE_IMAGE
            Case DENIED_VALUE
                blockHtml = DENIED_IMAGE
            Case NONE_VALUE
                blockHtml = "&nbsp;"
        End Select
        Return blockHtml
    End Function

    ''' <summary>
    ''' Each loop item is converted to ObjectPermissionInfo, so every element of the array must be
    ''' of that type or the loop throws.
    ''' </summary>
    Private Sub CreatePriviligesDocument()
        Dim objectE As Xml.XmlElement
        Dim objectN As Xml.XmlNode
        Dim objectName As String = ""
        Dim permissionValue As String = ""
        Dim permission As ObjectPermissionInfo

        For Each permission In _permissions
            If _reportType = PriviligeReportType.UserView Then
                ' For example, grantor "dbo" and object "Orders" give the key "dbo.Orders".
                objectName = permission.Grantor & "." & permission.ObjectName
            Else
                objectName = permission.Grantee
            End If
            ' Reuses the element for a key already seen, so rows keep the order in which each
            ' key first appears. An apostrophe in the key is quoted as a part of its own in concat.
            objectN = _priviliges.SelectSingleNode(OBJECT_XPATH & objectName.Replace("'", "', ""'"", '") & "', '')]")
            If objectN Is Nothing Then
                objectE = _priviliges.CreateElement(OBJECT_ELEMENT)
                objectE.SetAttribute(OBJECT_NAME_ATTRIBUTE, objectName)
                _priviliges.DocumentElement.AppendChild(objectE)
            Else
                objectE = CType(objectN, Xml.XmlElement)
            End If

            ' Deny becomes "D", and Grant or GrantWithGrant become "E". Any other state writes an
            ' empty value, which clears a code that an earlier record set for the same key.
            Select Case permission.PermissionState
                Case PermissionState.Deny
                    permissionValue = DENIED_VALUE
                Case PermissionState.Grant, PermissionState.GrantWithGrant
                    permissionValue = GRANT_VALUE
                Case Else
                    permissionValue = NONE_VALUE
            End Select
            ' One record may flag several kinds, and each flagged kind gets the same code. A later
            ' record for the same key and kind overwrites the earlier one. For example, a Grant on
            ' select followed by a Deny leaves "D".
            If permission.PermissionType.Select Then
                objectE.SetAttribute(SELECT_ATTRIBUTE, permissionValue)
            End If
            If permission.PermissionType.Insert Then
                objectE.SetAttribute(INSERT_ATTRIBUTE, permissionValue)
            End If
            If permission.PermissionType.Update Then
                objectE.SetAttribute(UPDATE_ATTRIBUTE, permissionValue)
            End If
            If permission.PermissionType.Delete Then
                objectE.SetAttribute(DELETE_ATTRIBUTE, permissionValue)
            End If
            If permission.PermissionType.Execute Then
                objectE.SetAttribute(EXECUTE_ATTRIBUTE, permissionValue)
            End If
            If permission.PermissionType.References Then
                objectE.SetAttribute(DRI_ATTRIBUTE, permissionValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' LoadXml must run before CreatePriviligesDocument, which appends to DocumentElement.
    ''' </summary>
    Friend Sub New(ByVal permissions() As PermissionInfo, ByVal reportType As PriviligeReportType)
        _priviliges.LoadXml(PRIVILIGES_ELEMENT)
        _permissions = permissions
        _reportType = reportType
    End Sub

    ''' <summary>
    ''' The column order here must match the cell order in GenerateBlockRow. The last TH is left
    ''' open and is closed by END_HEADER_HTML.
    ''' </summary>
    Friend Sub GenerateBlockHeader()

        _html.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Permissions"">")
        _html.Append(START_HEADER_HTML)
        If _reportType = PriviligeReportType.ObjectView Then
            _html.Append("User/Role</TH>")
        Else
            _html.Append("Object</TH>")
        End If

        _html.Append("<TH scope=""col"" class=""centered"">Select</TH>" & _
                     "<TH scope=""col"" class=""centered"">Insert</TH>" & _
                     "<TH scope=""col"" class=""centered"">Update</TH>" & _
                     "<TH scope=""col"" class=""centered"">Delete</TH>" & _
                     "<TH scope=""col"" class=""centered"">Execute</TH>" & _
                     "<TH scope=""col"" class=""centered"">DRI")
        _html.Append(END_HEADER_HTML)

    End Sub

    ''' <summary>
    ''' Writes the key and then six centered cells in header order, each produced by GetImageHtml
    ''' from the element's attribute.
    ''' </summary>
    Friend Sub GenerateBlockRow(ByVal objectE As Xml.XmlElement)
        _html.Append(START_ROW_HTML)
        _html.Append(objectE.GetAttribute(OBJECT_NAME_ATTRIBUTE))

        _html.Append("</TD><TD class=""centered"">")
        _html.Append(GetImageHtml(objectE.GetAttribute(SELECT_ATTRIBUTE)))
        _html.Append("</TD><TD class=""centered"">")
        _html.Append(GetImageHtml(objectE.GetAttribute(INSERT_ATTRIBUTE)))
        _html.Append("</TD><TD class=""centered"">")
        _html.Append(GetImageHtml(objectE.GetAttribute(UPDATE_ATTRIBUTE)))
        _html.Append("</TD><TD class=""centered"">")
        _html.Append(GetImageHtml(objectE.GetAttribute(DELETE_ATTRIBUTE)))
        _html.Append("</TD><TD class=""centered"">")
        _html.Append(GetImageHtml(objectE.GetAttribute(EXECUTE_ATTRIBUTE)))
        _html.Append("</TD><TD class=""centered"">")
        _html.Append(GetImageHtml(objectE.GetAttribute(DRI_ATTRIBUTE)))
        _html.Append(END_ROW_HTML)

    End Sub

    ''' <summary>
    ''' Fills the XML first so the rows exist before the header and rows are written, then closes
    ''' the table and returns everything appended so far.
    ''' </summary>
    Friend Function GenerateHtml() As String

        CreatePriviligesDocument()
        GenerateBlockHeader()
        ' ChildNodes come in document order, so rows follow the order in which each key first
        ' appeared among the permissions.
        For Each objectN As Xml.XmlNode In _priviliges.DocumentElement.ChildNodes
            GenerateBlockRow(CType(objectN, Xml.XmlElement))
        Next
        _html.Append(END_TABLE_HTML)

        Return _html.ToString
    End Function

End Class
