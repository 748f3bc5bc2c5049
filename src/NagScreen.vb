''' <summary>
''' Form whose CloseForm button closes it and whose Purchase button opens a Browser window modally.
''' </summary>
Public Class NagScreen

    Private Sub Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseForm.Click
        Me.Close()
    End Sub

    Private Sub Purchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Purchase.Click
        Dim browser As New Browser
        browser.ShowDialog()
    End Sub
End Class
