Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class MainFormTests

    ''' <summary>
    ''' A user starts the program: the nag screen shows first; its Purchase opens the purchase page,
    ''' which the user closes, then its Close. The user picks the sample server, connects with
    ''' Windows authentication and generates into a new folder.
    ''' </summary>
    <Fact()> _
    Public Sub StartShowsTheNagScreenThenConnectsAndGenerates()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "start-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim form As New MainForm
        Dim seen As New List(Of String)
        Dim servers As New List(Of String)
        Dim databases As New List(Of String)
        Dim progress As New List(Of String)
        Dim status As String = ""
        Dim ticksWithoutNag As Integer = 0
        Dim user As New Timer With {.Interval = 200}
        AddHandler user.Tick, _
            Sub()
                Dim browser As Browser = OpenForm(Of Browser)()
                Dim nag As NagScreen = OpenForm(Of NagScreen)()
                If browser IsNot Nothing Then
                    seen.Add("Browser")
                    browser.Close()
                ElseIf nag IsNot Nothing AndAlso Not seen.Contains("NagScreen") Then
                    seen.Add("NagScreen")
                    nag.BeginInvoke(New MethodInvoker(AddressOf nag.Purchase.PerformClick))
                ElseIf nag IsNot Nothing Then
                    nag.BeginInvoke(New MethodInvoker(AddressOf nag.CloseForm.PerformClick))
                ElseIf seen.Count > 0 Then
                    user.Stop()
                    For Each entry As Object In form.ServerName.Items
                        servers.Add(entry.ToString())
                    Next
                    form.ServerName.Text = servers(0)
                    form.Connect.PerformClick()
                    For Each entry As Object In form.DatabaseName.Items
                        databases.Add(entry.ToString())
                    Next
                    form.OutputFolder.Text = folder
                    form.Generate.PerformClick()
                    For Each entry As Object In form.Progress.Items
                        progress.Add(entry.ToString())
                    Next
                    status = form.Status.Text
                    form.Close()
                Else
                    ' No nag screen within five seconds: close, and the assertions below fail.
                    ticksWithoutNag += 1
                    If ticksWithoutNag = 25 Then form.Close()
                End If
            End Sub
        user.Start()
        Application.Run(form)

        Assert.Equal(New String() {"NagScreen", "Browser"}, seen)
        Assert.Equal(New String() {"LOCALHOST\SQLEXPRESS"}, servers)
        Assert.Equal(New String() {"Shop"}, databases)
        Assert.Contains("dbo.Orders", progress)
        Assert.True(File.Exists(Path.Combine(folder, "index.html")))
        Assert.Contains(Path.Combine(folder, "index.html"), status)
        Assert.Equal(folder, Global.DatabaseDocumenter.My.MySettings.Default.DefaultSaveLocation)
    End Sub

    ''' <summary>
    ''' Saving the settings writes a value still at its default as that value, so the licence
    ''' check still finds no code stored on the next start.
    ''' </summary>
    <Fact()> _
    Public Sub SavedSettingsKeepTheirDefaults()
        Dim settings As Global.DatabaseDocumenter.My.MySettings = Global.DatabaseDocumenter.My.MySettings.Default
        Assert.Equal("NONE", settings.Code)
        settings.Save()
        Assert.Equal("NONE", settings.PropertyValues("Code").SerializedValue)
    End Sub

    Private Shared Function OpenForm(Of T As Form)() As T
        For Each open As Form In Application.OpenForms
            If TypeOf open Is T Then Return DirectCast(open, T)
        Next
        Return Nothing
    End Function
End Class
