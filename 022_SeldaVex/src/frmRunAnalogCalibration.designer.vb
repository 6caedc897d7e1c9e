<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRunAnalogCalibration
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
        Me.btnCalibrate = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DeviceCB = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ScaledValueLabel = New System.Windows.Forms.Label()
        Me.RawValueLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RawMinTB = New System.Windows.Forms.TextBox()
        Me.RawMaxTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnLockRawMin = New System.Windows.Forms.Button()
        Me.btnLockRawMax = New System.Windows.Forms.Button()
        Me.ScaledMinTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ScaledMaxTB = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RawLowValueLabel = New System.Windows.Forms.Label()
        Me.LabelLiveRawMin = New System.Windows.Forms.Label()
        Me.ScaledLowValueLabel = New System.Windows.Forms.Label()
        Me.LabelLiveScaledMin = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RawHighValueLabel = New System.Windows.Forms.Label()
        Me.LabelLiveRawMax = New System.Windows.Forms.Label()
        Me.ScaledHighValueLabel = New System.Windows.Forms.Label()
        Me.LabelLiveScaledMax = New System.Windows.Forms.Label()
        Me.CurrentScaledTagLabel = New System.Windows.Forms.Label()
        Me.CurrentRawTagLabel = New System.Windows.Forms.Label()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.CommentCommentTB = New System.Windows.Forms.TextBox()
        Me.CommentNameTB = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.SetToDefaultButton = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCalibrate
        '
        Me.btnCalibrate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCalibrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalibrate.Location = New System.Drawing.Point(177, 684)
        Me.btnCalibrate.Name = "btnCalibrate"
        Me.btnCalibrate.Size = New System.Drawing.Size(449, 43)
        Me.btnCalibrate.TabIndex = 170
        Me.btnCalibrate.Text = "Calibrate"
        Me.btnCalibrate.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(148, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(520, 29)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Analog Device:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DeviceCB
        '
        Me.DeviceCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceCB.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeviceCB.FormattingEnabled = True
        Me.DeviceCB.Location = New System.Drawing.Point(12, 42)
        Me.DeviceCB.Name = "DeviceCB"
        Me.DeviceCB.Size = New System.Drawing.Size(777, 32)
        Me.DeviceCB.TabIndex = 100
        Me.DeviceCB.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(370, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Current Scaled Value:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(366, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Current Raw Value:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ScaledValueLabel
        '
        Me.ScaledValueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledValueLabel.BackColor = System.Drawing.Color.Silver
        Me.ScaledValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ScaledValueLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaledValueLabel.Location = New System.Drawing.Point(3, 24)
        Me.ScaledValueLabel.Name = "ScaledValueLabel"
        Me.ScaledValueLabel.Size = New System.Drawing.Size(370, 53)
        Me.ScaledValueLabel.TabIndex = 5
        Me.ScaledValueLabel.Text = "<No Value>"
        Me.ScaledValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RawValueLabel
        '
        Me.RawValueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RawValueLabel.BackColor = System.Drawing.Color.Silver
        Me.RawValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RawValueLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RawValueLabel.Location = New System.Drawing.Point(3, 24)
        Me.RawValueLabel.Name = "RawValueLabel"
        Me.RawValueLabel.Size = New System.Drawing.Size(367, 53)
        Me.RawValueLabel.TabIndex = 6
        Me.RawValueLabel.Text = "<No Value>"
        Me.RawValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(357, 20)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Calibrate Minimum"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(361, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Calibrate Maximum"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(4, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(263, 16)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Raw Min:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RawMinTB
        '
        Me.RawMinTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RawMinTB.BackColor = System.Drawing.Color.White
        Me.RawMinTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RawMinTB.Location = New System.Drawing.Point(7, 55)
        Me.RawMinTB.Name = "RawMinTB"
        Me.RawMinTB.Size = New System.Drawing.Size(370, 26)
        Me.RawMinTB.TabIndex = 110
        Me.RawMinTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RawMaxTB
        '
        Me.RawMaxTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RawMaxTB.BackColor = System.Drawing.Color.White
        Me.RawMaxTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RawMaxTB.Location = New System.Drawing.Point(7, 55)
        Me.RawMaxTB.Name = "RawMaxTB"
        Me.RawMaxTB.Size = New System.Drawing.Size(368, 26)
        Me.RawMaxTB.TabIndex = 130
        Me.RawMaxTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(267, 16)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Raw Max:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnLockRawMin
        '
        Me.btnLockRawMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLockRawMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLockRawMin.Location = New System.Drawing.Point(56, 157)
        Me.btnLockRawMin.Name = "btnLockRawMin"
        Me.btnLockRawMin.Size = New System.Drawing.Size(260, 40)
        Me.btnLockRawMin.TabIndex = 115
        Me.btnLockRawMin.Text = "Lock Min"
        Me.btnLockRawMin.UseVisualStyleBackColor = True
        '
        'btnLockRawMax
        '
        Me.btnLockRawMax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLockRawMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLockRawMax.Location = New System.Drawing.Point(55, 157)
        Me.btnLockRawMax.Name = "btnLockRawMax"
        Me.btnLockRawMax.Size = New System.Drawing.Size(264, 40)
        Me.btnLockRawMax.TabIndex = 135
        Me.btnLockRawMax.Text = "Lock Max"
        Me.btnLockRawMax.UseVisualStyleBackColor = True
        '
        'ScaledMinTB
        '
        Me.ScaledMinTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledMinTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaledMinTB.Location = New System.Drawing.Point(7, 219)
        Me.ScaledMinTB.Name = "ScaledMinTB"
        Me.ScaledMinTB.Size = New System.Drawing.Size(371, 26)
        Me.ScaledMinTB.TabIndex = 120
        Me.ScaledMinTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 200)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(330, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Desired Scaled Min:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(3, 200)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(334, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Desired Scaled Max:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ScaledMaxTB
        '
        Me.ScaledMaxTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledMaxTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaledMaxTB.Location = New System.Drawing.Point(6, 219)
        Me.ScaledMaxTB.Name = "ScaledMaxTB"
        Me.ScaledMaxTB.Size = New System.Drawing.Size(369, 26)
        Me.ScaledMaxTB.TabIndex = 140
        Me.ScaledMaxTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.RawLowValueLabel)
        Me.Panel1.Controls.Add(Me.LabelLiveRawMin)
        Me.Panel1.Controls.Add(Me.ScaledLowValueLabel)
        Me.Panel1.Controls.Add(Me.LabelLiveScaledMin)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.RawMinTB)
        Me.Panel1.Controls.Add(Me.btnLockRawMin)
        Me.Panel1.Controls.Add(Me.ScaledMinTB)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 123)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(382, 354)
        Me.Panel1.TabIndex = 19
        '
        'RawLowValueLabel
        '
        Me.RawLowValueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RawLowValueLabel.BackColor = System.Drawing.Color.Silver
        Me.RawLowValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RawLowValueLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RawLowValueLabel.Location = New System.Drawing.Point(7, 101)
        Me.RawLowValueLabel.Name = "RawLowValueLabel"
        Me.RawLowValueLabel.Size = New System.Drawing.Size(370, 53)
        Me.RawLowValueLabel.TabIndex = 146
        Me.RawLowValueLabel.Text = "<No Value>"
        Me.RawLowValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelLiveRawMin
        '
        Me.LabelLiveRawMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLiveRawMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLiveRawMin.Location = New System.Drawing.Point(4, 85)
        Me.LabelLiveRawMin.Name = "LabelLiveRawMin"
        Me.LabelLiveRawMin.Size = New System.Drawing.Size(291, 16)
        Me.LabelLiveRawMin.TabIndex = 145
        Me.LabelLiveRawMin.Text = "Live Raw Min:"
        Me.LabelLiveRawMin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ScaledLowValueLabel
        '
        Me.ScaledLowValueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledLowValueLabel.BackColor = System.Drawing.Color.Silver
        Me.ScaledLowValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ScaledLowValueLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaledLowValueLabel.Location = New System.Drawing.Point(8, 268)
        Me.ScaledLowValueLabel.Name = "ScaledLowValueLabel"
        Me.ScaledLowValueLabel.Size = New System.Drawing.Size(370, 53)
        Me.ScaledLowValueLabel.TabIndex = 144
        Me.ScaledLowValueLabel.Text = "<No Value>"
        Me.ScaledLowValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelLiveScaledMin
        '
        Me.LabelLiveScaledMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLiveScaledMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLiveScaledMin.Location = New System.Drawing.Point(5, 248)
        Me.LabelLiveScaledMin.Name = "LabelLiveScaledMin"
        Me.LabelLiveScaledMin.Size = New System.Drawing.Size(307, 16)
        Me.LabelLiveScaledMin.TabIndex = 143
        Me.LabelLiveScaledMin.Text = "Live Scaled Min:"
        Me.LabelLiveScaledMin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.RawHighValueLabel)
        Me.Panel2.Controls.Add(Me.LabelLiveRawMax)
        Me.Panel2.Controls.Add(Me.ScaledHighValueLabel)
        Me.Panel2.Controls.Add(Me.LabelLiveScaledMax)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.RawMaxTB)
        Me.Panel2.Controls.Add(Me.btnLockRawMax)
        Me.Panel2.Controls.Add(Me.ScaledMaxTB)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(391, 123)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(382, 354)
        Me.Panel2.TabIndex = 20
        '
        'RawHighValueLabel
        '
        Me.RawHighValueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RawHighValueLabel.BackColor = System.Drawing.Color.Silver
        Me.RawHighValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RawHighValueLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RawHighValueLabel.Location = New System.Drawing.Point(7, 101)
        Me.RawHighValueLabel.Name = "RawHighValueLabel"
        Me.RawHighValueLabel.Size = New System.Drawing.Size(370, 53)
        Me.RawHighValueLabel.TabIndex = 146
        Me.RawHighValueLabel.Text = "<No Value>"
        Me.RawHighValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelLiveRawMax
        '
        Me.LabelLiveRawMax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLiveRawMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLiveRawMax.Location = New System.Drawing.Point(4, 85)
        Me.LabelLiveRawMax.Name = "LabelLiveRawMax"
        Me.LabelLiveRawMax.Size = New System.Drawing.Size(295, 16)
        Me.LabelLiveRawMax.TabIndex = 145
        Me.LabelLiveRawMax.Text = "Live Raw Max:"
        Me.LabelLiveRawMax.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ScaledHighValueLabel
        '
        Me.ScaledHighValueLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledHighValueLabel.BackColor = System.Drawing.Color.Silver
        Me.ScaledHighValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ScaledHighValueLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaledHighValueLabel.Location = New System.Drawing.Point(5, 268)
        Me.ScaledHighValueLabel.Name = "ScaledHighValueLabel"
        Me.ScaledHighValueLabel.Size = New System.Drawing.Size(370, 53)
        Me.ScaledHighValueLabel.TabIndex = 142
        Me.ScaledHighValueLabel.Text = "<No Value>"
        Me.ScaledHighValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelLiveScaledMax
        '
        Me.LabelLiveScaledMax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLiveScaledMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLiveScaledMax.Location = New System.Drawing.Point(3, 248)
        Me.LabelLiveScaledMax.Name = "LabelLiveScaledMax"
        Me.LabelLiveScaledMax.Size = New System.Drawing.Size(311, 16)
        Me.LabelLiveScaledMax.TabIndex = 141
        Me.LabelLiveScaledMax.Text = "Live Scaled Max:"
        Me.LabelLiveScaledMax.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CurrentScaledTagLabel
        '
        Me.CurrentScaledTagLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CurrentScaledTagLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentScaledTagLabel.Location = New System.Drawing.Point(3, 77)
        Me.CurrentScaledTagLabel.Name = "CurrentScaledTagLabel"
        Me.CurrentScaledTagLabel.Size = New System.Drawing.Size(370, 27)
        Me.CurrentScaledTagLabel.TabIndex = 21
        '
        'CurrentRawTagLabel
        '
        Me.CurrentRawTagLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CurrentRawTagLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentRawTagLabel.Location = New System.Drawing.Point(3, 77)
        Me.CurrentRawTagLabel.Name = "CurrentRawTagLabel"
        Me.CurrentRawTagLabel.Size = New System.Drawing.Size(366, 27)
        Me.CurrentRawTagLabel.TabIndex = 22
        '
        'ResultLabel
        '
        Me.ResultLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ResultLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.Location = New System.Drawing.Point(215, 732)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.Size = New System.Drawing.Size(372, 48)
        Me.ResultLabel.TabIndex = 23
        Me.ResultLabel.Text = "<No Result>"
        Me.ResultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.CommentCommentTB)
        Me.Panel3.Controls.Add(Me.CommentNameTB)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Location = New System.Drawing.Point(52, 566)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(704, 115)
        Me.Panel3.TabIndex = 24
        '
        'CommentCommentTB
        '
        Me.CommentCommentTB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentCommentTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommentCommentTB.Location = New System.Drawing.Point(3, 75)
        Me.CommentCommentTB.MinimumSize = New System.Drawing.Size(250, 25)
        Me.CommentCommentTB.Multiline = True
        Me.CommentCommentTB.Name = "CommentCommentTB"
        Me.CommentCommentTB.Size = New System.Drawing.Size(690, 33)
        Me.CommentCommentTB.TabIndex = 160
        '
        'CommentNameTB
        '
        Me.CommentNameTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentNameTB.BackColor = System.Drawing.Color.White
        Me.CommentNameTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommentNameTB.Location = New System.Drawing.Point(3, 19)
        Me.CommentNameTB.MinimumSize = New System.Drawing.Size(100, 30)
        Me.CommentNameTB.Name = "CommentNameTB"
        Me.CommentNameTB.Size = New System.Drawing.Size(690, 30)
        Me.CommentNameTB.TabIndex = 150
        Me.CommentNameTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 16)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Comment:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(3, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 16)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Name:"
        '
        'SetToDefaultButton
        '
        Me.SetToDefaultButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetToDefaultButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SetToDefaultButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetToDefaultButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SetToDefaultButton.Location = New System.Drawing.Point(720, 686)
        Me.SetToDefaultButton.Name = "SetToDefaultButton"
        Me.SetToDefaultButton.Size = New System.Drawing.Size(69, 43)
        Me.SetToDefaultButton.TabIndex = 25
        Me.SetToDefaultButton.TabStop = False
        Me.SetToDefaultButton.Text = "Set to Default"
        Me.SetToDefaultButton.UseVisualStyleBackColor = False
        '
        'Panel4
        '
        Me.Panel4.AutoSize = True
        Me.Panel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.ScaledValueLabel)
        Me.Panel4.Controls.Add(Me.CurrentScaledTagLabel)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(391, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(382, 114)
        Me.Panel4.TabIndex = 171
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me.RawValueLabel)
        Me.Panel5.Controls.Add(Me.CurrentRawTagLabel)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(382, 114)
        Me.Panel5.TabIndex = 172
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 80)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(776, 480)
        Me.TableLayoutPanel1.TabIndex = 174
        '
        'frmRunAnalogCalibration
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(800, 782)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.SetToDefaultButton)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.ResultLabel)
        Me.Controls.Add(Me.DeviceCB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCalibrate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MinimumSize = New System.Drawing.Size(820, 700)
        Me.Name = "frmRunAnalogCalibration"
        Me.Text = "frmRunAnalogCalibration"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCalibrate As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents DeviceCB As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ScaledValueLabel As Label
    Friend WithEvents RawValueLabel As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents RawMinTB As TextBox
    Friend WithEvents RawMaxTB As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents btnLockRawMin As Button
    Friend WithEvents btnLockRawMax As Button
    Friend WithEvents ScaledMinTB As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents ScaledMaxTB As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents CurrentScaledTagLabel As Label
    Friend WithEvents CurrentRawTagLabel As Label
    Friend WithEvents ResultLabel As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents CommentCommentTB As TextBox
    Friend WithEvents CommentNameTB As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents SetToDefaultButton As Button
    Friend WithEvents RawLowValueLabel As Label
    Friend WithEvents LabelLiveRawMin As Label
    Friend WithEvents ScaledLowValueLabel As Label
    Friend WithEvents LabelLiveScaledMin As Label
    Friend WithEvents RawHighValueLabel As Label
    Friend WithEvents LabelLiveRawMax As Label
    Friend WithEvents ScaledHighValueLabel As Label
    Friend WithEvents LabelLiveScaledMax As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
