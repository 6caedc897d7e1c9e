<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationLeakPrompts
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
        Me.lvPrompts = New System.Windows.Forms.ListView()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PromptNameTB = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TriggerTagTB = New AlveZa.Controls.AutoFillTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TriggerValueTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ResponseTagTB = New AlveZa.Controls.AutoFillTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ResponseValueTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ImageTB = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CircuitCB = New System.Windows.Forms.ComboBox()
        Me.LeakLocationsCB = New System.Windows.Forms.ComboBox()
        Me.LeakDescCB = New System.Windows.Forms.ComboBox()
        Me.TriggerTagSelectBtn = New System.Windows.Forms.Button()
        Me.ResponseTagSelectBtn = New System.Windows.Forms.Button()
        Me.ImageSelectBtn = New System.Windows.Forms.Button()
        Me.ImagePanel = New System.Windows.Forms.Panel()
        Me.NewBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.DoneBtn = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvPrompts
        '
        Me.lvPrompts.FullRowSelect = True
        Me.lvPrompts.HideSelection = False
        Me.lvPrompts.Location = New System.Drawing.Point(12, 28)
        Me.lvPrompts.MultiSelect = False
        Me.lvPrompts.Name = "lvPrompts"
        Me.lvPrompts.Size = New System.Drawing.Size(169, 460)
        Me.lvPrompts.TabIndex = 0
        Me.lvPrompts.UseCompatibleStateImageBehavior = False
        Me.lvPrompts.View = System.Windows.Forms.View.List
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Location = New System.Drawing.Point(12, 494)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBtn.TabIndex = 1
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Prompts"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Prompt Info:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Prompt Name:"
        '
        'PromptNameTB
        '
        Me.PromptNameTB.Location = New System.Drawing.Point(10, 41)
        Me.PromptNameTB.Name = "PromptNameTB"
        Me.PromptNameTB.Size = New System.Drawing.Size(217, 20)
        Me.PromptNameTB.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Circuit:"
        '
        'TriggerTagTB
        '
        Me.TriggerTagTB.BackColor = System.Drawing.Color.AliceBlue
        Me.TriggerTagTB.ForeColor = System.Drawing.Color.Black
        Me.TriggerTagTB.Location = New System.Drawing.Point(10, 121)
        Me.TriggerTagTB.Name = "TriggerTagTB"
        Me.TriggerTagTB.SearchIndices = New String() {"Collect", "Leak", "Location"}
        Me.TriggerTagTB.Size = New System.Drawing.Size(217, 20)
        Me.TriggerTagTB.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Trigger Tag:"
        '
        'TriggerValueTB
        '
        Me.TriggerValueTB.Location = New System.Drawing.Point(10, 161)
        Me.TriggerValueTB.Name = "TriggerValueTB"
        Me.TriggerValueTB.Size = New System.Drawing.Size(217, 20)
        Me.TriggerValueTB.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Trigger Value (Parse):"
        '
        'ResponseTagTB
        '
        Me.ResponseTagTB.BackColor = System.Drawing.Color.AliceBlue
        Me.ResponseTagTB.ForeColor = System.Drawing.Color.Black
        Me.ResponseTagTB.Location = New System.Drawing.Point(10, 201)
        Me.ResponseTagTB.Name = "ResponseTagTB"
        Me.ResponseTagTB.SearchIndices = New String() {"Collected", "Location", "Done", "Continue", "Leak"}
        Me.ResponseTagTB.Size = New System.Drawing.Size(217, 20)
        Me.ResponseTagTB.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Response Tag:"
        '
        'ResponseValueTB
        '
        Me.ResponseValueTB.Location = New System.Drawing.Point(10, 241)
        Me.ResponseValueTB.Name = "ResponseValueTB"
        Me.ResponseValueTB.Size = New System.Drawing.Size(217, 20)
        Me.ResponseValueTB.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 224)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Response Value (Parse):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 264)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(116, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Leak Locations ID-List:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 304)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Leak Descriptions ID-List:"
        '
        'ImageTB
        '
        Me.ImageTB.Location = New System.Drawing.Point(10, 361)
        Me.ImageTB.Name = "ImageTB"
        Me.ImageTB.Size = New System.Drawing.Size(217, 20)
        Me.ImageTB.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 344)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Image:"
        '
        'CircuitCB
        '
        Me.CircuitCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CircuitCB.FormattingEnabled = True
        Me.CircuitCB.Location = New System.Drawing.Point(10, 80)
        Me.CircuitCB.Name = "CircuitCB"
        Me.CircuitCB.Size = New System.Drawing.Size(217, 21)
        Me.CircuitCB.TabIndex = 22
        '
        'LeakLocationsCB
        '
        Me.LeakLocationsCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LeakLocationsCB.FormattingEnabled = True
        Me.LeakLocationsCB.Location = New System.Drawing.Point(10, 280)
        Me.LeakLocationsCB.Name = "LeakLocationsCB"
        Me.LeakLocationsCB.Size = New System.Drawing.Size(217, 21)
        Me.LeakLocationsCB.TabIndex = 23
        '
        'LeakDescCB
        '
        Me.LeakDescCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LeakDescCB.FormattingEnabled = True
        Me.LeakDescCB.Location = New System.Drawing.Point(10, 320)
        Me.LeakDescCB.Name = "LeakDescCB"
        Me.LeakDescCB.Size = New System.Drawing.Size(217, 21)
        Me.LeakDescCB.TabIndex = 24
        '
        'TriggerTagSelectBtn
        '
        Me.TriggerTagSelectBtn.Location = New System.Drawing.Point(234, 119)
        Me.TriggerTagSelectBtn.Name = "TriggerTagSelectBtn"
        Me.TriggerTagSelectBtn.Size = New System.Drawing.Size(52, 23)
        Me.TriggerTagSelectBtn.TabIndex = 25
        Me.TriggerTagSelectBtn.Text = "Select"
        Me.TriggerTagSelectBtn.UseVisualStyleBackColor = True
        '
        'ResponseTagSelectBtn
        '
        Me.ResponseTagSelectBtn.Location = New System.Drawing.Point(234, 199)
        Me.ResponseTagSelectBtn.Name = "ResponseTagSelectBtn"
        Me.ResponseTagSelectBtn.Size = New System.Drawing.Size(52, 23)
        Me.ResponseTagSelectBtn.TabIndex = 26
        Me.ResponseTagSelectBtn.Text = "Select"
        Me.ResponseTagSelectBtn.UseVisualStyleBackColor = True
        '
        'ImageSelectBtn
        '
        Me.ImageSelectBtn.Location = New System.Drawing.Point(234, 359)
        Me.ImageSelectBtn.Name = "ImageSelectBtn"
        Me.ImageSelectBtn.Size = New System.Drawing.Size(52, 23)
        Me.ImageSelectBtn.TabIndex = 27
        Me.ImageSelectBtn.Text = "Select"
        Me.ImageSelectBtn.UseVisualStyleBackColor = True
        '
        'ImagePanel
        '
        Me.ImagePanel.BackColor = System.Drawing.Color.White
        Me.ImagePanel.Location = New System.Drawing.Point(10, 388)
        Me.ImagePanel.Name = "ImagePanel"
        Me.ImagePanel.Size = New System.Drawing.Size(217, 100)
        Me.ImagePanel.TabIndex = 28
        '
        'NewBtn
        '
        Me.NewBtn.Location = New System.Drawing.Point(106, 493)
        Me.NewBtn.Name = "NewBtn"
        Me.NewBtn.Size = New System.Drawing.Size(75, 23)
        Me.NewBtn.TabIndex = 29
        Me.NewBtn.Text = "New"
        Me.NewBtn.UseVisualStyleBackColor = True
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(7, 494)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(279, 23)
        Me.SaveBtn.TabIndex = 30
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'DoneBtn
        '
        Me.DoneBtn.Location = New System.Drawing.Point(396, 560)
        Me.DoneBtn.Name = "DoneBtn"
        Me.DoneBtn.Size = New System.Drawing.Size(75, 23)
        Me.DoneBtn.TabIndex = 31
        Me.DoneBtn.Text = "Done"
        Me.DoneBtn.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.SaveBtn)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.PromptNameTB)
        Me.Panel2.Controls.Add(Me.ImagePanel)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.ImageSelectBtn)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.ResponseTagSelectBtn)
        Me.Panel2.Controls.Add(Me.TriggerTagTB)
        Me.Panel2.Controls.Add(Me.TriggerTagSelectBtn)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.LeakDescCB)
        Me.Panel2.Controls.Add(Me.TriggerValueTB)
        Me.Panel2.Controls.Add(Me.LeakLocationsCB)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.CircuitCB)
        Me.Panel2.Controls.Add(Me.ResponseTagTB)
        Me.Panel2.Controls.Add(Me.ImageTB)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.ResponseValueTB)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Location = New System.Drawing.Point(188, 13)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(291, 542)
        Me.Panel2.TabIndex = 32
        '
        'AdministrationLeakPrompts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 587)
        Me.Controls.Add(Me.DoneBtn)
        Me.Controls.Add(Me.NewBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.lvPrompts)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "AdministrationLeakPrompts"
        Me.Text = "AdministrationLeakPrompts"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvPrompts As System.Windows.Forms.ListView
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PromptNameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TriggerTagTB As AlveZa.Controls.AutoFillTextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TriggerValueTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ResponseTagTB As AlveZa.Controls.AutoFillTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ResponseValueTB As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ImageTB As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CircuitCB As System.Windows.Forms.ComboBox
    Friend WithEvents LeakLocationsCB As System.Windows.Forms.ComboBox
    Friend WithEvents LeakDescCB As System.Windows.Forms.ComboBox
    Friend WithEvents TriggerTagSelectBtn As System.Windows.Forms.Button
    Friend WithEvents ResponseTagSelectBtn As System.Windows.Forms.Button
    Friend WithEvents ImageSelectBtn As System.Windows.Forms.Button
    Friend WithEvents ImagePanel As System.Windows.Forms.Panel
    Friend WithEvents NewBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents DoneBtn As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
