<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OracleDiscovery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdLoadTables = New System.Windows.Forms.Button()
        Me.Tables = New System.Windows.Forms.ListBox()
        Me.cmdLoadFields = New System.Windows.Forms.Button()
        Me.Fields = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdLoadTables
        '
        Me.cmdLoadTables.Location = New System.Drawing.Point(60, 225)
        Me.cmdLoadTables.Name = "cmdLoadTables"
        Me.cmdLoadTables.Size = New System.Drawing.Size(86, 23)
        Me.cmdLoadTables.TabIndex = 0
        Me.cmdLoadTables.Text = "Load Tables"
        Me.cmdLoadTables.UseVisualStyleBackColor = True
        '
        'Tables
        '
        Me.Tables.FormattingEnabled = True
        Me.Tables.Location = New System.Drawing.Point(26, 7)
        Me.Tables.Name = "Tables"
        Me.Tables.Size = New System.Drawing.Size(152, 212)
        Me.Tables.TabIndex = 1
        '
        'cmdLoadFields
        '
        Me.cmdLoadFields.Location = New System.Drawing.Point(219, 225)
        Me.cmdLoadFields.Name = "cmdLoadFields"
        Me.cmdLoadFields.Size = New System.Drawing.Size(86, 23)
        Me.cmdLoadFields.TabIndex = 3
        Me.cmdLoadFields.Text = "Load Fields"
        Me.cmdLoadFields.UseVisualStyleBackColor = True
        '
        'Fields
        '
        Me.Fields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.Fields.Location = New System.Drawing.Point(200, 7)
        Me.Fields.Name = "Fields"
        Me.Fields.Size = New System.Drawing.Size(244, 212)
        Me.Fields.TabIndex = 4
        Me.Fields.UseCompatibleStateImageBehavior = False
        Me.Fields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 139
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Data Type"
        Me.ColumnHeader2.Width = 97
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 275)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Server"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(58, 272)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(100, 20)
        Me.txtServer.TabIndex = 6
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(205, 272)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(100, 20)
        Me.txtUser.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(167, 275)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "User"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(352, 272)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(100, 20)
        Me.txtPassword.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(315, 275)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Pass"
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(341, 225)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(86, 23)
        Me.cmdImport.TabIndex = 11
        Me.cmdImport.Text = "Import"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'OracleDiscovery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 300)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Fields)
        Me.Controls.Add(Me.cmdLoadFields)
        Me.Controls.Add(Me.Tables)
        Me.Controls.Add(Me.cmdLoadTables)
        Me.Name = "OracleDiscovery"
        Me.Text = "OracleDiscovery"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdLoadTables As Button
    Friend WithEvents Tables As ListBox
    Friend WithEvents cmdLoadFields As Button
    Friend WithEvents Fields As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents txtServer As TextBox
    Friend WithEvents txtUser As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmdImport As Button
End Class
