<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiTagCreator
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
        Me.sourcebox = New System.Windows.Forms.TextBox()
        Me.bitbox = New System.Windows.Forms.NumericUpDown()
        Me.tagbox = New System.Windows.Forms.ComboBox()
        Me.groupbox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.genbtn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tagtypes = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboArrayGroups = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.udStop = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.udStart = New System.Windows.Forms.NumericUpDown()
        Me.txtBase = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdAddArray = New System.Windows.Forms.Button()
        CType(Me.bitbox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udStop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sourcebox
        '
        Me.sourcebox.Location = New System.Drawing.Point(31, 87)
        Me.sourcebox.Name = "sourcebox"
        Me.sourcebox.Size = New System.Drawing.Size(212, 20)
        Me.sourcebox.TabIndex = 1
        '
        'bitbox
        '
        Me.bitbox.Location = New System.Drawing.Point(31, 135)
        Me.bitbox.Name = "bitbox"
        Me.bitbox.Size = New System.Drawing.Size(212, 20)
        Me.bitbox.TabIndex = 2
        '
        'tagbox
        '
        Me.tagbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tagbox.FormattingEnabled = True
        Me.tagbox.Location = New System.Drawing.Point(31, 187)
        Me.tagbox.Name = "tagbox"
        Me.tagbox.Size = New System.Drawing.Size(212, 21)
        Me.tagbox.TabIndex = 3
        '
        'groupbox
        '
        Me.groupbox.FormattingEnabled = True
        Me.groupbox.Location = New System.Drawing.Point(31, 239)
        Me.groupbox.Name = "groupbox"
        Me.groupbox.Size = New System.Drawing.Size(212, 21)
        Me.groupbox.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Source"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 119)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "BitPos"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(31, 169)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "TagType"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 222)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "GroupName"
        '
        'genbtn
        '
        Me.genbtn.Location = New System.Drawing.Point(79, 283)
        Me.genbtn.Name = "genbtn"
        Me.genbtn.Size = New System.Drawing.Size(115, 23)
        Me.genbtn.TabIndex = 9
        Me.genbtn.Text = "Generate Tags"
        Me.genbtn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(231, 62)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Generate Multiple Named Tags"
        '
        'tagtypes
        '
        Me.tagtypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tagtypes.FormattingEnabled = True
        Me.tagtypes.Location = New System.Drawing.Point(277, 211)
        Me.tagtypes.Name = "tagtypes"
        Me.tagtypes.Size = New System.Drawing.Size(212, 21)
        Me.tagtypes.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(259, 23)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(103, 24)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Add Array"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(274, 193)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "TagType"
        '
        'cboArrayGroups
        '
        Me.cboArrayGroups.FormattingEnabled = True
        Me.cboArrayGroups.Location = New System.Drawing.Point(277, 256)
        Me.cboArrayGroups.Name = "cboArrayGroups"
        Me.cboArrayGroups.Size = New System.Drawing.Size(212, 21)
        Me.cboArrayGroups.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(274, 239)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "GroupName"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(274, 154)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Stop Index"
        '
        'udStop
        '
        Me.udStop.Location = New System.Drawing.Point(277, 170)
        Me.udStop.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.udStop.Name = "udStop"
        Me.udStop.Size = New System.Drawing.Size(212, 20)
        Me.udStop.TabIndex = 11
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(274, 109)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(58, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Start Index"
        '
        'udStart
        '
        Me.udStart.Location = New System.Drawing.Point(277, 126)
        Me.udStart.Name = "udStart"
        Me.udStart.Size = New System.Drawing.Size(212, 20)
        Me.udStart.TabIndex = 13
        '
        'txtBase
        '
        Me.txtBase.Location = New System.Drawing.Point(277, 87)
        Me.txtBase.Name = "txtBase"
        Me.txtBase.Size = New System.Drawing.Size(212, 20)
        Me.txtBase.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(277, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(139, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Base Name (ex. Stream.DS)"
        '
        'cmdAddArray
        '
        Me.cmdAddArray.Location = New System.Drawing.Point(325, 283)
        Me.cmdAddArray.Name = "cmdAddArray"
        Me.cmdAddArray.Size = New System.Drawing.Size(115, 23)
        Me.cmdAddArray.TabIndex = 15
        Me.cmdAddArray.Text = "Add Array Members"
        Me.cmdAddArray.UseVisualStyleBackColor = True
        '
        'MultiTagCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 316)
        Me.Controls.Add(Me.cmdAddArray)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.udStart)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.udStop)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.genbtn)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboArrayGroups)
        Me.Controls.Add(Me.tagtypes)
        Me.Controls.Add(Me.groupbox)
        Me.Controls.Add(Me.tagbox)
        Me.Controls.Add(Me.bitbox)
        Me.Controls.Add(Me.txtBase)
        Me.Controls.Add(Me.sourcebox)
        Me.Name = "MultiTagCreator"
        Me.Text = "MultiTagCreator"
        CType(Me.bitbox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udStop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sourcebox As System.Windows.Forms.TextBox
    Friend WithEvents bitbox As System.Windows.Forms.NumericUpDown
    Friend WithEvents tagbox As System.Windows.Forms.ComboBox
    Friend WithEvents groupbox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents genbtn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tagtypes As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboArrayGroups As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents udStop As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents udStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtBase As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmdAddArray As System.Windows.Forms.Button
End Class
