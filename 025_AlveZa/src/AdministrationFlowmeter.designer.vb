<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationFlowmeter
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
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.node = New System.Windows.Forms.NumericUpDown()
        Me.display = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tagprefix = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.comm = New System.Windows.Forms.NumericUpDown()
        Me.baud = New System.Windows.Forms.ComboBox()
        Me.parity = New System.Windows.Forms.ComboBox()
        Me.stopbits = New System.Windows.Forms.ComboBox()
        Me.databits = New System.Windows.Forms.ComboBox()
        Me.fluid = New System.Windows.Forms.ComboBox()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.node, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.comm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.LabelWrap = False
        Me.ListView1.Location = New System.Drawing.Point(12, 12)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(199, 266)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.List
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
        'node
        '
        Me.node.Location = New System.Drawing.Point(238, 100)
        Me.node.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.node.Name = "node"
        Me.node.Size = New System.Drawing.Size(108, 20)
        Me.node.TabIndex = 1
        '
        'display
        '
        Me.display.Location = New System.Drawing.Point(238, 50)
        Me.display.Name = "display"
        Me.display.Size = New System.Drawing.Size(108, 20)
        Me.display.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(235, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Display"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(235, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Node Address"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(235, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Comm Port"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(377, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Baud Rate"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(377, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Stop Bits"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(377, 135)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Data Bits"
        '
        'tagprefix
        '
        Me.tagprefix.Location = New System.Drawing.Point(380, 204)
        Me.tagprefix.Name = "tagprefix"
        Me.tagprefix.Size = New System.Drawing.Size(108, 20)
        Me.tagprefix.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(377, 188)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "TagPrefix"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(235, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Parity"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(319, 235)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Fluid"
        '
        'comm
        '
        Me.comm.Location = New System.Drawing.Point(238, 153)
        Me.comm.Name = "comm"
        Me.comm.Size = New System.Drawing.Size(108, 20)
        Me.comm.TabIndex = 19
        '
        'baud
        '
        Me.baud.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.baud.FormattingEnabled = True
        Me.baud.Location = New System.Drawing.Point(380, 49)
        Me.baud.Name = "baud"
        Me.baud.Size = New System.Drawing.Size(108, 21)
        Me.baud.TabIndex = 20
        '
        'parity
        '
        Me.parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.parity.FormattingEnabled = True
        Me.parity.Location = New System.Drawing.Point(238, 204)
        Me.parity.Name = "parity"
        Me.parity.Size = New System.Drawing.Size(108, 21)
        Me.parity.TabIndex = 21
        '
        'stopbits
        '
        Me.stopbits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.stopbits.FormattingEnabled = True
        Me.stopbits.Location = New System.Drawing.Point(380, 99)
        Me.stopbits.Name = "stopbits"
        Me.stopbits.Size = New System.Drawing.Size(108, 21)
        Me.stopbits.TabIndex = 22
        '
        'databits
        '
        Me.databits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.databits.FormattingEnabled = True
        Me.databits.Location = New System.Drawing.Point(380, 153)
        Me.databits.Name = "databits"
        Me.databits.Size = New System.Drawing.Size(108, 21)
        Me.databits.TabIndex = 23
        '
        'fluid
        '
        Me.fluid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fluid.FormattingEnabled = True
        Me.fluid.Location = New System.Drawing.Point(318, 251)
        Me.fluid.Name = "fluid"
        Me.fluid.Size = New System.Drawing.Size(108, 21)
        Me.fluid.TabIndex = 24
        '
        'AdministrationFlowmeter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 293)
        Me.Controls.Add(Me.fluid)
        Me.Controls.Add(Me.databits)
        Me.Controls.Add(Me.stopbits)
        Me.Controls.Add(Me.parity)
        Me.Controls.Add(Me.baud)
        Me.Controls.Add(Me.comm)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tagprefix)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.display)
        Me.Controls.Add(Me.node)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationFlowmeter"
        Me.Text = "Administration Flowmeter"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.node, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.comm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents node As System.Windows.Forms.NumericUpDown
    Friend WithEvents display As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tagprefix As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents comm As System.Windows.Forms.NumericUpDown
    Friend WithEvents baud As System.Windows.Forms.ComboBox
    Friend WithEvents parity As System.Windows.Forms.ComboBox
    Friend WithEvents stopbits As System.Windows.Forms.ComboBox
    Friend WithEvents databits As System.Windows.Forms.ComboBox
    Friend WithEvents fluid As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
