<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AdministrationTask
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.display = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.mode = New System.Windows.Forms.ComboBox()
        Me.repeating = New System.Windows.Forms.ComboBox()
        Me.day = New System.Windows.Forms.ComboBox()
        Me.action = New System.Windows.Forms.ComboBox()
        Me.trigger = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(12, 12)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(177, 306)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.List
        '
        'display
        '
        Me.display.Location = New System.Drawing.Point(215, 32)
        Me.display.Name = "display"
        Me.display.Size = New System.Drawing.Size(100, 20)
        Me.display.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(212, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Display"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(212, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Mode"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(212, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Repeating Mode"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(212, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Day"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(212, 273)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Action"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(212, 225)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Trigger Type"
        '
        'mode
        '
        Me.mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mode.FormattingEnabled = True
        Me.mode.Location = New System.Drawing.Point(215, 84)
        Me.mode.Name = "mode"
        Me.mode.Size = New System.Drawing.Size(100, 21)
        Me.mode.TabIndex = 13
        '
        'repeating
        '
        Me.repeating.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.repeating.FormattingEnabled = True
        Me.repeating.Location = New System.Drawing.Point(215, 139)
        Me.repeating.Name = "repeating"
        Me.repeating.Size = New System.Drawing.Size(100, 21)
        Me.repeating.TabIndex = 14
        '
        'day
        '
        Me.day.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.day.FormattingEnabled = True
        Me.day.Location = New System.Drawing.Point(215, 190)
        Me.day.Name = "day"
        Me.day.Size = New System.Drawing.Size(100, 21)
        Me.day.TabIndex = 15
        '
        'action
        '
        Me.action.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.action.FormattingEnabled = True
        Me.action.Location = New System.Drawing.Point(215, 289)
        Me.action.Name = "action"
        Me.action.Size = New System.Drawing.Size(100, 21)
        Me.action.TabIndex = 16
        '
        'trigger
        '
        Me.trigger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.trigger.FormattingEnabled = True
        Me.trigger.Location = New System.Drawing.Point(215, 241)
        Me.trigger.Name = "trigger"
        Me.trigger.Size = New System.Drawing.Size(100, 21)
        Me.trigger.TabIndex = 17
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(321, -1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(478, 367)
        Me.Panel1.TabIndex = 18
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 331)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "New Task"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(114, 331)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "Remove "
        Me.Button2.UseVisualStyleBackColor = True
        '
        'AdministrationTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 366)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.trigger)
        Me.Controls.Add(Me.action)
        Me.Controls.Add(Me.day)
        Me.Controls.Add(Me.repeating)
        Me.Controls.Add(Me.mode)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.display)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationTask"
        Me.Text = "AdministrationTask"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As Windows.Forms.ListView
    Friend WithEvents display As Windows.Forms.TextBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents mode As Windows.Forms.ComboBox
    Friend WithEvents repeating As Windows.Forms.ComboBox
    Friend WithEvents day As Windows.Forms.ComboBox
    Friend WithEvents action As Windows.Forms.ComboBox
    Friend WithEvents trigger As Windows.Forms.ComboBox
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents Button2 As Windows.Forms.Button
End Class
