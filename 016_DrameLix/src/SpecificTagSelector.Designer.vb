<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecificTagSelector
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataSourcePLCValueMonitor1 = New DrameLix.DataSourcePLCValueMonitor()
        Me.lvDataSources = New DrameLix.DoubleBufferedListView()
        Me.DataSourceName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Active = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Connected = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.AliasLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.QualifiedTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SelectBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 225)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Tag:"
        '
        'DataSourcePLCValueMonitor1
        '
        Me.DataSourcePLCValueMonitor1.DataSource = Nothing
        Me.DataSourcePLCValueMonitor1.Location = New System.Drawing.Point(10, 343)
        Me.DataSourcePLCValueMonitor1.Name = "DataSourcePLCValueMonitor1"
        Me.DataSourcePLCValueMonitor1.Size = New System.Drawing.Size(336, 190)
        Me.DataSourcePLCValueMonitor1.TabIndex = 12
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DataSourceName, Me.Active, Me.Connected})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HideSelection = False
        Me.lvDataSources.Location = New System.Drawing.Point(12, 244)
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.Size = New System.Drawing.Size(334, 93)
        Me.lvDataSources.TabIndex = 11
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
        'AliasLV
        '
        Me.AliasLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.AliasLV.FullRowSelect = True
        Me.AliasLV.HideSelection = False
        Me.AliasLV.Location = New System.Drawing.Point(8, 77)
        Me.AliasLV.MultiSelect = False
        Me.AliasLV.Name = "AliasLV"
        Me.AliasLV.Size = New System.Drawing.Size(336, 133)
        Me.AliasLV.TabIndex = 45
        Me.AliasLV.UseCompatibleStateImageBehavior = False
        Me.AliasLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Alias"
        Me.ColumnHeader1.Width = 195
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Current Value"
        Me.ColumnHeader2.Width = 122
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 60)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(43, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "Aliases:"
        '
        'QualifiedTextBox
        '
        Me.QualifiedTextBox.Location = New System.Drawing.Point(8, 26)
        Me.QualifiedTextBox.Name = "QualifiedTextBox"
        Me.QualifiedTextBox.Size = New System.Drawing.Size(336, 20)
        Me.QualifiedTextBox.TabIndex = 47
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 13)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Fully Qualified Tag Name:"
        '
        'SelectBtn
        '
        Me.SelectBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SelectBtn.Location = New System.Drawing.Point(187, 567)
        Me.SelectBtn.Name = "SelectBtn"
        Me.SelectBtn.Size = New System.Drawing.Size(75, 23)
        Me.SelectBtn.TabIndex = 48
        Me.SelectBtn.Text = "Select"
        Me.SelectBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(269, 567)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 49
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(171, 213)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Or"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(171, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Or"
        '
        'SpecificTagSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 603)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.SelectBtn)
        Me.Controls.Add(Me.QualifiedTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AliasLV)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DataSourcePLCValueMonitor1)
        Me.Controls.Add(Me.lvDataSources)
        Me.Name = "SpecificTagSelector"
        Me.Text = "SpecificTagSelector"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataSourcePLCValueMonitor1 As DrameLix.DataSourcePLCValueMonitor
    Friend WithEvents lvDataSources As DrameLix.DoubleBufferedListView
    Friend WithEvents DataSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Active As System.Windows.Forms.ColumnHeader
    Friend WithEvents Connected As System.Windows.Forms.ColumnHeader
    Friend WithEvents AliasLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents QualifiedTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SelectBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
