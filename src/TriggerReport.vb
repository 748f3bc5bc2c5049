' Builds the HTML page for one SMO trigger: a header, a property grid, the QUOTED_IDENTIFIER and
' ANSI_NULLS creation options, and a script section. It appends to the _pageHtml builder inherited
' from BaseReport. Generate sets the order between OpenDocument and CloseDocument, and it finds
' the server for the script block by walking from the trigger's parent table or view up to its
' database.
Option Explicit On

Imports System.IO
Imports Microsoft.SqlServer.Management.Smo


Class TriggerReport
    Inherits BaseReport

#Region " Member Variables "

    ''' <summary>
    ''' The SMO trigger being documented; every section reads from it.
    ''' </summary>
    Private _trigger As Trigger

#End Region

#Region " Constructors "
    Friend Sub New(ByVal smoTrigger As Trigger, ByVal saveLocation As String)
        MyBase.New(saveLocation)
        _trigger = smoTrigger
        ' Unlike the table report, the title is the bare trigger name with no schema prefix.
        _objectName = _trigger.Name
    End Sub
#End Region

#Region " Create Html "
    '*************************************************************************
    'CreateHeader
    '
    '
    'Purpose : Generates the Trigger Header
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : 
    '
    'Called by : Generate
    '
    'Date   : 6/2/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Protected Overrides Sub CreateHeader()
        ' Title bar with the trigger icon, then the main DIV that the property and option blocks
        ' are appended inside.
        _pageHtml.Append("<DIV class=""header""><IMG src=""sproc.jpg"" alt=""Trigger Icon"" width=""16"" height=""16"" border=""0"" align=""absmiddle"" />&nbsp;")
        _pageHtml.Append(_objectName)
        _pageHtml.Append("</DIV><BR/><DIV class=""main"">")
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreatePropertiesBlock
    '
    '
    'Purpose : Include trigger Properties
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : 
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '
    '*************************************************************************
    Protected Overrides Sub CreatePropertiesBlock()
        _pageHtml.Append("<P class=""heading"">Trigger Properties</P>")

        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Trigger Properties"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.Name)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Created")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.CreateDate)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("For Replication")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Shows the negation of NotForReplication, so a trigger with NotForReplication False
        ' prints True in this row.
        _pageHtml.Append(Not _trigger.NotForReplication)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Encrypted")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.IsEncrypted)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Execute As")
        _pageHtml.Append(START_COLUMN_HTML)
        ' If SMO throws UnknownPropertyException when ExecutionContext is read, the row shows
        ' UNAVAILABLE_MESSAGE instead, so the grid still gets all its rows.
        Try
            _pageHtml.Append(_trigger.ExecutionContext)
        Catch exception As UnknownPropertyException
            _pageHtml.Append(UNAVAILABLE_MESSAGE)
        End Try
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Insert")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.Insert)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Insert Order")
        _pageHtml.Append(START_COLUMN_HTML)
        ' The firing-order values are enums, so ToString prints the member name rather than a
        ' number.
        _pageHtml.Append(_trigger.InsertOrder.ToString)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Delete")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.Delete)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Delete Order")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.DeleteOrder.ToString)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Update")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.Update)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Update Order")
        _pageHtml.Append(START_COLUMN_HTML)
        _pageHtml.Append(_trigger.UpdateOrder.ToString)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("Instead Of")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Boolean flags are appended directly and print as True or False, unlike the creation
        ' options below, which use ON_VALUE and OFF_VALUE.
        _pageHtml.Append(_trigger.InsteadOf)
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
    '********************************************************************************

    '*************************************************************************
    'CreateCreationOptionsBlock
    '
    '
    'Purpose : Include the Creation Options for this object
    '
    'Effects : 
    '
    'Parameters : 
    '
    'Calls : 
    '
    'Called by : Generate
    '
    'Date   : 6/02/05
    '
    'Modification History:
    '
    '
    '*************************************************************************
    Private Sub CreateCreationOptionsBlock()
        _pageHtml.Append("<P class=""heading"">Creation Options</P>")

        _pageHtml.Append("<TABLE border=""0"" cellspacing=""0"" cellpadding=""0"" summary=""Creation Options"">")
        _pageHtml.Append(START_HEADER_HTML)
        _pageHtml.Append("Name")
        _pageHtml.Append(PARTITION_HEADER_HTML)
        _pageHtml.Append("Value")
        _pageHtml.Append(END_HEADER_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("QUOTED_IDENTIFIER")
        _pageHtml.Append(START_COLUMN_HTML)
        ' Each creation option maps its Boolean status to the ON_VALUE or OFF_VALUE constant
        ' instead of printing True or False.
        If _trigger.QuotedIdentifierStatus = True Then
            _pageHtml.Append(ON_VALUE)
        Else
            _pageHtml.Append(OFF_VALUE)
        End If
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(START_ROW_HTML)
        _pageHtml.Append("ANSI_NULLS")
        _pageHtml.Append(START_COLUMN_HTML)
        If _trigger.AnsiNullsStatus = True Then
            _pageHtml.Append(ON_VALUE)
        Else
            _pageHtml.Append(OFF_VALUE)
        End If
        _pageHtml.Append(END_ROW_HTML)

        _pageHtml.Append(END_TABLE_HTML)
    End Sub
    '********************************************************************************

    '***********************************************************************
    'Generate
    '
    '
    'Purpose :  Create an Trigger Report
    '
    'Effects :  Saves report in specified directory
    '
    'Parameters : 
    '
    'Calls :    CreateHeader, CreatePropertiesBlock, CreateCreationOptionsBlock
    '           GenerateScriptBlock
    '
    'Called by : TableReport.CreateTriggerBlock
    '
    'Date   : 6/2/05
    '
    'Modification History:
    '
    '***********************************************************************
    Friend Sub Generate()
        ' Sections are appended in this order; the script block needs a server, which is found
        ' from the trigger's parent below.
        OpenDocument()
        CreateHeader()
        CreatePropertiesBlock()
        CreateCreationOptionsBlock()
        Dim smoDatabase As Database = Nothing
        ' Uses an exact runtime type check, so only a parent whose type is exactly Table or View
        ' sets smoDatabase.
        If GetType(Table) Is _trigger.Parent.GetType Then
            smoDatabase = CType(_trigger.Parent, Table).Parent
        ElseIf GetType(View) Is _trigger.Parent.GetType Then
            smoDatabase = CType(_trigger.Parent, View).Parent
        End If
        ' Database.Parent gives the server, which is passed with the trigger's URN to the base
        ' script helper.
        GenerateScriptBlock(smoDatabase.Parent, _trigger.Urn)
        CloseDocument()
        MyBase.Generate()
    End Sub
    '***********************************************************************

#End Region

End Class
