<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationGenericSerialDevice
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ScrollPanel = New System.Windows.Forms.Panel()
        Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ASCIIDevicePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.RegExValidatorsBtn = New System.Windows.Forms.Button()
        Me.RegexValidatorsLabel = New System.Windows.Forms.Label()
        Me.DefaultRegExTB = New System.Windows.Forms.TextBox()
        Me.DefaultRegExLabel = New System.Windows.Forms.Label()
        Me.TrimValueCheck = New System.Windows.Forms.CheckBox()
        Me.TrimValueLabel = New System.Windows.Forms.Label()
        Me.TrimTagCheck = New System.Windows.Forms.CheckBox()
        Me.TrimTagLabel = New System.Windows.Forms.Label()
        Me.AsciiHeaderLabel = New System.Windows.Forms.Label()
        Me.GenericDevicePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.WipeValueTB = New System.Windows.Forms.TextBox()
        Me.WipeValueLabel = New System.Windows.Forms.Label()
        Me.WipeTagTextBox = New System.Windows.Forms.TextBox()
        Me.WipeTagLabel = New System.Windows.Forms.Label()
        Me.DelimiterTB = New System.Windows.Forms.TextBox()
        Me.DelimiterLable = New System.Windows.Forms.Label()
        Me.HandshakeTB = New System.Windows.Forms.TextBox()
        Me.HandshakeLabel = New System.Windows.Forms.Label()
        Me.StopBitsTB = New System.Windows.Forms.TextBox()
        Me.StopBitsLabel = New System.Windows.Forms.Label()
        Me.DataBitsTB = New System.Windows.Forms.TextBox()
        Me.DataBitsLabel = New System.Windows.Forms.Label()
        Me.ParityTB = New System.Windows.Forms.TextBox()
        Me.ParityLabel = New System.Windows.Forms.Label()
        Me.BaudRateTB = New System.Windows.Forms.TextBox()
        Me.BaudRateLabel = New System.Windows.Forms.Label()
        Me.PortNameTB = New System.Windows.Forms.TextBox()
        Me.PortNameLabel = New System.Windows.Forms.Label()
        Me.DeviceNameTB = New System.Windows.Forms.TextBox()
        Me.DeviceNameLabel = New System.Windows.Forms.Label()
        Me.GenericHeaderLabel = New System.Windows.Forms.Label()
        Me.TypePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.TypeCB = New System.Windows.Forms.ComboBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ScrollPanel.SuspendLayout()
        Me.MainLayoutPanel.SuspendLayout()
        Me.ASCIIDevicePanel.SuspendLayout()
        Me.GenericDevicePanel.SuspendLayout()
        Me.TypePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Configured Devices:"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(16, 498)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Add"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(97, 498)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Del"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ScrollPanel
        '
        Me.ScrollPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScrollPanel.AutoScroll = True
        Me.ScrollPanel.Controls.Add(Me.MainLayoutPanel)
        Me.ScrollPanel.Location = New System.Drawing.Point(179, 29)
        Me.ScrollPanel.Name = "ScrollPanel"
        Me.ScrollPanel.Size = New System.Drawing.Size(466, 462)
        Me.ScrollPanel.TabIndex = 4
        '
        'MainLayoutPanel
        '
        Me.MainLayoutPanel.AutoSize = True
        Me.MainLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainLayoutPanel.ColumnCount = 1
        Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayoutPanel.Controls.Add(Me.ASCIIDevicePanel, 0, 2)
        Me.MainLayoutPanel.Controls.Add(Me.GenericDevicePanel, 0, 1)
        Me.MainLayoutPanel.Controls.Add(Me.TypePanel, 0, 0)
        Me.MainLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainLayoutPanel.Name = "MainLayoutPanel"
        Me.MainLayoutPanel.RowCount = 3
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainLayoutPanel.Size = New System.Drawing.Size(449, 722)
        Me.MainLayoutPanel.TabIndex = 0
        '
        'ASCIIDevicePanel
        '
        Me.ASCIIDevicePanel.AutoSize = True
        Me.ASCIIDevicePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ASCIIDevicePanel.ColumnCount = 1
        Me.ASCIIDevicePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ASCIIDevicePanel.Controls.Add(Me.RegExValidatorsBtn, 0, 8)
        Me.ASCIIDevicePanel.Controls.Add(Me.RegexValidatorsLabel, 0, 7)
        Me.ASCIIDevicePanel.Controls.Add(Me.DefaultRegExTB, 0, 6)
        Me.ASCIIDevicePanel.Controls.Add(Me.DefaultRegExLabel, 0, 5)
        Me.ASCIIDevicePanel.Controls.Add(Me.TrimValueCheck, 0, 4)
        Me.ASCIIDevicePanel.Controls.Add(Me.TrimValueLabel, 0, 3)
        Me.ASCIIDevicePanel.Controls.Add(Me.TrimTagCheck, 0, 2)
        Me.ASCIIDevicePanel.Controls.Add(Me.TrimTagLabel, 0, 1)
        Me.ASCIIDevicePanel.Controls.Add(Me.AsciiHeaderLabel, 0, 0)
        Me.ASCIIDevicePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ASCIIDevicePanel.Location = New System.Drawing.Point(3, 528)
        Me.ASCIIDevicePanel.Name = "ASCIIDevicePanel"
        Me.ASCIIDevicePanel.RowCount = 9
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ASCIIDevicePanel.Size = New System.Drawing.Size(443, 191)
        Me.ASCIIDevicePanel.TabIndex = 3
        '
        'RegExValidatorsBtn
        '
        Me.RegExValidatorsBtn.Location = New System.Drawing.Point(3, 165)
        Me.RegExValidatorsBtn.Name = "RegExValidatorsBtn"
        Me.RegExValidatorsBtn.Size = New System.Drawing.Size(75, 23)
        Me.RegExValidatorsBtn.TabIndex = 31
        Me.RegExValidatorsBtn.Text = "[Collection]"
        Me.RegExValidatorsBtn.UseVisualStyleBackColor = True
        '
        'RegexValidatorsLabel
        '
        Me.RegexValidatorsLabel.AutoSize = True
        Me.RegexValidatorsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegexValidatorsLabel.Location = New System.Drawing.Point(3, 144)
        Me.RegexValidatorsLabel.Name = "RegexValidatorsLabel"
        Me.RegexValidatorsLabel.Size = New System.Drawing.Size(210, 18)
        Me.RegexValidatorsLabel.TabIndex = 24
        Me.RegexValidatorsLabel.Text = "Regular Expression Validators:"
        '
        'DefaultRegExTB
        '
        Me.DefaultRegExTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DefaultRegExTB.Location = New System.Drawing.Point(3, 121)
        Me.DefaultRegExTB.Name = "DefaultRegExTB"
        Me.DefaultRegExTB.Size = New System.Drawing.Size(437, 20)
        Me.DefaultRegExTB.TabIndex = 29
        '
        'DefaultRegExLabel
        '
        Me.DefaultRegExLabel.AutoSize = True
        Me.DefaultRegExLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultRegExLabel.Location = New System.Drawing.Point(3, 100)
        Me.DefaultRegExLabel.Name = "DefaultRegExLabel"
        Me.DefaultRegExLabel.Size = New System.Drawing.Size(104, 18)
        Me.DefaultRegExLabel.TabIndex = 23
        Me.DefaultRegExLabel.Text = "Default Regex:"
        '
        'TrimValueCheck
        '
        Me.TrimValueCheck.AutoSize = True
        Me.TrimValueCheck.Location = New System.Drawing.Point(3, 83)
        Me.TrimValueCheck.Name = "TrimValueCheck"
        Me.TrimValueCheck.Size = New System.Drawing.Size(15, 14)
        Me.TrimValueCheck.TabIndex = 28
        Me.TrimValueCheck.UseVisualStyleBackColor = True
        '
        'TrimValueLabel
        '
        Me.TrimValueLabel.AutoSize = True
        Me.TrimValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrimValueLabel.Location = New System.Drawing.Point(3, 62)
        Me.TrimValueLabel.Name = "TrimValueLabel"
        Me.TrimValueLabel.Size = New System.Drawing.Size(128, 18)
        Me.TrimValueLabel.TabIndex = 22
        Me.TrimValueLabel.Text = "Trim Result Value:"
        '
        'TrimTagCheck
        '
        Me.TrimTagCheck.AutoSize = True
        Me.TrimTagCheck.Location = New System.Drawing.Point(3, 45)
        Me.TrimTagCheck.Name = "TrimTagCheck"
        Me.TrimTagCheck.Size = New System.Drawing.Size(15, 14)
        Me.TrimTagCheck.TabIndex = 26
        Me.TrimTagCheck.UseVisualStyleBackColor = True
        '
        'TrimTagLabel
        '
        Me.TrimTagLabel.AutoSize = True
        Me.TrimTagLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrimTagLabel.Location = New System.Drawing.Point(3, 24)
        Me.TrimTagLabel.Name = "TrimTagLabel"
        Me.TrimTagLabel.Size = New System.Drawing.Size(117, 18)
        Me.TrimTagLabel.TabIndex = 21
        Me.TrimTagLabel.Text = "Trim Result Tag:"
        '
        'AsciiHeaderLabel
        '
        Me.AsciiHeaderLabel.AutoSize = True
        Me.AsciiHeaderLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AsciiHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AsciiHeaderLabel.Location = New System.Drawing.Point(3, 0)
        Me.AsciiHeaderLabel.Name = "AsciiHeaderLabel"
        Me.AsciiHeaderLabel.Size = New System.Drawing.Size(437, 24)
        Me.AsciiHeaderLabel.TabIndex = 0
        Me.AsciiHeaderLabel.Text = "ASCII Device Info"
        '
        'GenericDevicePanel
        '
        Me.GenericDevicePanel.AutoSize = True
        Me.GenericDevicePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GenericDevicePanel.ColumnCount = 1
        Me.GenericDevicePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GenericDevicePanel.Controls.Add(Me.WipeValueTB, 0, 20)
        Me.GenericDevicePanel.Controls.Add(Me.WipeValueLabel, 0, 19)
        Me.GenericDevicePanel.Controls.Add(Me.WipeTagTextBox, 0, 18)
        Me.GenericDevicePanel.Controls.Add(Me.WipeTagLabel, 0, 17)
        Me.GenericDevicePanel.Controls.Add(Me.DelimiterTB, 0, 16)
        Me.GenericDevicePanel.Controls.Add(Me.DelimiterLable, 0, 15)
        Me.GenericDevicePanel.Controls.Add(Me.HandshakeTB, 0, 14)
        Me.GenericDevicePanel.Controls.Add(Me.HandshakeLabel, 0, 13)
        Me.GenericDevicePanel.Controls.Add(Me.StopBitsTB, 0, 12)
        Me.GenericDevicePanel.Controls.Add(Me.StopBitsLabel, 0, 11)
        Me.GenericDevicePanel.Controls.Add(Me.DataBitsTB, 0, 10)
        Me.GenericDevicePanel.Controls.Add(Me.DataBitsLabel, 0, 9)
        Me.GenericDevicePanel.Controls.Add(Me.ParityTB, 0, 8)
        Me.GenericDevicePanel.Controls.Add(Me.ParityLabel, 0, 7)
        Me.GenericDevicePanel.Controls.Add(Me.BaudRateTB, 0, 6)
        Me.GenericDevicePanel.Controls.Add(Me.BaudRateLabel, 0, 5)
        Me.GenericDevicePanel.Controls.Add(Me.PortNameTB, 0, 4)
        Me.GenericDevicePanel.Controls.Add(Me.PortNameLabel, 0, 3)
        Me.GenericDevicePanel.Controls.Add(Me.DeviceNameTB, 0, 2)
        Me.GenericDevicePanel.Controls.Add(Me.DeviceNameLabel, 0, 1)
        Me.GenericDevicePanel.Controls.Add(Me.GenericHeaderLabel, 0, 0)
        Me.GenericDevicePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GenericDevicePanel.Location = New System.Drawing.Point(3, 58)
        Me.GenericDevicePanel.Name = "GenericDevicePanel"
        Me.GenericDevicePanel.RowCount = 21
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GenericDevicePanel.Size = New System.Drawing.Size(443, 464)
        Me.GenericDevicePanel.TabIndex = 2
        '
        'WipeValueTB
        '
        Me.WipeValueTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WipeValueTB.Location = New System.Drawing.Point(3, 441)
        Me.WipeValueTB.Name = "WipeValueTB"
        Me.WipeValueTB.Size = New System.Drawing.Size(437, 20)
        Me.WipeValueTB.TabIndex = 23
        '
        'WipeValueLabel
        '
        Me.WipeValueLabel.AutoSize = True
        Me.WipeValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WipeValueLabel.Location = New System.Drawing.Point(3, 420)
        Me.WipeValueLabel.Name = "WipeValueLabel"
        Me.WipeValueLabel.Size = New System.Drawing.Size(86, 18)
        Me.WipeValueLabel.TabIndex = 22
        Me.WipeValueLabel.Text = "Wipe Value:"
        '
        'WipeTagTextBox
        '
        Me.WipeTagTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WipeTagTextBox.Location = New System.Drawing.Point(3, 397)
        Me.WipeTagTextBox.Name = "WipeTagTextBox"
        Me.WipeTagTextBox.Size = New System.Drawing.Size(437, 20)
        Me.WipeTagTextBox.TabIndex = 21
        '
        'WipeTagLabel
        '
        Me.WipeTagLabel.AutoSize = True
        Me.WipeTagLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WipeTagLabel.Location = New System.Drawing.Point(3, 376)
        Me.WipeTagLabel.Name = "WipeTagLabel"
        Me.WipeTagLabel.Size = New System.Drawing.Size(71, 18)
        Me.WipeTagLabel.TabIndex = 20
        Me.WipeTagLabel.Text = "WipeTag:"
        '
        'DelimiterTB
        '
        Me.DelimiterTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DelimiterTB.Location = New System.Drawing.Point(3, 353)
        Me.DelimiterTB.Name = "DelimiterTB"
        Me.DelimiterTB.Size = New System.Drawing.Size(437, 20)
        Me.DelimiterTB.TabIndex = 19
        '
        'DelimiterLable
        '
        Me.DelimiterLable.AutoSize = True
        Me.DelimiterLable.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DelimiterLable.Location = New System.Drawing.Point(3, 332)
        Me.DelimiterLable.Name = "DelimiterLable"
        Me.DelimiterLable.Size = New System.Drawing.Size(70, 18)
        Me.DelimiterLable.TabIndex = 18
        Me.DelimiterLable.Text = "Delimiter:"
        '
        'HandshakeTB
        '
        Me.HandshakeTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HandshakeTB.Location = New System.Drawing.Point(3, 309)
        Me.HandshakeTB.Name = "HandshakeTB"
        Me.HandshakeTB.Size = New System.Drawing.Size(437, 20)
        Me.HandshakeTB.TabIndex = 17
        '
        'HandshakeLabel
        '
        Me.HandshakeLabel.AutoSize = True
        Me.HandshakeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HandshakeLabel.Location = New System.Drawing.Point(3, 288)
        Me.HandshakeLabel.Name = "HandshakeLabel"
        Me.HandshakeLabel.Size = New System.Drawing.Size(87, 18)
        Me.HandshakeLabel.TabIndex = 16
        Me.HandshakeLabel.Text = "Handshake:"
        '
        'StopBitsTB
        '
        Me.StopBitsTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StopBitsTB.Location = New System.Drawing.Point(3, 265)
        Me.StopBitsTB.Name = "StopBitsTB"
        Me.StopBitsTB.Size = New System.Drawing.Size(437, 20)
        Me.StopBitsTB.TabIndex = 15
        '
        'StopBitsLabel
        '
        Me.StopBitsLabel.AutoSize = True
        Me.StopBitsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StopBitsLabel.Location = New System.Drawing.Point(3, 244)
        Me.StopBitsLabel.Name = "StopBitsLabel"
        Me.StopBitsLabel.Size = New System.Drawing.Size(72, 18)
        Me.StopBitsLabel.TabIndex = 14
        Me.StopBitsLabel.Text = "Stop Bits:"
        '
        'DataBitsTB
        '
        Me.DataBitsTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataBitsTB.Location = New System.Drawing.Point(3, 221)
        Me.DataBitsTB.Name = "DataBitsTB"
        Me.DataBitsTB.Size = New System.Drawing.Size(437, 20)
        Me.DataBitsTB.TabIndex = 13
        '
        'DataBitsLabel
        '
        Me.DataBitsLabel.AutoSize = True
        Me.DataBitsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataBitsLabel.Location = New System.Drawing.Point(3, 200)
        Me.DataBitsLabel.Name = "DataBitsLabel"
        Me.DataBitsLabel.Size = New System.Drawing.Size(72, 18)
        Me.DataBitsLabel.TabIndex = 12
        Me.DataBitsLabel.Text = "Data Bits:"
        '
        'ParityTB
        '
        Me.ParityTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParityTB.Location = New System.Drawing.Point(3, 177)
        Me.ParityTB.Name = "ParityTB"
        Me.ParityTB.Size = New System.Drawing.Size(437, 20)
        Me.ParityTB.TabIndex = 11
        '
        'ParityLabel
        '
        Me.ParityLabel.AutoSize = True
        Me.ParityLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParityLabel.Location = New System.Drawing.Point(3, 156)
        Me.ParityLabel.Name = "ParityLabel"
        Me.ParityLabel.Size = New System.Drawing.Size(49, 18)
        Me.ParityLabel.TabIndex = 10
        Me.ParityLabel.Text = "Parity:"
        '
        'BaudRateTB
        '
        Me.BaudRateTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BaudRateTB.Location = New System.Drawing.Point(3, 133)
        Me.BaudRateTB.Name = "BaudRateTB"
        Me.BaudRateTB.Size = New System.Drawing.Size(437, 20)
        Me.BaudRateTB.TabIndex = 9
        '
        'BaudRateLabel
        '
        Me.BaudRateLabel.AutoSize = True
        Me.BaudRateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BaudRateLabel.Location = New System.Drawing.Point(3, 112)
        Me.BaudRateLabel.Name = "BaudRateLabel"
        Me.BaudRateLabel.Size = New System.Drawing.Size(81, 18)
        Me.BaudRateLabel.TabIndex = 8
        Me.BaudRateLabel.Text = "Baud Rate:"
        '
        'PortNameTB
        '
        Me.PortNameTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PortNameTB.Location = New System.Drawing.Point(3, 89)
        Me.PortNameTB.Name = "PortNameTB"
        Me.PortNameTB.Size = New System.Drawing.Size(437, 20)
        Me.PortNameTB.TabIndex = 7
        '
        'PortNameLabel
        '
        Me.PortNameLabel.AutoSize = True
        Me.PortNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortNameLabel.Location = New System.Drawing.Point(3, 68)
        Me.PortNameLabel.Name = "PortNameLabel"
        Me.PortNameLabel.Size = New System.Drawing.Size(84, 18)
        Me.PortNameLabel.TabIndex = 6
        Me.PortNameLabel.Text = "Port Name:"
        '
        'DeviceNameTB
        '
        Me.DeviceNameTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeviceNameTB.Location = New System.Drawing.Point(3, 45)
        Me.DeviceNameTB.Name = "DeviceNameTB"
        Me.DeviceNameTB.Size = New System.Drawing.Size(437, 20)
        Me.DeviceNameTB.TabIndex = 5
        '
        'DeviceNameLabel
        '
        Me.DeviceNameLabel.AutoSize = True
        Me.DeviceNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeviceNameLabel.Location = New System.Drawing.Point(3, 24)
        Me.DeviceNameLabel.Name = "DeviceNameLabel"
        Me.DeviceNameLabel.Size = New System.Drawing.Size(101, 18)
        Me.DeviceNameLabel.TabIndex = 4
        Me.DeviceNameLabel.Text = "Device Name:"
        '
        'GenericHeaderLabel
        '
        Me.GenericHeaderLabel.AutoSize = True
        Me.GenericHeaderLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GenericHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GenericHeaderLabel.Location = New System.Drawing.Point(3, 0)
        Me.GenericHeaderLabel.Name = "GenericHeaderLabel"
        Me.GenericHeaderLabel.Size = New System.Drawing.Size(437, 24)
        Me.GenericHeaderLabel.TabIndex = 0
        Me.GenericHeaderLabel.Text = "Generic Device Info"
        '
        'TypePanel
        '
        Me.TypePanel.AutoSize = True
        Me.TypePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TypePanel.ColumnCount = 1
        Me.TypePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TypePanel.Controls.Add(Me.TypeLabel, 0, 0)
        Me.TypePanel.Controls.Add(Me.TypeCB, 0, 1)
        Me.TypePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TypePanel.Location = New System.Drawing.Point(3, 3)
        Me.TypePanel.Name = "TypePanel"
        Me.TypePanel.RowCount = 2
        Me.TypePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TypePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TypePanel.Size = New System.Drawing.Size(443, 49)
        Me.TypePanel.TabIndex = 1
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TypeLabel.Location = New System.Drawing.Point(3, 0)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(437, 24)
        Me.TypeLabel.TabIndex = 0
        Me.TypeLabel.Text = "Type"
        '
        'TypeCB
        '
        Me.TypeCB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TypeCB.FormattingEnabled = True
        Me.TypeCB.Location = New System.Drawing.Point(3, 27)
        Me.TypeCB.Name = "TypeCB"
        Me.TypeCB.Size = New System.Drawing.Size(437, 21)
        Me.TypeCB.TabIndex = 1
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(13, 29)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(159, 462)
        Me.ListView1.TabIndex = 5
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Device Name"
        Me.ColumnHeader1.Width = 153
        '
        'AdministrationGenericSerialDevice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(657, 530)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ScrollPanel)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.MinimumSize = New System.Drawing.Size(673, 569)
        Me.Name = "AdministrationGenericSerialDevice"
        Me.Text = "AdministrationGenericSerialDevice"
        Me.ScrollPanel.ResumeLayout(False)
        Me.ScrollPanel.PerformLayout()
        Me.MainLayoutPanel.ResumeLayout(False)
        Me.MainLayoutPanel.PerformLayout()
        Me.ASCIIDevicePanel.ResumeLayout(False)
        Me.ASCIIDevicePanel.PerformLayout()
        Me.GenericDevicePanel.ResumeLayout(False)
        Me.GenericDevicePanel.PerformLayout()
        Me.TypePanel.ResumeLayout(False)
        Me.TypePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents MainLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TypePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents TypeCB As System.Windows.Forms.ComboBox
    Friend WithEvents ASCIIDevicePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AsciiHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents GenericDevicePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GenericHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents WipeValueTB As System.Windows.Forms.TextBox
    Friend WithEvents WipeValueLabel As System.Windows.Forms.Label
    Friend WithEvents WipeTagTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WipeTagLabel As System.Windows.Forms.Label
    Friend WithEvents DelimiterTB As System.Windows.Forms.TextBox
    Friend WithEvents DelimiterLable As System.Windows.Forms.Label
    Friend WithEvents HandshakeTB As System.Windows.Forms.TextBox
    Friend WithEvents HandshakeLabel As System.Windows.Forms.Label
    Friend WithEvents StopBitsTB As System.Windows.Forms.TextBox
    Friend WithEvents StopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents DataBitsTB As System.Windows.Forms.TextBox
    Friend WithEvents DataBitsLabel As System.Windows.Forms.Label
    Friend WithEvents ParityTB As System.Windows.Forms.TextBox
    Friend WithEvents ParityLabel As System.Windows.Forms.Label
    Friend WithEvents BaudRateTB As System.Windows.Forms.TextBox
    Friend WithEvents BaudRateLabel As System.Windows.Forms.Label
    Friend WithEvents PortNameTB As System.Windows.Forms.TextBox
    Friend WithEvents PortNameLabel As System.Windows.Forms.Label
    Friend WithEvents DeviceNameTB As System.Windows.Forms.TextBox
    Friend WithEvents DeviceNameLabel As System.Windows.Forms.Label
    Friend WithEvents RegExValidatorsBtn As System.Windows.Forms.Button
    Friend WithEvents RegexValidatorsLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultRegExTB As System.Windows.Forms.TextBox
    Friend WithEvents DefaultRegExLabel As System.Windows.Forms.Label
    Friend WithEvents TrimValueCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TrimValueLabel As System.Windows.Forms.Label
    Friend WithEvents TrimTagCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TrimTagLabel As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
