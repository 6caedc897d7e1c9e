<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScannerDisabledLabelDesigner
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
        Me.DisabledDisplayLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.DoneButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelDisplayTB = New System.Windows.Forms.TextBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.UpdateButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.IndexUpButton = New System.Windows.Forms.Button()
        Me.IndexDownButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'DisabledDisplayLV
        '
        Me.DisabledDisplayLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.DisabledDisplayLV.FullRowSelect = True
        Me.DisabledDisplayLV.HideSelection = False
        Me.DisabledDisplayLV.Location = New System.Drawing.Point(13, 13)
        Me.DisabledDisplayLV.MultiSelect = False
        Me.DisabledDisplayLV.Name = "DisabledDisplayLV"
        Me.DisabledDisplayLV.Size = New System.Drawing.Size(351, 309)
        Me.DisabledDisplayLV.TabIndex = 0
        Me.DisabledDisplayLV.UseCompatibleStateImageBehavior = False
        Me.DisabledDisplayLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Label"
        Me.ColumnHeader1.Width = 81
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Base Text"
        Me.ColumnHeader2.Width = 265
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(288, 425)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DoneButton
        '
        Me.DoneButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.DoneButton.Location = New System.Drawing.Point(207, 425)
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Size = New System.Drawing.Size(75, 23)
        Me.DoneButton.TabIndex = 2
        Me.DoneButton.Text = "Done"
        Me.DoneButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 352)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Label Text:"
        '
        'LabelDisplayTB
        '
        Me.LabelDisplayTB.Location = New System.Drawing.Point(17, 369)
        Me.LabelDisplayTB.Name = "LabelDisplayTB"
        Me.LabelDisplayTB.Size = New System.Drawing.Size(347, 20)
        Me.LabelDisplayTB.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(97, 395)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 5
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'UpdateButton
        '
        Me.UpdateButton.Location = New System.Drawing.Point(17, 395)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(75, 23)
        Me.UpdateButton.TabIndex = 6
        Me.UpdateButton.Text = "Update"
        Me.UpdateButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(289, 328)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.DeleteButton.TabIndex = 7
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'IndexUpButton
        '
        Me.IndexUpButton.Location = New System.Drawing.Point(13, 328)
        Me.IndexUpButton.Name = "IndexUpButton"
        Me.IndexUpButton.Size = New System.Drawing.Size(43, 21)
        Me.IndexUpButton.TabIndex = 8
        Me.IndexUpButton.Text = "Up"
        Me.IndexUpButton.UseVisualStyleBackColor = True
        '
        'IndexDownButton
        '
        Me.IndexDownButton.Location = New System.Drawing.Point(62, 328)
        Me.IndexDownButton.Name = "IndexDownButton"
        Me.IndexDownButton.Size = New System.Drawing.Size(43, 21)
        Me.IndexDownButton.TabIndex = 9
        Me.IndexDownButton.Text = "Down"
        Me.IndexDownButton.UseVisualStyleBackColor = True
        '
        'ScannerDisabledLabelDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(376, 460)
        Me.Controls.Add(Me.IndexDownButton)
        Me.Controls.Add(Me.IndexUpButton)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.LabelDisplayTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DoneButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.DisabledDisplayLV)
        Me.Name = "ScannerDisabledLabelDesigner"
        Me.Text = "ScannerDisabledLabelDesigner"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DisabledDisplayLV As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents CancelButton As Button
    Friend WithEvents DoneButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents LabelDisplayTB As TextBox
    Friend WithEvents AddButton As Button
    Friend WithEvents UpdateButton As Button
    Friend WithEvents DeleteButton As Button
    Friend WithEvents IndexUpButton As Button
    Friend WithEvents IndexDownButton As Button
End Class
