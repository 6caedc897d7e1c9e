<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XMLDiscovery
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
        Me.lvTable = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDataFile = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdDataFile = New System.Windows.Forms.Button()
        Me.cmdScan = New System.Windows.Forms.Button()
        Me.cmdSelectTable = New System.Windows.Forms.Button()
        Me.cmdSchemaFile = New System.Windows.Forms.Button()
        Me.txtSchemaFile = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lvTable
        '
        Me.lvTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvTable.HideSelection = False
        Me.lvTable.Location = New System.Drawing.Point(12, 159)
        Me.lvTable.Name = "lvTable"
        Me.lvTable.Size = New System.Drawing.Size(366, 236)
        Me.lvTable.TabIndex = 11
        Me.lvTable.UseCompatibleStateImageBehavior = False
        Me.lvTable.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Table"
        Me.ColumnHeader2.Width = 314
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Data File"
        '
        'txtDataFile
        '
        Me.txtDataFile.Location = New System.Drawing.Point(12, 25)
        Me.txtDataFile.Name = "txtDataFile"
        Me.txtDataFile.Size = New System.Drawing.Size(333, 20)
        Me.txtDataFile.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Schema Loading"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"No Schema", "Infer Schema", "Load In-Line Schema", "Load Schema Only", "Load External Schema"})
        Me.ComboBox1.Location = New System.Drawing.Point(12, 102)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(366, 21)
        Me.ComboBox1.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 143)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Tables"
        '
        'cmdDataFile
        '
        Me.cmdDataFile.Location = New System.Drawing.Point(351, 25)
        Me.cmdDataFile.Name = "cmdDataFile"
        Me.cmdDataFile.Size = New System.Drawing.Size(27, 20)
        Me.cmdDataFile.TabIndex = 20
        Me.cmdDataFile.Text = "..."
        Me.cmdDataFile.UseVisualStyleBackColor = True
        '
        'cmdScan
        '
        Me.cmdScan.Location = New System.Drawing.Point(229, 129)
        Me.cmdScan.Name = "cmdScan"
        Me.cmdScan.Size = New System.Drawing.Size(149, 23)
        Me.cmdScan.TabIndex = 22
        Me.cmdScan.Text = "Scan For Tables"
        Me.cmdScan.UseVisualStyleBackColor = True
        '
        'cmdSelectTable
        '
        Me.cmdSelectTable.Location = New System.Drawing.Point(229, 402)
        Me.cmdSelectTable.Name = "cmdSelectTable"
        Me.cmdSelectTable.Size = New System.Drawing.Size(148, 23)
        Me.cmdSelectTable.TabIndex = 23
        Me.cmdSelectTable.Text = "Select"
        Me.cmdSelectTable.UseVisualStyleBackColor = True
        '
        'cmdSchemaFile
        '
        Me.cmdSchemaFile.Location = New System.Drawing.Point(351, 64)
        Me.cmdSchemaFile.Name = "cmdSchemaFile"
        Me.cmdSchemaFile.Size = New System.Drawing.Size(27, 20)
        Me.cmdSchemaFile.TabIndex = 26
        Me.cmdSchemaFile.Text = "..."
        Me.cmdSchemaFile.UseVisualStyleBackColor = True
        '
        'txtSchemaFile
        '
        Me.txtSchemaFile.Location = New System.Drawing.Point(12, 64)
        Me.txtSchemaFile.Name = "txtSchemaFile"
        Me.txtSchemaFile.Size = New System.Drawing.Size(333, 20)
        Me.txtSchemaFile.TabIndex = 25
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Schema File"
        '
        'XMLDiscovery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 432)
        Me.Controls.Add(Me.cmdSchemaFile)
        Me.Controls.Add(Me.txtSchemaFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdSelectTable)
        Me.Controls.Add(Me.cmdScan)
        Me.Controls.Add(Me.cmdDataFile)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDataFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvTable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "XMLDiscovery"
        Me.Text = "XMLDiscovery"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvTable As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents txtDataFile As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdDataFile As Button
    Friend WithEvents cmdScan As Button
    Friend WithEvents cmdSelectTable As Button
    Friend WithEvents cmdSchemaFile As Button
    Friend WithEvents txtSchemaFile As TextBox
    Friend WithEvents Label2 As Label
End Class
