Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationGBIPDevice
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
        Me.InficonView = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OptionNo = New System.Windows.Forms.RadioButton()
        Me.OptionYes = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PortNum = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BaudRate = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DataBits = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Terminator = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Portbox = New System.Windows.Forms.ComboBox()
        Me.StopBits = New System.Windows.Forms.ComboBox()
        Me.HandShake = New System.Windows.Forms.ComboBox()
        Me.Parity = New System.Windows.Forms.ComboBox()
        Me.DeviceNameBox = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'InficonView
        '
        Me.InficonView.ContextMenuStrip = Me.ContextMenuStrip1
        Me.InficonView.FullRowSelect = True
        Me.InficonView.Location = New System.Drawing.Point(12, 12)
        Me.InficonView.Name = "InficonView"
        Me.InficonView.Size = New System.Drawing.Size(136, 207)
        Me.InficonView.TabIndex = 0
        Me.InficonView.UseCompatibleStateImageBehavior = False
        Me.InficonView.View = System.Windows.Forms.View.List
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.RemoveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(118, 48)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OptionNo)
        Me.GroupBox1.Controls.Add(Me.OptionYes)
        Me.GroupBox1.Location = New System.Drawing.Point(290, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(100, 64)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Optional"
        '
        'OptionNo
        '
        Me.OptionNo.AutoSize = True
        Me.OptionNo.Location = New System.Drawing.Point(15, 42)
        Me.OptionNo.Name = "OptionNo"
        Me.OptionNo.Size = New System.Drawing.Size(39, 17)
        Me.OptionNo.TabIndex = 1
        Me.OptionNo.TabStop = True
        Me.OptionNo.Text = "No"
        Me.OptionNo.UseVisualStyleBackColor = True
        '
        'OptionYes
        '
        Me.OptionYes.AutoSize = True
        Me.OptionYes.Location = New System.Drawing.Point(15, 18)
        Me.OptionYes.Name = "OptionYes"
        Me.OptionYes.Size = New System.Drawing.Size(43, 17)
        Me.OptionYes.TabIndex = 0
        Me.OptionYes.TabStop = True
        Me.OptionYes.Text = "Yes"
        Me.OptionYes.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(163, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Port Type"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(163, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Port Number"
        '
        'PortNum
        '
        Me.PortNum.Location = New System.Drawing.Point(166, 73)
        Me.PortNum.Name = "PortNum"
        Me.PortNum.Size = New System.Drawing.Size(100, 20)
        Me.PortNum.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(163, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Baud Rate"
        '
        'BaudRate
        '
        Me.BaudRate.Location = New System.Drawing.Point(166, 114)
        Me.BaudRate.Name = "BaudRate"
        Me.BaudRate.Size = New System.Drawing.Size(100, 20)
        Me.BaudRate.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(163, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Stop Bits"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(163, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Data Bits"
        '
        'DataBits
        '
        Me.DataBits.Location = New System.Drawing.Point(166, 199)
        Me.DataBits.Name = "DataBits"
        Me.DataBits.Size = New System.Drawing.Size(100, 20)
        Me.DataBits.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(287, 148)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Terminator"
        '
        'Terminator
        '
        Me.Terminator.Location = New System.Drawing.Point(290, 164)
        Me.Terminator.Name = "Terminator"
        Me.Terminator.Size = New System.Drawing.Size(100, 20)
        Me.Terminator.TabIndex = 18
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(287, 109)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Parity"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(287, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Handshake"
        '
        'Portbox
        '
        Me.Portbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Portbox.FormattingEnabled = True
        Me.Portbox.Location = New System.Drawing.Point(166, 29)
        Me.Portbox.Name = "Portbox"
        Me.Portbox.Size = New System.Drawing.Size(100, 21)
        Me.Portbox.TabIndex = 24
        '
        'StopBits
        '
        Me.StopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StopBits.FormattingEnabled = True
        Me.StopBits.Location = New System.Drawing.Point(166, 154)
        Me.StopBits.Name = "StopBits"
        Me.StopBits.Size = New System.Drawing.Size(100, 21)
        Me.StopBits.TabIndex = 25
        '
        'HandShake
        '
        Me.HandShake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HandShake.FormattingEnabled = True
        Me.HandShake.Location = New System.Drawing.Point(290, 85)
        Me.HandShake.Name = "HandShake"
        Me.HandShake.Size = New System.Drawing.Size(100, 21)
        Me.HandShake.TabIndex = 26
        '
        'Parity
        '
        Me.Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Parity.FormattingEnabled = True
        Me.Parity.Location = New System.Drawing.Point(290, 125)
        Me.Parity.Name = "Parity"
        Me.Parity.Size = New System.Drawing.Size(100, 21)
        Me.Parity.TabIndex = 27
        '
        'DeviceNameBox
        '
        Me.DeviceNameBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceNameBox.FormattingEnabled = True
        Me.DeviceNameBox.Location = New System.Drawing.Point(290, 200)
        Me.DeviceNameBox.Name = "DeviceNameBox"
        Me.DeviceNameBox.Size = New System.Drawing.Size(100, 21)
        Me.DeviceNameBox.TabIndex = 29
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(287, 185)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Device Name"
        '
        'AdministrationGBIPDevice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 231)
        Me.Controls.Add(Me.DeviceNameBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Parity)
        Me.Controls.Add(Me.HandShake)
        Me.Controls.Add(Me.StopBits)
        Me.Controls.Add(Me.Portbox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Terminator)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.DataBits)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BaudRate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PortNum)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.InficonView)
        Me.Name = "AdministrationGBIPDevice"
        Me.Text = "Admin GBIP Device"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InficonView As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OptionNo As System.Windows.Forms.RadioButton
    Friend WithEvents OptionYes As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PortNum As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BaudRate As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DataBits As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Terminator As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Portbox As System.Windows.Forms.ComboBox
    Friend WithEvents StopBits As System.Windows.Forms.ComboBox
    Friend WithEvents HandShake As System.Windows.Forms.ComboBox
    Friend WithEvents Parity As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceNameBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As Label
End Class
