<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Browser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PurchasePage = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'PurchasePage
        '
        Me.PurchasePage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PurchasePage.Location = New System.Drawing.Point(0, 0)
        Me.PurchasePage.Name = "PurchasePage"
        Me.PurchasePage.Size = New System.Drawing.Size(784, 561)
        Me.PurchasePage.TabIndex = 0
        '
        'Browser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.PurchasePage)
        Me.Name = "Browser"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Purchase DatabaseDocumenter"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PurchasePage As System.Windows.Forms.WebBrowser
End Class
