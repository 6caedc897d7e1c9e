<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionCodeByPassForm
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
        Me.ScanningPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ModelPanel = New System.Windows.Forms.Panel()
        Me.CodesPanel = New System.Windows.Forms.Panel()
        Me.EnterOptionCodeButton = New System.Windows.Forms.Button()
        Me.EnterOptionCodeTB = New System.Windows.Forms.TextBox()
        Me.RemoveOptionCodeButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ActiveOptionCodeListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.StartCycleButton = New System.Windows.Forms.Button()
        Me.CodesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Scan Fields:"
        '
        'ScanningPanel
        '
        Me.ScanningPanel.AutoScroll = True
        Me.ScanningPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ScanningPanel.Location = New System.Drawing.Point(16, 30)
        Me.ScanningPanel.Name = "ScanningPanel"
        Me.ScanningPanel.Size = New System.Drawing.Size(481, 162)
        Me.ScanningPanel.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 195)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Model To Run:"
        '
        'ModelPanel
        '
        Me.ModelPanel.AutoScroll = True
        Me.ModelPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ModelPanel.Location = New System.Drawing.Point(16, 212)
        Me.ModelPanel.Name = "ModelPanel"
        Me.ModelPanel.Size = New System.Drawing.Size(481, 100)
        Me.ModelPanel.TabIndex = 3
        '
        'CodesPanel
        '
        Me.CodesPanel.AutoScroll = True
        Me.CodesPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CodesPanel.Controls.Add(Me.EnterOptionCodeButton)
        Me.CodesPanel.Controls.Add(Me.EnterOptionCodeTB)
        Me.CodesPanel.Controls.Add(Me.RemoveOptionCodeButton)
        Me.CodesPanel.Controls.Add(Me.Label5)
        Me.CodesPanel.Controls.Add(Me.ActiveOptionCodeListView)
        Me.CodesPanel.Controls.Add(Me.Label4)
        Me.CodesPanel.Location = New System.Drawing.Point(16, 331)
        Me.CodesPanel.Name = "CodesPanel"
        Me.CodesPanel.Size = New System.Drawing.Size(481, 173)
        Me.CodesPanel.TabIndex = 5
        '
        'EnterOptionCodeButton
        '
        Me.EnterOptionCodeButton.Location = New System.Drawing.Point(85, 98)
        Me.EnterOptionCodeButton.Name = "EnterOptionCodeButton"
        Me.EnterOptionCodeButton.Size = New System.Drawing.Size(106, 23)
        Me.EnterOptionCodeButton.TabIndex = 5
        Me.EnterOptionCodeButton.Text = "Enter Option Code"
        Me.EnterOptionCodeButton.UseVisualStyleBackColor = True
        '
        'EnterOptionCodeTB
        '
        Me.EnterOptionCodeTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnterOptionCodeTB.Location = New System.Drawing.Point(7, 65)
        Me.EnterOptionCodeTB.Name = "EnterOptionCodeTB"
        Me.EnterOptionCodeTB.Size = New System.Drawing.Size(185, 26)
        Me.EnterOptionCodeTB.TabIndex = 4
        '
        'RemoveOptionCodeButton
        '
        Me.RemoveOptionCodeButton.Location = New System.Drawing.Point(336, 136)
        Me.RemoveOptionCodeButton.Name = "RemoveOptionCodeButton"
        Me.RemoveOptionCodeButton.Size = New System.Drawing.Size(135, 23)
        Me.RemoveOptionCodeButton.TabIndex = 3
        Me.RemoveOptionCodeButton.Text = "Remove Active Option Code"
        Me.RemoveOptionCodeButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(238, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Current Active Option Codes:"
        '
        'ActiveOptionCodeListView
        '
        Me.ActiveOptionCodeListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ActiveOptionCodeListView.Location = New System.Drawing.Point(241, 20)
        Me.ActiveOptionCodeListView.Name = "ActiveOptionCodeListView"
        Me.ActiveOptionCodeListView.Size = New System.Drawing.Size(230, 110)
        Me.ActiveOptionCodeListView.TabIndex = 1
        Me.ActiveOptionCodeListView.UseCompatibleStateImageBehavior = False
        Me.ActiveOptionCodeListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Active Option Code"
        Me.ColumnHeader1.Width = 225
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(146, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Enter Option Code To Active:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 315)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Codes To Enable:"
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(422, 510)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'StartCycleButton
        '
        Me.StartCycleButton.Location = New System.Drawing.Point(341, 510)
        Me.StartCycleButton.Name = "StartCycleButton"
        Me.StartCycleButton.Size = New System.Drawing.Size(75, 23)
        Me.StartCycleButton.TabIndex = 7
        Me.StartCycleButton.Text = "Start Cycle"
        Me.StartCycleButton.UseVisualStyleBackColor = True
        '
        'OptionCodeByPassForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 540)
        Me.Controls.Add(Me.StartCycleButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.CodesPanel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ModelPanel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ScanningPanel)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "OptionCodeByPassForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manual Option Code Start Form"
        Me.CodesPanel.ResumeLayout(False)
        Me.CodesPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ScanningPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ModelPanel As System.Windows.Forms.Panel
    Friend WithEvents CodesPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents StartCycleButton As System.Windows.Forms.Button
    Friend WithEvents EnterOptionCodeButton As System.Windows.Forms.Button
    Friend WithEvents EnterOptionCodeTB As System.Windows.Forms.TextBox
    Friend WithEvents RemoveOptionCodeButton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ActiveOptionCodeListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
