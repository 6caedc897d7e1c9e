<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Tools_ColorPicker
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
        Me.cmdFore = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cboColor = New System.Windows.Forms.ComboBox
        Me.pnlFore = New System.Windows.Forms.Panel
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.lblSample = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblSample_Default = New System.Windows.Forms.Label
        Me.cmdSelectCustom = New System.Windows.Forms.Button
        Me.cmdSelectDefault = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdFore
        '
        Me.cmdFore.Location = New System.Drawing.Point(12, 93)
        Me.cmdFore.Name = "cmdFore"
        Me.cmdFore.Size = New System.Drawing.Size(127, 23)
        Me.cmdFore.TabIndex = 0
        Me.cmdFore.Text = "Foreground"
        Me.cmdFore.UseVisualStyleBackColor = True
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(145, 93)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(127, 23)
        Me.cmdBack.TabIndex = 1
        Me.cmdBack.Text = "Background"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cboColor
        '
        Me.cboColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColor.FormattingEnabled = True
        Me.cboColor.Location = New System.Drawing.Point(12, 151)
        Me.cboColor.Name = "cboColor"
        Me.cboColor.Size = New System.Drawing.Size(260, 21)
        Me.cboColor.TabIndex = 2
        '
        'pnlFore
        '
        Me.pnlFore.BackColor = System.Drawing.Color.Black
        Me.pnlFore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFore.Location = New System.Drawing.Point(12, 12)
        Me.pnlFore.Name = "pnlFore"
        Me.pnlFore.Size = New System.Drawing.Size(127, 75)
        Me.pnlFore.TabIndex = 3
        '
        'pnlBack
        '
        Me.pnlBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBack.Location = New System.Drawing.Point(145, 12)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(127, 75)
        Me.pnlBack.TabIndex = 4
        '
        'lblSample
        '
        Me.lblSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSample.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSample.Location = New System.Drawing.Point(278, 12)
        Me.lblSample.Name = "lblSample"
        Me.lblSample.Size = New System.Drawing.Size(127, 75)
        Me.lblSample.TabIndex = 5
        Me.lblSample.Text = "Sample"
        Me.lblSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 135)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Pre-Defined Color Combinations"
        '
        'lblSample_Default
        '
        Me.lblSample_Default.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSample_Default.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSample_Default.Location = New System.Drawing.Point(278, 135)
        Me.lblSample_Default.Name = "lblSample_Default"
        Me.lblSample_Default.Size = New System.Drawing.Size(127, 37)
        Me.lblSample_Default.TabIndex = 7
        Me.lblSample_Default.Text = "Sample"
        Me.lblSample_Default.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdSelectCustom
        '
        Me.cmdSelectCustom.Location = New System.Drawing.Point(278, 93)
        Me.cmdSelectCustom.Name = "cmdSelectCustom"
        Me.cmdSelectCustom.Size = New System.Drawing.Size(127, 23)
        Me.cmdSelectCustom.TabIndex = 8
        Me.cmdSelectCustom.Text = "Select"
        Me.cmdSelectCustom.UseVisualStyleBackColor = True
        '
        'cmdSelectDefault
        '
        Me.cmdSelectDefault.Location = New System.Drawing.Point(278, 175)
        Me.cmdSelectDefault.Name = "cmdSelectDefault"
        Me.cmdSelectDefault.Size = New System.Drawing.Size(127, 23)
        Me.cmdSelectDefault.TabIndex = 9
        Me.cmdSelectDefault.Text = "Select"
        Me.cmdSelectDefault.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 175)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(156, 23)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Administer Colors..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Tools_ColorPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(412, 209)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdSelectDefault)
        Me.Controls.Add(Me.cmdSelectCustom)
        Me.Controls.Add(Me.lblSample_Default)
        Me.Controls.Add(Me.lblSample)
        Me.Controls.Add(Me.pnlBack)
        Me.Controls.Add(Me.pnlFore)
        Me.Controls.Add(Me.cboColor)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdFore)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Tools_ColorPicker"
        Me.Text = "Tools_ColorPicker"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdFore As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cboColor As System.Windows.Forms.ComboBox
    Friend WithEvents pnlFore As System.Windows.Forms.Panel
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents lblSample As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSample_Default As System.Windows.Forms.Label
    Friend WithEvents cmdSelectCustom As System.Windows.Forms.Button
    Friend WithEvents cmdSelectDefault As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
