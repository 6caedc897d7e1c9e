<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataDump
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataDump))
        Me.lvTables = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdDownload = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.cboReturn = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.radExclude = New System.Windows.Forms.RadioButton()
        Me.radInclude = New System.Windows.Forms.RadioButton()
        Me.radReplace = New System.Windows.Forms.RadioButton()
        Me.ShowBox = New System.Windows.Forms.CheckBox()
        Me.OpenBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lvTables
        '
        Me.lvTables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvTables.FullRowSelect = True
        Me.lvTables.HideSelection = False
        Me.lvTables.Location = New System.Drawing.Point(13, 13)
        Me.lvTables.MultiSelect = False
        Me.lvTables.Name = "lvTables"
        Me.lvTables.Size = New System.Drawing.Size(635, 218)
        Me.lvTables.TabIndex = 0
        Me.lvTables.UseCompatibleStateImageBehavior = False
        Me.lvTables.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Table Name"
        Me.ColumnHeader1.Width = 96
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 516
        '
        'cmdDownload
        '
        Me.cmdDownload.Location = New System.Drawing.Point(571, 281)
        Me.cmdDownload.Name = "cmdDownload"
        Me.cmdDownload.Size = New System.Drawing.Size(77, 38)
        Me.cmdDownload.TabIndex = 1
        Me.cmdDownload.Text = "Download"
        Me.cmdDownload.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(5, 243)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(164, 76)
        Me.lblMessage.TabIndex = 2
        '
        'cboReturn
        '
        Me.cboReturn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReturn.FormattingEnabled = True
        Me.cboReturn.Items.AddRange(New Object() {".CSV (Comman Separated Variable, for Excel)", ".XML", ".XSLX"})
        Me.cboReturn.Location = New System.Drawing.Point(177, 261)
        Me.cboReturn.Name = "cboReturn"
        Me.cboReturn.Size = New System.Drawing.Size(354, 21)
        Me.cboReturn.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(177, 245)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Return Type"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(177, 285)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "ID Lookup Options"
        '
        'radExclude
        '
        Me.radExclude.AutoSize = True
        Me.radExclude.Checked = True
        Me.radExclude.Location = New System.Drawing.Point(175, 302)
        Me.radExclude.Name = "radExclude"
        Me.radExclude.Size = New System.Drawing.Size(107, 17)
        Me.radExclude.TabIndex = 6
        Me.radExclude.TabStop = True
        Me.radExclude.Text = "Exclude Lookups"
        Me.radExclude.UseVisualStyleBackColor = True
        '
        'radInclude
        '
        Me.radInclude.AutoSize = True
        Me.radInclude.Location = New System.Drawing.Point(288, 302)
        Me.radInclude.Name = "radInclude"
        Me.radInclude.Size = New System.Drawing.Size(123, 17)
        Me.radInclude.TabIndex = 7
        Me.radInclude.Text = "Include Lookup Text"
        Me.radInclude.UseVisualStyleBackColor = True
        '
        'radReplace
        '
        Me.radReplace.AutoSize = True
        Me.radReplace.Location = New System.Drawing.Point(411, 301)
        Me.radReplace.Name = "radReplace"
        Me.radReplace.Size = New System.Drawing.Size(155, 17)
        Me.radReplace.TabIndex = 8
        Me.radReplace.Text = "Replace Lookups with Text"
        Me.radReplace.UseVisualStyleBackColor = True
        '
        'ShowBox
        '
        Me.ShowBox.AutoSize = True
        Me.ShowBox.Location = New System.Drawing.Point(571, 258)
        Me.ShowBox.Name = "ShowBox"
        Me.ShowBox.Size = New System.Drawing.Size(72, 17)
        Me.ShowBox.TabIndex = 9
        Me.ShowBox.Text = "Show File"
        Me.ShowBox.UseVisualStyleBackColor = True
        '
        'OpenBox
        '
        Me.OpenBox.AutoSize = True
        Me.OpenBox.Checked = True
        Me.OpenBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpenBox.Location = New System.Drawing.Point(571, 237)
        Me.OpenBox.Name = "OpenBox"
        Me.OpenBox.Size = New System.Drawing.Size(71, 17)
        Me.OpenBox.TabIndex = 10
        Me.OpenBox.Text = "Open File"
        Me.OpenBox.UseVisualStyleBackColor = True
        '
        'DataDump
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 330)
        Me.Controls.Add(Me.OpenBox)
        Me.Controls.Add(Me.ShowBox)
        Me.Controls.Add(Me.radReplace)
        Me.Controls.Add(Me.radInclude)
        Me.Controls.Add(Me.radExclude)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboReturn)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.cmdDownload)
        Me.Controls.Add(Me.lvTables)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataDump"
        Me.Text = "DataDump"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvTables As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents cmdDownload As Button
    Friend WithEvents lblMessage As Label
    Friend WithEvents cboReturn As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents radExclude As RadioButton
    Friend WithEvents radInclude As RadioButton
    Friend WithEvents radReplace As RadioButton
    Friend WithEvents ShowBox As CheckBox
    Friend WithEvents OpenBox As CheckBox
End Class
