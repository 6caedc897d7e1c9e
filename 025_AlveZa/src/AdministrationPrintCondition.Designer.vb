<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationPrintCondition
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
        Me.components = New System.ComponentModel.Container()
        Me.lvConditions = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtEditCondition = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenExpressionDesignerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboSource = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.cmdFillTags = New System.Windows.Forms.Button()
        Me.cmdFillEnvironment = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvConditions
        '
        Me.lvConditions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvConditions.FullRowSelect = True
        Me.lvConditions.HideSelection = False
        Me.lvConditions.Location = New System.Drawing.Point(14, 9)
        Me.lvConditions.Name = "lvConditions"
        Me.lvConditions.Size = New System.Drawing.Size(756, 241)
        Me.lvConditions.TabIndex = 66
        Me.lvConditions.UseCompatibleStateImageBehavior = False
        Me.lvConditions.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Conditions"
        Me.ColumnHeader3.Width = 736
        '
        'txtEditCondition
        '
        Me.txtEditCondition.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtEditCondition.Location = New System.Drawing.Point(14, 290)
        Me.txtEditCondition.Multiline = True
        Me.txtEditCondition.Name = "txtEditCondition"
        Me.txtEditCondition.Size = New System.Drawing.Size(756, 173)
        Me.txtEditCondition.TabIndex = 68
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenExpressionDesignerToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(211, 26)
        '
        'OpenExpressionDesignerToolStripMenuItem
        '
        Me.OpenExpressionDesignerToolStripMenuItem.Name = "OpenExpressionDesignerToolStripMenuItem"
        Me.OpenExpressionDesignerToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.OpenExpressionDesignerToolStripMenuItem.Text = "Open Expression Designer"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 274)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "Condition Text"
        '
        'cboSource
        '
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.FormattingEnabled = True
        Me.cboSource.Location = New System.Drawing.Point(12, 526)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(755, 21)
        Me.cboSource.TabIndex = 74
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 510)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 73
        Me.Label2.Text = "Source"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(652, 469)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(118, 23)
        Me.cmdApply.TabIndex = 75
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(528, 261)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(118, 23)
        Me.cmdAdd.TabIndex = 76
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(652, 261)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(118, 23)
        Me.cmdDelete.TabIndex = 77
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdInsert
        '
        Me.cmdInsert.Location = New System.Drawing.Point(649, 553)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(118, 23)
        Me.cmdInsert.TabIndex = 78
        Me.cmdInsert.Text = "Insert"
        Me.cmdInsert.UseVisualStyleBackColor = True
        '
        'cmdFillTags
        '
        Me.cmdFillTags.Location = New System.Drawing.Point(12, 553)
        Me.cmdFillTags.Name = "cmdFillTags"
        Me.cmdFillTags.Size = New System.Drawing.Size(118, 23)
        Me.cmdFillTags.TabIndex = 79
        Me.cmdFillTags.Text = "Fill Tags"
        Me.cmdFillTags.UseVisualStyleBackColor = True
        '
        'cmdFillEnvironment
        '
        Me.cmdFillEnvironment.Location = New System.Drawing.Point(12, 582)
        Me.cmdFillEnvironment.Name = "cmdFillEnvironment"
        Me.cmdFillEnvironment.Size = New System.Drawing.Size(118, 23)
        Me.cmdFillEnvironment.TabIndex = 80
        Me.cmdFillEnvironment.Text = "Fill Environment"
        Me.cmdFillEnvironment.UseVisualStyleBackColor = True
        '
        'AdministrationPrintCondition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 619)
        Me.Controls.Add(Me.cmdFillEnvironment)
        Me.Controls.Add(Me.cmdFillTags)
        Me.Controls.Add(Me.cmdInsert)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cboSource)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEditCondition)
        Me.Controls.Add(Me.lvConditions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationPrintCondition"
        Me.Text = "AdministrationPrintCondition"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvConditions As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtEditCondition As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents cmdFillTags As System.Windows.Forms.Button
    Friend WithEvents cmdFillEnvironment As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents OpenExpressionDesignerToolStripMenuItem As ToolStripMenuItem
End Class
