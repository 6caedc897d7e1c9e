<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationColor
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
        Me.components = New System.ComponentModel.Container
        Me.lvColor = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.lblSample = New System.Windows.Forms.Label
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.pnlFore = New System.Windows.Forms.Panel
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdFore = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdAccept = New System.Windows.Forms.Button
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'lvColor
        '
        Me.lvColor.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvColor.FullRowSelect = True
        Me.lvColor.Location = New System.Drawing.Point(12, 29)
        Me.lvColor.MultiSelect = False
        Me.lvColor.Name = "lvColor"
        Me.lvColor.Size = New System.Drawing.Size(240, 193)
        Me.lvColor.TabIndex = 0
        Me.lvColor.UseCompatibleStateImageBehavior = False
        Me.lvColor.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Color Name"
        Me.ColumnHeader1.Width = 220
        '
        'lblSample
        '
        Me.lblSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSample.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSample.Location = New System.Drawing.Point(258, 181)
        Me.lblSample.Name = "lblSample"
        Me.lblSample.Size = New System.Drawing.Size(127, 42)
        Me.lblSample.TabIndex = 10
        Me.lblSample.Text = "Sample"
        Me.lblSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlBack
        '
        Me.pnlBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBack.Location = New System.Drawing.Point(258, 106)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(127, 42)
        Me.pnlBack.TabIndex = 9
        '
        'pnlFore
        '
        Me.pnlFore.BackColor = System.Drawing.Color.Black
        Me.pnlFore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFore.Location = New System.Drawing.Point(258, 29)
        Me.pnlFore.Name = "pnlFore"
        Me.pnlFore.Size = New System.Drawing.Size(127, 42)
        Me.pnlFore.TabIndex = 8
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(258, 154)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(127, 23)
        Me.cmdBack.TabIndex = 7
        Me.cmdBack.Text = "Background"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdFore
        '
        Me.cmdFore.Location = New System.Drawing.Point(257, 77)
        Me.cmdFore.Name = "cmdFore"
        Me.cmdFore.Size = New System.Drawing.Size(127, 23)
        Me.cmdFore.TabIndex = 6
        Me.cmdFore.Text = "Foreground"
        Me.cmdFore.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Colors"
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(258, 226)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(126, 23)
        Me.cmdAccept.TabIndex = 12
        Me.cmdAccept.Text = "Save New Colors"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'mnuContext
        '
        Me.mnuContext.Name = "mnuContext"
        Me.mnuContext.Size = New System.Drawing.Size(61, 4)
        '
        'AdministrationColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 260)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSample)
        Me.Controls.Add(Me.pnlBack)
        Me.Controls.Add(Me.pnlFore)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdFore)
        Me.Controls.Add(Me.lvColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationColor"
        Me.Text = "Beltador Colors"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvColor As System.Windows.Forms.ListView
    Friend WithEvents lblSample As System.Windows.Forms.Label
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents pnlFore As System.Windows.Forms.Panel
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdFore As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
End Class
