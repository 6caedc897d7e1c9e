<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationTag_Import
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
        Me.lvGroups = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cdBrowse = New System.Windows.Forms.Button()
        Me.radTotalRefersh = New System.Windows.Forms.RadioButton()
        Me.radReplaceCreate = New System.Windows.Forms.RadioButton()
        Me.chkGroups = New System.Windows.Forms.CheckBox()
        Me.radDescriptions = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lvGroups
        '
        Me.lvGroups.CheckBoxes = True
        Me.lvGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvGroups.FullRowSelect = True
        Me.lvGroups.HideSelection = False
        Me.lvGroups.Location = New System.Drawing.Point(12, 25)
        Me.lvGroups.Name = "lvGroups"
        Me.lvGroups.Size = New System.Drawing.Size(565, 280)
        Me.lvGroups.TabIndex = 2
        Me.lvGroups.UseCompatibleStateImageBehavior = False
        Me.lvGroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 193
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Source"
        Me.ColumnHeader2.Width = 145
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Frequency"
        Me.ColumnHeader3.Width = 72
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Designator"
        Me.ColumnHeader4.Width = 134
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(460, 350)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(117, 36)
        Me.cmdImport.TabIndex = 12
        Me.cmdImport.Text = "Import Now"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(12, 324)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(535, 20)
        Me.txtFile.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 308)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "File to import"
        '
        'cdBrowse
        '
        Me.cdBrowse.Location = New System.Drawing.Point(553, 323)
        Me.cdBrowse.Name = "cdBrowse"
        Me.cdBrowse.Size = New System.Drawing.Size(24, 20)
        Me.cdBrowse.TabIndex = 15
        Me.cdBrowse.Text = "..."
        Me.cdBrowse.UseVisualStyleBackColor = True
        '
        'radTotalRefersh
        '
        Me.radTotalRefersh.AutoSize = True
        Me.radTotalRefersh.Checked = True
        Me.radTotalRefersh.Location = New System.Drawing.Point(12, 350)
        Me.radTotalRefersh.Name = "radTotalRefersh"
        Me.radTotalRefersh.Size = New System.Drawing.Size(283, 17)
        Me.radTotalRefersh.TabIndex = 16
        Me.radTotalRefersh.TabStop = True
        Me.radTotalRefersh.Text = "Delete existing tags in these groups and import all new."
        Me.radTotalRefersh.UseVisualStyleBackColor = True
        '
        'radReplaceCreate
        '
        Me.radReplaceCreate.AutoSize = True
        Me.radReplaceCreate.Location = New System.Drawing.Point(12, 369)
        Me.radReplaceCreate.Name = "radReplaceCreate"
        Me.radReplaceCreate.Size = New System.Drawing.Size(206, 17)
        Me.radReplaceCreate.TabIndex = 17
        Me.radReplaceCreate.Text = "Replace existing tags and create new."
        Me.radReplaceCreate.UseVisualStyleBackColor = True
        '
        'chkGroups
        '
        Me.chkGroups.AutoSize = True
        Me.chkGroups.Location = New System.Drawing.Point(12, 6)
        Me.chkGroups.Name = "chkGroups"
        Me.chkGroups.Size = New System.Drawing.Size(60, 17)
        Me.chkGroups.TabIndex = 18
        Me.chkGroups.Text = "Groups"
        Me.chkGroups.UseVisualStyleBackColor = True
        '
        'radDescriptions
        '
        Me.radDescriptions.AutoSize = True
        Me.radDescriptions.Location = New System.Drawing.Point(12, 389)
        Me.radDescriptions.Name = "radDescriptions"
        Me.radDescriptions.Size = New System.Drawing.Size(179, 17)
        Me.radDescriptions.TabIndex = 19
        Me.radDescriptions.Text = "Load Descriptions for Array Tags"
        Me.radDescriptions.UseVisualStyleBackColor = True
        '
        'AdministrationTag_Import
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 452)
        Me.Controls.Add(Me.radDescriptions)
        Me.Controls.Add(Me.radReplaceCreate)
        Me.Controls.Add(Me.radTotalRefersh)
        Me.Controls.Add(Me.cdBrowse)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.lvGroups)
        Me.Controls.Add(Me.chkGroups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationTag_Import"
        Me.Text = "AdministrationTag_Form"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvGroups As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents cmdImport As Button
    Friend WithEvents txtFile As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cdBrowse As Button
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents radTotalRefersh As RadioButton
    Friend WithEvents radReplaceCreate As RadioButton
    Friend WithEvents chkGroups As CheckBox
    Friend WithEvents radDescriptions As RadioButton
End Class
