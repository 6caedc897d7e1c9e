<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationAnalogCalibration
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
        Me.CalibRoutineLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnDeleteRoutine = New System.Windows.Forms.Button()
        Me.btnAddRoutine = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DevicePanel = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DeviceRawHighTagPicker = New System.Windows.Forms.Button()
        Me.DeviceRawHighTagTB = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DeviceRawLowTagPicker = New System.Windows.Forms.Button()
        Me.DeviceRawLowTagTB = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DefaultRawMaxUD = New System.Windows.Forms.NumericUpDown()
        Me.DefaultScaledMaxUD = New System.Windows.Forms.NumericUpDown()
        Me.DefaultScaledMinUD = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DefaultRawMinUD = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DeviceScaledTagPicker = New System.Windows.Forms.Button()
        Me.DeviceScaledTagTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DeviceRawTagPicker = New System.Windows.Forms.Button()
        Me.DeviceRawTagTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DeviceDisplayTB = New System.Windows.Forms.TextBox()
        Me.DeviceUD = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AddDeviceButton = New System.Windows.Forms.Button()
        Me.DeleteDeviceButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CalibDevicesLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.DeviceScaledHighTagPicker = New System.Windows.Forms.Button()
        Me.DeviceScaledHighTagTB = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DeviceScaledLowTagPicker = New System.Windows.Forms.Button()
        Me.DeviceScaledLowTagTB = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.DevicePanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DefaultRawMaxUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultScaledMaxUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultScaledMinUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultRawMinUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DeviceUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CalibRoutineLV
        '
        Me.CalibRoutineLV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CalibRoutineLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.CalibRoutineLV.FullRowSelect = True
        Me.CalibRoutineLV.HideSelection = False
        Me.CalibRoutineLV.Location = New System.Drawing.Point(13, 34)
        Me.CalibRoutineLV.MultiSelect = False
        Me.CalibRoutineLV.Name = "CalibRoutineLV"
        Me.CalibRoutineLV.Size = New System.Drawing.Size(401, 86)
        Me.CalibRoutineLV.TabIndex = 0
        Me.CalibRoutineLV.TabStop = False
        Me.CalibRoutineLV.UseCompatibleStateImageBehavior = False
        Me.CalibRoutineLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Desc"
        Me.ColumnHeader2.Width = 277
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Password"
        '
        'btnDeleteRoutine
        '
        Me.btnDeleteRoutine.Location = New System.Drawing.Point(324, 127)
        Me.btnDeleteRoutine.Name = "btnDeleteRoutine"
        Me.btnDeleteRoutine.Size = New System.Drawing.Size(89, 23)
        Me.btnDeleteRoutine.TabIndex = 100
        Me.btnDeleteRoutine.TabStop = False
        Me.btnDeleteRoutine.Text = "Delete Routine"
        Me.btnDeleteRoutine.UseVisualStyleBackColor = True
        '
        'btnAddRoutine
        '
        Me.btnAddRoutine.Location = New System.Drawing.Point(13, 127)
        Me.btnAddRoutine.Name = "btnAddRoutine"
        Me.btnAddRoutine.Size = New System.Drawing.Size(75, 23)
        Me.btnAddRoutine.TabIndex = 0
        Me.btnAddRoutine.Text = "Add Routine"
        Me.btnAddRoutine.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 201
        Me.Label1.Text = "Routines:"
        '
        'DevicePanel
        '
        Me.DevicePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DevicePanel.Controls.Add(Me.Panel2)
        Me.DevicePanel.Controls.Add(Me.AddDeviceButton)
        Me.DevicePanel.Controls.Add(Me.DeleteDeviceButton)
        Me.DevicePanel.Controls.Add(Me.Label2)
        Me.DevicePanel.Controls.Add(Me.CalibDevicesLV)
        Me.DevicePanel.Location = New System.Drawing.Point(13, 157)
        Me.DevicePanel.Name = "DevicePanel"
        Me.DevicePanel.Size = New System.Drawing.Size(401, 413)
        Me.DevicePanel.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.DefaultRawMaxUD)
        Me.Panel2.Controls.Add(Me.DefaultScaledMaxUD)
        Me.Panel2.Controls.Add(Me.DefaultScaledMinUD)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.DefaultRawMinUD)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.DeviceScaledTagPicker)
        Me.Panel2.Controls.Add(Me.DeviceScaledTagTB)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.DeviceRawTagPicker)
        Me.Panel2.Controls.Add(Me.DeviceRawTagTB)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.DeviceDisplayTB)
        Me.Panel2.Controls.Add(Me.DeviceUD)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Location = New System.Drawing.Point(7, 118)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(391, 292)
        Me.Panel2.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.DeviceScaledHighTagPicker)
        Me.Panel1.Controls.Add(Me.DeviceScaledHighTagTB)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.DeviceScaledLowTagPicker)
        Me.Panel1.Controls.Add(Me.DeviceScaledLowTagTB)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.DeviceRawHighTagPicker)
        Me.Panel1.Controls.Add(Me.DeviceRawHighTagTB)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.DeviceRawLowTagPicker)
        Me.Panel1.Controls.Add(Me.DeviceRawLowTagTB)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Location = New System.Drawing.Point(3, 99)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(384, 137)
        Me.Panel1.TabIndex = 211
        '
        'DeviceRawHighTagPicker
        '
        Me.DeviceRawHighTagPicker.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceRawHighTagPicker.Location = New System.Drawing.Point(332, 42)
        Me.DeviceRawHighTagPicker.Name = "DeviceRawHighTagPicker"
        Me.DeviceRawHighTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceRawHighTagPicker.TabIndex = 7
        Me.DeviceRawHighTagPicker.Text = "..."
        Me.DeviceRawHighTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceRawHighTagTB
        '
        Me.DeviceRawHighTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceRawHighTagTB.Location = New System.Drawing.Point(87, 44)
        Me.DeviceRawHighTagTB.Name = "DeviceRawHighTagTB"
        Me.DeviceRawHighTagTB.Size = New System.Drawing.Size(239, 20)
        Me.DeviceRawHighTagTB.TabIndex = 210
        Me.DeviceRawHighTagTB.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(17, 47)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(57, 13)
        Me.Label12.TabIndex = 212
        Me.Label12.Text = "Raw High:"
        '
        'DeviceRawLowTagPicker
        '
        Me.DeviceRawLowTagPicker.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceRawLowTagPicker.Location = New System.Drawing.Point(332, 16)
        Me.DeviceRawLowTagPicker.Name = "DeviceRawLowTagPicker"
        Me.DeviceRawLowTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceRawLowTagPicker.TabIndex = 6
        Me.DeviceRawLowTagPicker.Text = "..."
        Me.DeviceRawLowTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceRawLowTagTB
        '
        Me.DeviceRawLowTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceRawLowTagTB.Location = New System.Drawing.Point(87, 18)
        Me.DeviceRawLowTagTB.Name = "DeviceRawLowTagTB"
        Me.DeviceRawLowTagTB.Size = New System.Drawing.Size(239, 20)
        Me.DeviceRawLowTagTB.TabIndex = 209
        Me.DeviceRawLowTagTB.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(17, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(55, 13)
        Me.Label13.TabIndex = 211
        Me.Label13.Text = "Raw Low:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 13)
        Me.Label11.TabIndex = 203
        Me.Label11.Text = "Optional:"
        '
        'DefaultRawMaxUD
        '
        Me.DefaultRawMaxUD.Location = New System.Drawing.Point(105, 269)
        Me.DefaultRawMaxUD.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DefaultRawMaxUD.Minimum = New Decimal(New Integer() {50000, 0, 0, -2147483648})
        Me.DefaultRawMaxUD.Name = "DefaultRawMaxUD"
        Me.DefaultRawMaxUD.Size = New System.Drawing.Size(77, 20)
        Me.DefaultRawMaxUD.TabIndex = 11
        Me.DefaultRawMaxUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DefaultRawMaxUD.Value = New Decimal(New Integer() {20000, 0, 0, 0})
        '
        'DefaultScaledMaxUD
        '
        Me.DefaultScaledMaxUD.DecimalPlaces = 3
        Me.DefaultScaledMaxUD.Location = New System.Drawing.Point(297, 269)
        Me.DefaultScaledMaxUD.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DefaultScaledMaxUD.Minimum = New Decimal(New Integer() {50000, 0, 0, -2147483648})
        Me.DefaultScaledMaxUD.Name = "DefaultScaledMaxUD"
        Me.DefaultScaledMaxUD.Size = New System.Drawing.Size(90, 20)
        Me.DefaultScaledMaxUD.TabIndex = 13
        Me.DefaultScaledMaxUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DefaultScaledMaxUD.Value = New Decimal(New Integer() {110, 0, 0, 0})
        '
        'DefaultScaledMinUD
        '
        Me.DefaultScaledMinUD.DecimalPlaces = 3
        Me.DefaultScaledMinUD.Location = New System.Drawing.Point(297, 242)
        Me.DefaultScaledMinUD.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DefaultScaledMinUD.Minimum = New Decimal(New Integer() {50000, 0, 0, -2147483648})
        Me.DefaultScaledMinUD.Name = "DefaultScaledMinUD"
        Me.DefaultScaledMinUD.Size = New System.Drawing.Size(90, 20)
        Me.DefaultScaledMinUD.TabIndex = 12
        Me.DefaultScaledMinUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DefaultScaledMinUD.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(188, 271)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(103, 13)
        Me.Label9.TabIndex = 210
        Me.Label9.Text = "Default Scaled Max:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(188, 245)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 13)
        Me.Label10.TabIndex = 209
        Me.Label10.Text = "Default Scaled Min:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 271)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 13)
        Me.Label8.TabIndex = 208
        Me.Label8.Text = "Default Raw Max:"
        '
        'DefaultRawMinUD
        '
        Me.DefaultRawMinUD.Location = New System.Drawing.Point(105, 243)
        Me.DefaultRawMinUD.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DefaultRawMinUD.Minimum = New Decimal(New Integer() {50000, 0, 0, -2147483648})
        Me.DefaultRawMinUD.Name = "DefaultRawMinUD"
        Me.DefaultRawMinUD.Size = New System.Drawing.Size(77, 20)
        Me.DefaultRawMinUD.TabIndex = 10
        Me.DefaultRawMinUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DefaultRawMinUD.Value = New Decimal(New Integer() {4000, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 245)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 13)
        Me.Label7.TabIndex = 207
        Me.Label7.Text = "Default Raw Min:"
        '
        'DeviceScaledTagPicker
        '
        Me.DeviceScaledTagPicker.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceScaledTagPicker.Location = New System.Drawing.Point(342, 71)
        Me.DeviceScaledTagPicker.Name = "DeviceScaledTagPicker"
        Me.DeviceScaledTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceScaledTagPicker.TabIndex = 5
        Me.DeviceScaledTagPicker.Text = "..."
        Me.DeviceScaledTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceScaledTagTB
        '
        Me.DeviceScaledTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceScaledTagTB.Location = New System.Drawing.Point(74, 73)
        Me.DeviceScaledTagTB.Name = "DeviceScaledTagTB"
        Me.DeviceScaledTagTB.Size = New System.Drawing.Size(266, 20)
        Me.DeviceScaledTagTB.TabIndex = 12
        Me.DeviceScaledTagTB.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 206
        Me.Label6.Text = "Scaled Tag:"
        '
        'DeviceRawTagPicker
        '
        Me.DeviceRawTagPicker.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceRawTagPicker.Location = New System.Drawing.Point(342, 45)
        Me.DeviceRawTagPicker.Name = "DeviceRawTagPicker"
        Me.DeviceRawTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceRawTagPicker.TabIndex = 4
        Me.DeviceRawTagPicker.Text = "..."
        Me.DeviceRawTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceRawTagTB
        '
        Me.DeviceRawTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceRawTagTB.Location = New System.Drawing.Point(74, 47)
        Me.DeviceRawTagTB.Name = "DeviceRawTagTB"
        Me.DeviceRawTagTB.Size = New System.Drawing.Size(266, 20)
        Me.DeviceRawTagTB.TabIndex = 11
        Me.DeviceRawTagTB.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 205
        Me.Label5.Text = "Raw Tag:"
        '
        'DeviceDisplayTB
        '
        Me.DeviceDisplayTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceDisplayTB.Location = New System.Drawing.Point(74, 21)
        Me.DeviceDisplayTB.Name = "DeviceDisplayTB"
        Me.DeviceDisplayTB.Size = New System.Drawing.Size(314, 20)
        Me.DeviceDisplayTB.TabIndex = 3
        '
        'DeviceUD
        '
        Me.DeviceUD.Location = New System.Drawing.Point(7, 21)
        Me.DeviceUD.Name = "DeviceUD"
        Me.DeviceUD.Size = New System.Drawing.Size(61, 20)
        Me.DeviceUD.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(71, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 204
        Me.Label4.Text = "Display:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 203
        Me.Label3.Text = "Number:"
        '
        'AddDeviceButton
        '
        Me.AddDeviceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddDeviceButton.Location = New System.Drawing.Point(7, 89)
        Me.AddDeviceButton.Name = "AddDeviceButton"
        Me.AddDeviceButton.Size = New System.Drawing.Size(75, 23)
        Me.AddDeviceButton.TabIndex = 1
        Me.AddDeviceButton.Text = "Add Device"
        Me.AddDeviceButton.UseVisualStyleBackColor = True
        '
        'DeleteDeviceButton
        '
        Me.DeleteDeviceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteDeviceButton.Location = New System.Drawing.Point(309, 89)
        Me.DeleteDeviceButton.Name = "DeleteDeviceButton"
        Me.DeleteDeviceButton.Size = New System.Drawing.Size(89, 23)
        Me.DeleteDeviceButton.TabIndex = 101
        Me.DeleteDeviceButton.TabStop = False
        Me.DeleteDeviceButton.Text = "Delete Device"
        Me.DeleteDeviceButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 202
        Me.Label2.Text = "Devices:"
        '
        'CalibDevicesLV
        '
        Me.CalibDevicesLV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CalibDevicesLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader4})
        Me.CalibDevicesLV.FullRowSelect = True
        Me.CalibDevicesLV.HideSelection = False
        Me.CalibDevicesLV.Location = New System.Drawing.Point(7, 20)
        Me.CalibDevicesLV.MultiSelect = False
        Me.CalibDevicesLV.Name = "CalibDevicesLV"
        Me.CalibDevicesLV.Size = New System.Drawing.Size(391, 63)
        Me.CalibDevicesLV.TabIndex = 0
        Me.CalibDevicesLV.TabStop = False
        Me.CalibDevicesLV.UseCompatibleStateImageBehavior = False
        Me.CalibDevicesLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Number"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Display"
        Me.ColumnHeader4.Width = 327
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(258, 576)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 104
        Me.cmdCancel.TabStop = False
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(339, 576)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 10
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'DeviceScaledHighTagPicker
        '
        Me.DeviceScaledHighTagPicker.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceScaledHighTagPicker.Location = New System.Drawing.Point(332, 94)
        Me.DeviceScaledHighTagPicker.Name = "DeviceScaledHighTagPicker"
        Me.DeviceScaledHighTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceScaledHighTagPicker.TabIndex = 9
        Me.DeviceScaledHighTagPicker.Text = "..."
        Me.DeviceScaledHighTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceScaledHighTagTB
        '
        Me.DeviceScaledHighTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceScaledHighTagTB.Location = New System.Drawing.Point(87, 96)
        Me.DeviceScaledHighTagTB.Name = "DeviceScaledHighTagTB"
        Me.DeviceScaledHighTagTB.Size = New System.Drawing.Size(239, 20)
        Me.DeviceScaledHighTagTB.TabIndex = 216
        Me.DeviceScaledHighTagTB.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(17, 99)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 218
        Me.Label14.Text = "Scaled High:"
        '
        'DeviceScaledLowTagPicker
        '
        Me.DeviceScaledLowTagPicker.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceScaledLowTagPicker.Location = New System.Drawing.Point(332, 68)
        Me.DeviceScaledLowTagPicker.Name = "DeviceScaledLowTagPicker"
        Me.DeviceScaledLowTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceScaledLowTagPicker.TabIndex = 8
        Me.DeviceScaledLowTagPicker.Text = "..."
        Me.DeviceScaledLowTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceScaledLowTagTB
        '
        Me.DeviceScaledLowTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceScaledLowTagTB.Location = New System.Drawing.Point(87, 70)
        Me.DeviceScaledLowTagTB.Name = "DeviceScaledLowTagTB"
        Me.DeviceScaledLowTagTB.Size = New System.Drawing.Size(239, 20)
        Me.DeviceScaledLowTagTB.TabIndex = 215
        Me.DeviceScaledLowTagTB.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(17, 73)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(66, 13)
        Me.Label15.TabIndex = 217
        Me.Label15.Text = "Scaled Low:"
        '
        'AdministrationAnalogCalibration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 604)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.DevicePanel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAddRoutine)
        Me.Controls.Add(Me.btnDeleteRoutine)
        Me.Controls.Add(Me.CalibRoutineLV)
        Me.Name = "AdministrationAnalogCalibration"
        Me.Text = "Analog Calibrations"
        Me.DevicePanel.ResumeLayout(False)
        Me.DevicePanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DefaultRawMaxUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultScaledMaxUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultScaledMinUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultRawMinUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DeviceUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CalibRoutineLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDeleteRoutine As System.Windows.Forms.Button
    Friend WithEvents btnAddRoutine As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DevicePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DeviceRawTagPicker As System.Windows.Forms.Button
    Friend WithEvents DeviceRawTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DeviceDisplayTB As System.Windows.Forms.TextBox
    Friend WithEvents DeviceUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AddDeviceButton As System.Windows.Forms.Button
    Friend WithEvents DeleteDeviceButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CalibDevicesLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DeviceScaledTagPicker As System.Windows.Forms.Button
    Friend WithEvents DeviceScaledTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DefaultRawMaxUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents DefaultScaledMaxUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents DefaultScaledMinUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DefaultRawMinUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents DeviceRawHighTagPicker As Button
    Friend WithEvents DeviceRawHighTagTB As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents DeviceRawLowTagPicker As Button
    Friend WithEvents DeviceRawLowTagTB As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents DeviceScaledHighTagPicker As Button
    Friend WithEvents DeviceScaledHighTagTB As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents DeviceScaledLowTagPicker As Button
    Friend WithEvents DeviceScaledLowTagTB As TextBox
    Friend WithEvents Label15 As Label
End Class
