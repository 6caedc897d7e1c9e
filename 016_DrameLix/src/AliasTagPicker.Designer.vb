<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliasTagPicker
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
        Me.AliasTB = New System.Windows.Forms.TextBox()
        Me.DataSourcePLCValueMonitor1 = New DrameLix.DataSourcePLCValueMonitor()
        Me.lvDataSources = New DrameLix.DoubleBufferedListView()
        Me.DataSourceName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Active = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Connected = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.DoneBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FullTagTB = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Alias:"
        '
        'AliasTB
        '
        Me.AliasTB.Location = New System.Drawing.Point(15, 109)
        Me.AliasTB.Name = "AliasTB"
        Me.AliasTB.Size = New System.Drawing.Size(200, 20)
        Me.AliasTB.TabIndex = 1
        '
        'DataSourcePLCValueMonitor1
        '
        Me.DataSourcePLCValueMonitor1.DataSource = Nothing
        Me.DataSourcePLCValueMonitor1.Location = New System.Drawing.Point(240, 122)
        Me.DataSourcePLCValueMonitor1.Name = "DataSourcePLCValueMonitor1"
        Me.DataSourcePLCValueMonitor1.Size = New System.Drawing.Size(336, 159)
        Me.DataSourcePLCValueMonitor1.TabIndex = 9
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DataSourceName, Me.Active, Me.Connected})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HideSelection = False
        Me.lvDataSources.Location = New System.Drawing.Point(242, 23)
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.Size = New System.Drawing.Size(334, 93)
        Me.lvDataSources.TabIndex = 8
        Me.lvDataSources.UseCompatibleStateImageBehavior = False
        Me.lvDataSources.View = System.Windows.Forms.View.Details
        '
        'DataSourceName
        '
        Me.DataSourceName.Text = "DataSource Name:"
        Me.DataSourceName.Width = 210
        '
        'Active
        '
        Me.Active.Text = "Active"
        Me.Active.Width = 50
        '
        'Connected
        '
        Me.Connected.Text = "Connected"
        Me.Connected.Width = 70
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(242, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Tag:"
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(501, 356)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 11
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'DoneBtn
        '
        Me.DoneBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.DoneBtn.Location = New System.Drawing.Point(420, 355)
        Me.DoneBtn.Name = "DoneBtn"
        Me.DoneBtn.Size = New System.Drawing.Size(75, 23)
        Me.DoneBtn.TabIndex = 12
        Me.DoneBtn.Text = "Done"
        Me.DoneBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(242, 295)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Tag:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(387, 284)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "OR"
        '
        'FullTagTB
        '
        Me.FullTagTB.Location = New System.Drawing.Point(245, 311)
        Me.FullTagTB.Name = "FullTagTB"
        Me.FullTagTB.Size = New System.Drawing.Size(331, 20)
        Me.FullTagTB.TabIndex = 15
        '
        'AliasTagPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 391)
        Me.Controls.Add(Me.FullTagTB)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DoneBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DataSourcePLCValueMonitor1)
        Me.Controls.Add(Me.lvDataSources)
        Me.Controls.Add(Me.AliasTB)
        Me.Controls.Add(Me.Label1)
        Me.Name = "AliasTagPicker"
        Me.Text = "AliasTagPicker"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AliasTB As System.Windows.Forms.TextBox
    Friend WithEvents DataSourcePLCValueMonitor1 As DrameLix.DataSourcePLCValueMonitor
    Friend WithEvents lvDataSources As DrameLix.DoubleBufferedListView
    Friend WithEvents DataSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Active As System.Windows.Forms.ColumnHeader
    Friend WithEvents Connected As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents DoneBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FullTagTB As System.Windows.Forms.TextBox
End Class
