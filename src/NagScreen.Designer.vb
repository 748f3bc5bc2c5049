<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NagScreen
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Purchase = New System.Windows.Forms.Button
        Me.CloseForm = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(344, 39)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please note that DatabaseDocumenter is shareware. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "After a 15 day t" & _
            "rial period you must buy a license or remove" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "it from your computer."
        '
        'Purchase
        '
        Me.Purchase.Location = New System.Drawing.Point(15, 73)
        Me.Purchase.Name = "Purchase"
        Me.Purchase.Size = New System.Drawing.Size(75, 23)
        Me.Purchase.TabIndex = 2
        Me.Purchase.Text = "Purchase"
        Me.Purchase.UseVisualStyleBackColor = True
        '
        'CloseForm
        '
        Me.CloseForm.Location = New System.Drawing.Point(15, 102)
        Me.CloseForm.Name = "CloseForm"
        Me.CloseForm.Size = New System.Drawing.Size(75, 23)
        Me.CloseForm.TabIndex = 3
        Me.CloseForm.Text = "Close"
        Me.CloseForm.UseVisualStyleBackColor = True
        '
        'NagScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 151)
        Me.Controls.Add(Me.CloseForm)
        Me.Controls.Add(Me.Purchase)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximumSize = New System.Drawing.Size(400, 185)
        Me.MinimumSize = New System.Drawing.Size(400, 185)
        Me.Name = "NagScreen"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Please Purchase DatabaseDocumenter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Purchase As System.Windows.Forms.Button
    Friend WithEvents CloseForm As System.Windows.Forms.Button
End Class
