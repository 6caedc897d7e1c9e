<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationTag_Import_Alias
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
        Me.lvPLCs = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.radReplaceCreate = New System.Windows.Forms.RadioButton()
        Me.radTotalRefersh = New System.Windows.Forms.RadioButton()
        Me.cdBrowse = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.chkPLCs = New System.Windows.Forms.CheckBox()
        Me.IOForceCB = New System.Windows.Forms.CheckBox()
        Me.IOInputWordsUD = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.IOOutputWordsUD = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.IOWordSizeUD = New System.Windows.Forms.NumericUpDown()
        Me.GenerateDiffCB = New System.Windows.Forms.CheckBox()
        CType(Me.IOInputWordsUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IOOutputWordsUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IOWordSizeUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvPLCs
        '
        Me.lvPLCs.CheckBoxes = True
        Me.lvPLCs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvPLCs.FullRowSelect = True
        Me.lvPLCs.HideSelection = False
        Me.lvPLCs.Location = New System.Drawing.Point(12, 31)
        Me.lvPLCs.Name = "lvPLCs"
        Me.lvPLCs.Size = New System.Drawing.Size(565, 280)
        Me.lvPLCs.TabIndex = 20
        Me.lvPLCs.UseCompatibleStateImageBehavior = False
        Me.lvPLCs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 193
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 145
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "IP"
        Me.ColumnHeader3.Width = 128
        '
        'radReplaceCreate
        '
        Me.radReplaceCreate.AutoSize = True
        Me.radReplaceCreate.Location = New System.Drawing.Point(12, 375)
        Me.radReplaceCreate.Name = "radReplaceCreate"
        Me.radReplaceCreate.Size = New System.Drawing.Size(206, 17)
        Me.radReplaceCreate.TabIndex = 26
        Me.radReplaceCreate.Text = "Replace existing tags and create new."
        Me.radReplaceCreate.UseVisualStyleBackColor = True
        '
        'radTotalRefersh
        '
        Me.radTotalRefersh.AutoSize = True
        Me.radTotalRefersh.Checked = True
        Me.radTotalRefersh.Location = New System.Drawing.Point(12, 356)
        Me.radTotalRefersh.Name = "radTotalRefersh"
        Me.radTotalRefersh.Size = New System.Drawing.Size(283, 17)
        Me.radTotalRefersh.TabIndex = 25
        Me.radTotalRefersh.TabStop = True
        Me.radTotalRefersh.Text = "Delete existing tags in these groups and import all new."
        Me.radTotalRefersh.UseVisualStyleBackColor = True
        '
        'cdBrowse
        '
        Me.cdBrowse.Location = New System.Drawing.Point(553, 330)
        Me.cdBrowse.Name = "cdBrowse"
        Me.cdBrowse.Size = New System.Drawing.Size(24, 20)
        Me.cdBrowse.TabIndex = 24
        Me.cdBrowse.Text = "..."
        Me.cdBrowse.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 314)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "File to import"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(12, 330)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(535, 20)
        Me.txtFile.TabIndex = 22
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(460, 356)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(117, 36)
        Me.cmdImport.TabIndex = 21
        Me.cmdImport.Text = "Import Now"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'chkPLCs
        '
        Me.chkPLCs.AutoSize = True
        Me.chkPLCs.Location = New System.Drawing.Point(12, 12)
        Me.chkPLCs.Name = "chkPLCs"
        Me.chkPLCs.Size = New System.Drawing.Size(51, 17)
        Me.chkPLCs.TabIndex = 27
        Me.chkPLCs.Text = "PLCs"
        Me.chkPLCs.UseVisualStyleBackColor = True
        '
        'IOForceCB
        '
        Me.IOForceCB.AutoSize = True
        Me.IOForceCB.Location = New System.Drawing.Point(12, 399)
        Me.IOForceCB.Name = "IOForceCB"
        Me.IOForceCB.Size = New System.Drawing.Size(145, 17)
        Me.IOForceCB.TabIndex = 28
        Me.IOForceCB.Text = "Include BeltadorIOForce"
        Me.IOForceCB.UseVisualStyleBackColor = True
        '
        'IOInputWordsUD
        '
        Me.IOInputWordsUD.Location = New System.Drawing.Point(254, 399)
        Me.IOInputWordsUD.Name = "IOInputWordsUD"
        Me.IOInputWordsUD.Size = New System.Drawing.Size(41, 20)
        Me.IOInputWordsUD.TabIndex = 29
        Me.IOInputWordsUD.Value = New Decimal(New Integer() {11, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(180, 399)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Input Words:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(301, 399)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Output Words:"
        '
        'IOOutputWordsUD
        '
        Me.IOOutputWordsUD.Location = New System.Drawing.Point(383, 399)
        Me.IOOutputWordsUD.Name = "IOOutputWordsUD"
        Me.IOOutputWordsUD.Size = New System.Drawing.Size(41, 20)
        Me.IOOutputWordsUD.TabIndex = 31
        Me.IOOutputWordsUD.Value = New Decimal(New Integer() {11, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(430, 399)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Word Size:"
        '
        'IOWordSizeUD
        '
        Me.IOWordSizeUD.Location = New System.Drawing.Point(495, 398)
        Me.IOWordSizeUD.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.IOWordSizeUD.Name = "IOWordSizeUD"
        Me.IOWordSizeUD.Size = New System.Drawing.Size(41, 20)
        Me.IOWordSizeUD.TabIndex = 33
        Me.IOWordSizeUD.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'GenerateDiffCB
        '
        Me.GenerateDiffCB.AutoSize = True
        Me.GenerateDiffCB.Location = New System.Drawing.Point(309, 356)
        Me.GenerateDiffCB.Name = "GenerateDiffCB"
        Me.GenerateDiffCB.Size = New System.Drawing.Size(123, 17)
        Me.GenerateDiffCB.TabIndex = 35
        Me.GenerateDiffCB.Text = "Generate Taglist Diff"
        Me.GenerateDiffCB.UseVisualStyleBackColor = True
        '
        'AdministrationTag_Import_Alias
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 421)
        Me.Controls.Add(Me.GenerateDiffCB)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.IOWordSizeUD)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.IOOutputWordsUD)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.IOInputWordsUD)
        Me.Controls.Add(Me.IOForceCB)
        Me.Controls.Add(Me.lvPLCs)
        Me.Controls.Add(Me.radReplaceCreate)
        Me.Controls.Add(Me.radTotalRefersh)
        Me.Controls.Add(Me.cdBrowse)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.chkPLCs)
        Me.Name = "AdministrationTag_Import_Alias"
        Me.Text = "AdministrationTag_Import_Alias"
        CType(Me.IOInputWordsUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IOOutputWordsUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IOWordSizeUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvPLCs As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents radReplaceCreate As System.Windows.Forms.RadioButton
    Friend WithEvents radTotalRefersh As System.Windows.Forms.RadioButton
    Friend WithEvents cdBrowse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents chkPLCs As System.Windows.Forms.CheckBox
    Friend WithEvents IOForceCB As System.Windows.Forms.CheckBox
    Friend WithEvents IOInputWordsUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IOOutputWordsUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents IOWordSizeUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents GenerateDiffCB As System.Windows.Forms.CheckBox
End Class
