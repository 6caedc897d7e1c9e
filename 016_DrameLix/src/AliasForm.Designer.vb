<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliasForm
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
        Me.AliasesListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DoneButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.AutoGenerateButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'AliasesListView
        '
        Me.AliasesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.AliasesListView.Location = New System.Drawing.Point(13, 13)
        Me.AliasesListView.Name = "AliasesListView"
        Me.AliasesListView.Size = New System.Drawing.Size(404, 559)
        Me.AliasesListView.TabIndex = 0
        Me.AliasesListView.UseCompatibleStateImageBehavior = False
        Me.AliasesListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Alias"
        Me.ColumnHeader1.Width = 164
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Tag"
        Me.ColumnHeader2.Width = 236
        '
        'DoneButton
        '
        Me.DoneButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.DoneButton.Location = New System.Drawing.Point(342, 578)
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Size = New System.Drawing.Size(75, 23)
        Me.DoneButton.TabIndex = 1
        Me.DoneButton.Text = "Done"
        Me.DoneButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(94, 578)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.DeleteButton.TabIndex = 3
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(13, 578)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 4
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'AutoGenerateButton
        '
        Me.AutoGenerateButton.Location = New System.Drawing.Point(209, 578)
        Me.AutoGenerateButton.Name = "AutoGenerateButton"
        Me.AutoGenerateButton.Size = New System.Drawing.Size(90, 23)
        Me.AutoGenerateButton.TabIndex = 5
        Me.AutoGenerateButton.Text = "Auto-Generate"
        Me.AutoGenerateButton.UseVisualStyleBackColor = True
        '
        'AliasForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(429, 613)
        Me.Controls.Add(Me.AutoGenerateButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.DoneButton)
        Me.Controls.Add(Me.AliasesListView)
        Me.Name = "AliasForm"
        Me.Text = "AliasForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AliasesListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DoneButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents AutoGenerateButton As System.Windows.Forms.Button
End Class
