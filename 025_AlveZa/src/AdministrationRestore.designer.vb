<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationRestore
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
        Me.FileView = New System.Windows.Forms.ListView()
        Me.DateView = New System.Windows.Forms.ListView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'FileView
        '
        Me.FileView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.FileView.Location = New System.Drawing.Point(1, 2)
        Me.FileView.Name = "FileView"
        Me.FileView.Size = New System.Drawing.Size(168, 347)
        Me.FileView.TabIndex = 0
        Me.FileView.UseCompatibleStateImageBehavior = False
        Me.FileView.View = System.Windows.Forms.View.Details
        '
        'DateView
        '
        Me.DateView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.DateView.Location = New System.Drawing.Point(199, 2)
        Me.DateView.Name = "DateView"
        Me.DateView.Size = New System.Drawing.Size(168, 347)
        Me.DateView.TabIndex = 1
        Me.DateView.UseCompatibleStateImageBehavior = False
        Me.DateView.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(142, 354)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Restore"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "File Name"
        Me.ColumnHeader1.Width = 164
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Snapshots"
        Me.ColumnHeader2.Width = 164
        '
        'AdministrationRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(369, 381)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DateView)
        Me.Controls.Add(Me.FileView)
        Me.Name = "AdministrationRestore"
        Me.Text = "AdministrationRestore"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FileView As ListView
    Friend WithEvents DateView As ListView
    Friend WithEvents Button1 As Button
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
End Class
