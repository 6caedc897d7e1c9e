<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManualFunction
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.fparam = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.fname = New System.Windows.Forms.ListView
        Me.TxtEdit = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Function Name"
        '
        'fparam
        '
        Me.fparam.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.fparam.FullRowSelect = True
        Me.fparam.LabelEdit = True
        Me.fparam.Location = New System.Drawing.Point(164, 44)
        Me.fparam.Name = "fparam"
        Me.fparam.Size = New System.Drawing.Size(251, 290)
        Me.fparam.TabIndex = 4
        Me.fparam.UseCompatibleStateImageBehavior = False
        Me.fparam.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 102
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Value Source"
        Me.ColumnHeader2.Width = 145
        '
        'fname
        '
        Me.fname.Location = New System.Drawing.Point(4, 44)
        Me.fname.Name = "fname"
        Me.fname.Size = New System.Drawing.Size(154, 290)
        Me.fname.TabIndex = 5
        Me.fname.UseCompatibleStateImageBehavior = False
        '
        'TxtEdit
        '
        Me.TxtEdit.Location = New System.Drawing.Point(479, 0)
        Me.TxtEdit.Name = "TxtEdit"
        Me.TxtEdit.Size = New System.Drawing.Size(100, 20)
        Me.TxtEdit.TabIndex = 6
        '
        'ManualFunction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TxtEdit)
        Me.Controls.Add(Me.fname)
        Me.Controls.Add(Me.fparam)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ManualFunction"
        Me.Size = New System.Drawing.Size(418, 362)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fparam As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents fname As System.Windows.Forms.ListView
    Friend WithEvents TxtEdit As System.Windows.Forms.TextBox
End Class
