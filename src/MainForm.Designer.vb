<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.ServerName = New System.Windows.Forms.ComboBox
        Me.WindowsAuthentication = New System.Windows.Forms.RadioButton
        Me.SqlAuthentication = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Login = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Password = New System.Windows.Forms.TextBox
        Me.Connect = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.DatabaseName = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.OutputFolder = New System.Windows.Forms.TextBox
        Me.Browse = New System.Windows.Forms.Button
        Me.Generate = New System.Windows.Forms.Button
        Me.Progress = New System.Windows.Forms.ListBox
        Me.Status = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server:"
        '
        'ServerName
        '
        Me.ServerName.Location = New System.Drawing.Point(120, 12)
        Me.ServerName.Name = "ServerName"
        Me.ServerName.Size = New System.Drawing.Size(320, 21)
        Me.ServerName.TabIndex = 1
        '
        'WindowsAuthentication
        '
        Me.WindowsAuthentication.AutoSize = True
        Me.WindowsAuthentication.Checked = True
        Me.WindowsAuthentication.Location = New System.Drawing.Point(120, 40)
        Me.WindowsAuthentication.Name = "WindowsAuthentication"
        Me.WindowsAuthentication.Size = New System.Drawing.Size(140, 17)
        Me.WindowsAuthentication.TabIndex = 2
        Me.WindowsAuthentication.TabStop = True
        Me.WindowsAuthentication.Text = "Windows authentication"
        Me.WindowsAuthentication.UseVisualStyleBackColor = True
        '
        'SqlAuthentication
        '
        Me.SqlAuthentication.AutoSize = True
        Me.SqlAuthentication.Location = New System.Drawing.Point(120, 62)
        Me.SqlAuthentication.Name = "SqlAuthentication"
        Me.SqlAuthentication.Size = New System.Drawing.Size(150, 17)
        Me.SqlAuthentication.TabIndex = 3
        Me.SqlAuthentication.Text = "SQL Server authentication"
        Me.SqlAuthentication.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Login:"
        '
        'Login
        '
        Me.Login.Location = New System.Drawing.Point(120, 88)
        Me.Login.Name = "Login"
        Me.Login.Size = New System.Drawing.Size(200, 20)
        Me.Login.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Password:"
        '
        'Password
        '
        Me.Password.Location = New System.Drawing.Point(120, 114)
        Me.Password.Name = "Password"
        Me.Password.Size = New System.Drawing.Size(200, 20)
        Me.Password.TabIndex = 7
        Me.Password.UseSystemPasswordChar = True
        '
        'Connect
        '
        Me.Connect.Location = New System.Drawing.Point(120, 140)
        Me.Connect.Name = "Connect"
        Me.Connect.Size = New System.Drawing.Size(75, 23)
        Me.Connect.TabIndex = 8
        Me.Connect.Text = "Connect"
        Me.Connect.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Database:"
        '
        'DatabaseName
        '
        Me.DatabaseName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatabaseName.Location = New System.Drawing.Point(120, 173)
        Me.DatabaseName.Name = "DatabaseName"
        Me.DatabaseName.Size = New System.Drawing.Size(320, 21)
        Me.DatabaseName.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 205)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(71, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Output folder:"
        '
        'OutputFolder
        '
        Me.OutputFolder.Location = New System.Drawing.Point(120, 202)
        Me.OutputFolder.Name = "OutputFolder"
        Me.OutputFolder.Size = New System.Drawing.Size(239, 20)
        Me.OutputFolder.TabIndex = 12
        '
        'Browse
        '
        Me.Browse.Location = New System.Drawing.Point(365, 200)
        Me.Browse.Name = "Browse"
        Me.Browse.Size = New System.Drawing.Size(75, 23)
        Me.Browse.TabIndex = 13
        Me.Browse.Text = "Browse..."
        Me.Browse.UseVisualStyleBackColor = True
        '
        'Generate
        '
        Me.Generate.Enabled = False
        Me.Generate.Location = New System.Drawing.Point(120, 230)
        Me.Generate.Name = "Generate"
        Me.Generate.Size = New System.Drawing.Size(75, 23)
        Me.Generate.TabIndex = 14
        Me.Generate.Text = "Generate"
        Me.Generate.UseVisualStyleBackColor = True
        '
        'Progress
        '
        Me.Progress.FormattingEnabled = True
        Me.Progress.Location = New System.Drawing.Point(12, 262)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(428, 121)
        Me.Progress.TabIndex = 15
        '
        'Status
        '
        Me.Status.AutoSize = True
        Me.Status.Location = New System.Drawing.Point(12, 392)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(0, 13)
        Me.Status.TabIndex = 16
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 416)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.Generate)
        Me.Controls.Add(Me.Browse)
        Me.Controls.Add(Me.OutputFolder)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.DatabaseName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Connect)
        Me.Controls.Add(Me.Password)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Login)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SqlAuthentication)
        Me.Controls.Add(Me.WindowsAuthentication)
        Me.Controls.Add(Me.ServerName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DatabaseDocumenter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ServerName As System.Windows.Forms.ComboBox
    Friend WithEvents WindowsAuthentication As System.Windows.Forms.RadioButton
    Friend WithEvents SqlAuthentication As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Login As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Password As System.Windows.Forms.TextBox
    Friend WithEvents Connect As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DatabaseName As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents Browse As System.Windows.Forms.Button
    Friend WithEvents Generate As System.Windows.Forms.Button
    Friend WithEvents Progress As System.Windows.Forms.ListBox
    Friend WithEvents Status As System.Windows.Forms.Label
End Class
