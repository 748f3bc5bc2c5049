Imports System.IO

''' <summary>
''' Lists the servers, connects to one, lists its databases and documents the chosen one into the
''' output folder.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Set by Connect_Click. A failed connect keeps the earlier helper but disables Generate.
    ''' Generate is enabled again only once a new helper has listed at least one database.
    ''' </summary>
    Private _helper As SmoHelper
    ''' <summary>
    ''' Declared WithEvents so that assigning a new report moves the ObjectReportGenerated handler
    ''' to it. Reports from earlier runs no longer reach the progress list.
    ''' </summary>
    Private WithEvents _report As DatabaseReport

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OutputFolder.Text = My.Settings.DefaultSaveLocation
        Try
            ' One entry a server: "Server\Instance", or "Server" alone for a default instance.
            For Each server As DataRow In SmoHelper.Servers.Rows
                Dim entry As String = server(SmoHelper.SERVER_NAME_KEY).ToString()
                If server(SmoHelper.SERVER_INSTANCE_KEY).ToString() <> "" Then
                    entry &= "\" & server(SmoHelper.SERVER_INSTANCE_KEY).ToString()
                End If
                ServerName.Items.Add(entry)
            Next
        Catch ex As Exception
            ' A failure while listing servers only shows the message. Entries added before the
            ' failure stay in the list, and the form still opens.
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

    ''' <summary>
    ''' While no licence code is stored, the nag screen shows over the form on every start.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If My.Settings.Code = "NONE" Then
            Using nag As New NagScreen
                nag.ShowDialog(Me)
            End Using
        End If
    End Sub

    Private Sub Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connect.Click
        ' These are cleared and disabled before connecting. A failed attempt then leaves no
        ' databases from an earlier server to select, and no Generate against the old helper.
        DatabaseName.Items.Clear()
        Generate.Enabled = False
        Try
            If SqlAuthentication.Checked Then
                _helper = SmoHelper.CreateSmoHelper(ServerName.Text, Login.Text, Password.Text)
            Else
                _helper = SmoHelper.CreateSmoHelper(ServerName.Text)
            End If
            For Each name As String In _helper.Databases
                DatabaseName.Items.Add(name)
            Next
            ' A server that lists no databases leaves Generate disabled, because there would be
            ' nothing to document.
            If DatabaseName.Items.Count > 0 Then
                DatabaseName.SelectedIndex = 0
                Generate.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

    Private Sub Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Browse.Click
        Using dialog As New FolderBrowserDialog
            dialog.SelectedPath = OutputFolder.Text
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                OutputFolder.Text = dialog.SelectedPath
            End If
        End Using
    End Sub

    Private Sub Generate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Generate.Click
        Progress.Items.Clear()
        Status.Text = ""
        Try
            ' The database is looked up by the text shown in the list, which Connect_Click filled
            ' from this same helper.
            _report = New DatabaseReport(_helper.GetSmoDatabase(DatabaseName.Text))
            _report.Generate(OutputFolder.Text)
            ' This is stored only after Generate returns without an exception, so a failed run
            ' leaves the previously remembered folder unchanged.
            My.Settings.DefaultSaveLocation = OutputFolder.Text
            Status.Text = "Documentation written to " & Path.Combine(OutputFolder.Text, "index.html")
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

    Private Sub Report_ObjectReportGenerated(ByVal objectName As String) Handles _report.ObjectReportGenerated
        Progress.Items.Add(objectName)
        ' Generate runs inside the click handler, so the form does not repaint by itself while it
        ' works. Scrolling to the last entry and calling Update shows each object as soon as it is
        ' reported.
        Progress.TopIndex = Progress.Items.Count - 1
        Progress.Update()
    End Sub
End Class
