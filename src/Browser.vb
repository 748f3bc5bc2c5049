''' <summary>
''' Shows the vendor's purchase page, the site named in every page's footer.
''' </summary>
Public Class Browser

    Private Const PURCHASE_URL As String = "http://www.documenter-vendor.example"

    Private Sub Browser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PurchasePage.Navigate(PURCHASE_URL)
    End Sub
End Class
