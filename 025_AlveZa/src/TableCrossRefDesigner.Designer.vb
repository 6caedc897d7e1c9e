<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableCrossRefDesigner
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SourceTableTypeCB = New System.Windows.Forms.ComboBox()
        Me.FlatFileLocationPanel = New System.Windows.Forms.Panel()
        Me.SourceTablePathButton = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PreDefinedTablePanel = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.SQLQueryPanel = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FlatFileLocationPanel.SuspendLayout()
        Me.PreDefinedTablePanel.SuspendLayout()
        Me.SQLQueryPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source Table"
        '
        'SourceTableTypeCB
        '
        Me.SourceTableTypeCB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceTableTypeCB.FormattingEnabled = True
        Me.SourceTableTypeCB.Location = New System.Drawing.Point(17, 49)
        Me.SourceTableTypeCB.Name = "SourceTableTypeCB"
        Me.SourceTableTypeCB.Size = New System.Drawing.Size(200, 24)
        Me.SourceTableTypeCB.TabIndex = 1
        '
        'FlatFileLocationPanel
        '
        Me.FlatFileLocationPanel.Controls.Add(Me.SourceTablePathButton)
        Me.FlatFileLocationPanel.Controls.Add(Me.TextBox1)
        Me.FlatFileLocationPanel.Controls.Add(Me.Label4)
        Me.FlatFileLocationPanel.Location = New System.Drawing.Point(223, 49)
        Me.FlatFileLocationPanel.Name = "FlatFileLocationPanel"
        Me.FlatFileLocationPanel.Size = New System.Drawing.Size(409, 58)
        Me.FlatFileLocationPanel.TabIndex = 2
        '
        'SourceTablePathButton
        '
        Me.SourceTablePathButton.Location = New System.Drawing.Point(356, 3)
        Me.SourceTablePathButton.Name = "SourceTablePathButton"
        Me.SourceTablePathButton.Size = New System.Drawing.Size(43, 23)
        Me.SourceTablePathButton.TabIndex = 2
        Me.SourceTablePathButton.Text = "..."
        Me.SourceTablePathButton.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(80, 6)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(270, 20)
        Me.TextBox1.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "File Location:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Source Table Type"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(223, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Source Table Location"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PreDefinedTablePanel
        '
        Me.PreDefinedTablePanel.Controls.Add(Me.ComboBox1)
        Me.PreDefinedTablePanel.Controls.Add(Me.Label5)
        Me.PreDefinedTablePanel.Location = New System.Drawing.Point(223, 49)
        Me.PreDefinedTablePanel.Name = "PreDefinedTablePanel"
        Me.PreDefinedTablePanel.Size = New System.Drawing.Size(409, 58)
        Me.PreDefinedTablePanel.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Beltador Table:"
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(93, 3)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(200, 24)
        Me.ComboBox1.TabIndex = 2
        '
        'SQLQueryPanel
        '
        Me.SQLQueryPanel.Controls.Add(Me.TextBox3)
        Me.SQLQueryPanel.Controls.Add(Me.TextBox2)
        Me.SQLQueryPanel.Controls.Add(Me.Label7)
        Me.SQLQueryPanel.Controls.Add(Me.Label6)
        Me.SQLQueryPanel.Location = New System.Drawing.Point(223, 49)
        Me.SQLQueryPanel.Name = "SQLQueryPanel"
        Me.SQLQueryPanel.Size = New System.Drawing.Size(409, 115)
        Me.SQLQueryPanel.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Connection String:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Query:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(105, 10)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(287, 46)
        Me.TextBox2.TabIndex = 2
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(105, 62)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(287, 46)
        Me.TextBox3.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(639, 49)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Load"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TableCrossRefDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1031, 510)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.SQLQueryPanel)
        Me.Controls.Add(Me.PreDefinedTablePanel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FlatFileLocationPanel)
        Me.Controls.Add(Me.SourceTableTypeCB)
        Me.Controls.Add(Me.Label1)
        Me.Name = "TableCrossRefDesigner"
        Me.Text = "TableCrossRefDesigner"
        Me.FlatFileLocationPanel.ResumeLayout(False)
        Me.FlatFileLocationPanel.PerformLayout()
        Me.PreDefinedTablePanel.ResumeLayout(False)
        Me.PreDefinedTablePanel.PerformLayout()
        Me.SQLQueryPanel.ResumeLayout(False)
        Me.SQLQueryPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents SourceTableTypeCB As ComboBox
    Friend WithEvents FlatFileLocationPanel As Panel
    Friend WithEvents SourceTablePathButton As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents PreDefinedTablePanel As Panel
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents SQLQueryPanel As Panel
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Button1 As Button
End Class
