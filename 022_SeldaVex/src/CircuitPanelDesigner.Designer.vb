<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CircuitPanelDesigner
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
        Me.circuitListView = New System.Windows.Forms.ListView()
        Me.circuitListViewColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.circuitListViewTagColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.runningBackgroundColorBrowse = New System.Windows.Forms.Button()
        Me.runningForegroundColorBrowse = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.runningDisplayText = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.runningBackgroundColor = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.runningForegroundColor = New System.Windows.Forms.TextBox()
        Me.runningPreview = New System.Windows.Forms.Label()
        Me.errorBackgroundColorBrowse = New System.Windows.Forms.Button()
        Me.errorForegroundColorBrowse = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.errorDisplayText = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.errorBackgroundColor = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.errorForegroundColor = New System.Windows.Forms.TextBox()
        Me.errorPreview = New System.Windows.Forms.Label()
        Me.idleBackgroundColorBrowse = New System.Windows.Forms.Button()
        Me.idleForegroundColorBrowse = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.idleDisplayText = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.idleBackgroundColor = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.idleForegroundColor = New System.Windows.Forms.TextBox()
        Me.idlePreview = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.createAllPanels = New System.Windows.Forms.Button()
        Me.createPanel = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.circuitName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.circuitTag = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'circuitListView
        '
        Me.circuitListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.circuitListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.circuitListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.circuitListViewColumn, Me.circuitListViewTagColumn})
        Me.circuitListView.FullRowSelect = True
        Me.circuitListView.HideSelection = False
        Me.circuitListView.Location = New System.Drawing.Point(1, 1)
        Me.circuitListView.MultiSelect = False
        Me.circuitListView.Name = "circuitListView"
        Me.circuitListView.Size = New System.Drawing.Size(292, 753)
        Me.circuitListView.TabIndex = 0
        Me.circuitListView.UseCompatibleStateImageBehavior = False
        Me.circuitListView.View = System.Windows.Forms.View.Details
        '
        'circuitListViewColumn
        '
        Me.circuitListViewColumn.Text = "Circuit"
        Me.circuitListViewColumn.Width = 87
        '
        'circuitListViewTagColumn
        '
        Me.circuitListViewTagColumn.Text = "Tag"
        Me.circuitListViewTagColumn.Width = 202
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.runningBackgroundColorBrowse)
        Me.GroupBox1.Controls.Add(Me.runningForegroundColorBrowse)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.runningDisplayText)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.runningBackgroundColor)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.runningForegroundColor)
        Me.GroupBox1.Controls.Add(Me.runningPreview)
        Me.GroupBox1.Controls.Add(Me.errorBackgroundColorBrowse)
        Me.GroupBox1.Controls.Add(Me.errorForegroundColorBrowse)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.errorDisplayText)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.errorBackgroundColor)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.errorForegroundColor)
        Me.GroupBox1.Controls.Add(Me.errorPreview)
        Me.GroupBox1.Controls.Add(Me.idleBackgroundColorBrowse)
        Me.GroupBox1.Controls.Add(Me.idleForegroundColorBrowse)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.idleDisplayText)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.idleBackgroundColor)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.idleForegroundColor)
        Me.GroupBox1.Controls.Add(Me.idlePreview)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 119)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(238, 588)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "State Properties"
        '
        'runningBackgroundColorBrowse
        '
        Me.runningBackgroundColorBrowse.Location = New System.Drawing.Point(140, 492)
        Me.runningBackgroundColorBrowse.Name = "runningBackgroundColorBrowse"
        Me.runningBackgroundColorBrowse.Size = New System.Drawing.Size(46, 20)
        Me.runningBackgroundColorBrowse.TabIndex = 28
        Me.runningBackgroundColorBrowse.Text = "..."
        Me.runningBackgroundColorBrowse.UseVisualStyleBackColor = True
        '
        'runningForegroundColorBrowse
        '
        Me.runningForegroundColorBrowse.Location = New System.Drawing.Point(140, 454)
        Me.runningForegroundColorBrowse.Name = "runningForegroundColorBrowse"
        Me.runningForegroundColorBrowse.Size = New System.Drawing.Size(46, 20)
        Me.runningForegroundColorBrowse.TabIndex = 27
        Me.runningForegroundColorBrowse.Text = "..."
        Me.runningForegroundColorBrowse.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 516)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Display Text"
        '
        'runningDisplayText
        '
        Me.runningDisplayText.Location = New System.Drawing.Point(11, 531)
        Me.runningDisplayText.Name = "runningDisplayText"
        Me.runningDisplayText.Size = New System.Drawing.Size(175, 20)
        Me.runningDisplayText.TabIndex = 25
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 477)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Background Color"
        '
        'runningBackgroundColor
        '
        Me.runningBackgroundColor.Location = New System.Drawing.Point(11, 492)
        Me.runningBackgroundColor.Name = "runningBackgroundColor"
        Me.runningBackgroundColor.Size = New System.Drawing.Size(123, 20)
        Me.runningBackgroundColor.TabIndex = 23
        Me.runningBackgroundColor.Text = "#FFFFFF"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 438)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 13)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Foreground Color"
        '
        'runningForegroundColor
        '
        Me.runningForegroundColor.Location = New System.Drawing.Point(11, 453)
        Me.runningForegroundColor.Name = "runningForegroundColor"
        Me.runningForegroundColor.Size = New System.Drawing.Size(123, 20)
        Me.runningForegroundColor.TabIndex = 21
        Me.runningForegroundColor.Text = "#FFFFFF"
        '
        'runningPreview
        '
        Me.runningPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.runningPreview.Location = New System.Drawing.Point(6, 397)
        Me.runningPreview.Name = "runningPreview"
        Me.runningPreview.Size = New System.Drawing.Size(142, 41)
        Me.runningPreview.TabIndex = 20
        Me.runningPreview.Text = "Running"
        Me.runningPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'errorBackgroundColorBrowse
        '
        Me.errorBackgroundColorBrowse.Location = New System.Drawing.Point(140, 309)
        Me.errorBackgroundColorBrowse.Name = "errorBackgroundColorBrowse"
        Me.errorBackgroundColorBrowse.Size = New System.Drawing.Size(46, 20)
        Me.errorBackgroundColorBrowse.TabIndex = 19
        Me.errorBackgroundColorBrowse.Text = "..."
        Me.errorBackgroundColorBrowse.UseVisualStyleBackColor = True
        '
        'errorForegroundColorBrowse
        '
        Me.errorForegroundColorBrowse.Location = New System.Drawing.Point(140, 270)
        Me.errorForegroundColorBrowse.Name = "errorForegroundColorBrowse"
        Me.errorForegroundColorBrowse.Size = New System.Drawing.Size(46, 20)
        Me.errorForegroundColorBrowse.TabIndex = 18
        Me.errorForegroundColorBrowse.Text = "..."
        Me.errorForegroundColorBrowse.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 333)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Display Text"
        '
        'errorDisplayText
        '
        Me.errorDisplayText.Location = New System.Drawing.Point(11, 348)
        Me.errorDisplayText.Name = "errorDisplayText"
        Me.errorDisplayText.Size = New System.Drawing.Size(175, 20)
        Me.errorDisplayText.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 294)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Background Color"
        '
        'errorBackgroundColor
        '
        Me.errorBackgroundColor.Location = New System.Drawing.Point(11, 309)
        Me.errorBackgroundColor.Name = "errorBackgroundColor"
        Me.errorBackgroundColor.Size = New System.Drawing.Size(123, 20)
        Me.errorBackgroundColor.TabIndex = 14
        Me.errorBackgroundColor.Text = "#FFFFFF"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 255)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Foreground Color"
        '
        'errorForegroundColor
        '
        Me.errorForegroundColor.Location = New System.Drawing.Point(11, 270)
        Me.errorForegroundColor.Name = "errorForegroundColor"
        Me.errorForegroundColor.Size = New System.Drawing.Size(123, 20)
        Me.errorForegroundColor.TabIndex = 12
        Me.errorForegroundColor.Text = "#FFFFFF"
        '
        'errorPreview
        '
        Me.errorPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.errorPreview.Location = New System.Drawing.Point(6, 214)
        Me.errorPreview.Name = "errorPreview"
        Me.errorPreview.Size = New System.Drawing.Size(142, 41)
        Me.errorPreview.TabIndex = 11
        Me.errorPreview.Text = "Error"
        Me.errorPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'idleBackgroundColorBrowse
        '
        Me.idleBackgroundColorBrowse.Location = New System.Drawing.Point(140, 135)
        Me.idleBackgroundColorBrowse.Name = "idleBackgroundColorBrowse"
        Me.idleBackgroundColorBrowse.Size = New System.Drawing.Size(46, 20)
        Me.idleBackgroundColorBrowse.TabIndex = 10
        Me.idleBackgroundColorBrowse.Text = "..."
        Me.idleBackgroundColorBrowse.UseVisualStyleBackColor = True
        '
        'idleForegroundColorBrowse
        '
        Me.idleForegroundColorBrowse.Location = New System.Drawing.Point(140, 96)
        Me.idleForegroundColorBrowse.Name = "idleForegroundColorBrowse"
        Me.idleForegroundColorBrowse.Size = New System.Drawing.Size(46, 21)
        Me.idleForegroundColorBrowse.TabIndex = 9
        Me.idleForegroundColorBrowse.Text = "..."
        Me.idleForegroundColorBrowse.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 159)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Display Text"
        '
        'idleDisplayText
        '
        Me.idleDisplayText.Location = New System.Drawing.Point(11, 174)
        Me.idleDisplayText.Name = "idleDisplayText"
        Me.idleDisplayText.Size = New System.Drawing.Size(175, 20)
        Me.idleDisplayText.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Background Color"
        '
        'idleBackgroundColor
        '
        Me.idleBackgroundColor.Location = New System.Drawing.Point(11, 135)
        Me.idleBackgroundColor.Name = "idleBackgroundColor"
        Me.idleBackgroundColor.Size = New System.Drawing.Size(123, 20)
        Me.idleBackgroundColor.TabIndex = 5
        Me.idleBackgroundColor.Text = "#FFFFFF"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Foreground Color"
        '
        'idleForegroundColor
        '
        Me.idleForegroundColor.Location = New System.Drawing.Point(11, 96)
        Me.idleForegroundColor.Name = "idleForegroundColor"
        Me.idleForegroundColor.Size = New System.Drawing.Size(123, 20)
        Me.idleForegroundColor.TabIndex = 3
        Me.idleForegroundColor.Text = "#FFFFFF"
        '
        'idlePreview
        '
        Me.idlePreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.idlePreview.Location = New System.Drawing.Point(6, 40)
        Me.idlePreview.Name = "idlePreview"
        Me.idlePreview.Size = New System.Drawing.Size(142, 41)
        Me.idlePreview.TabIndex = 0
        Me.idlePreview.Text = "Idle"
        Me.idlePreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.createAllPanels)
        Me.Panel1.Controls.Add(Me.createPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 712)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(238, 42)
        Me.Panel1.TabIndex = 0
        '
        'createAllPanels
        '
        Me.createAllPanels.Location = New System.Drawing.Point(117, 5)
        Me.createAllPanels.Name = "createAllPanels"
        Me.createAllPanels.Size = New System.Drawing.Size(121, 32)
        Me.createAllPanels.TabIndex = 1
        Me.createAllPanels.Text = "Create All Panels"
        Me.createAllPanels.UseVisualStyleBackColor = True
        '
        'createPanel
        '
        Me.createPanel.Location = New System.Drawing.Point(5, 5)
        Me.createPanel.Name = "createPanel"
        Me.createPanel.Size = New System.Drawing.Size(109, 32)
        Me.createPanel.TabIndex = 0
        Me.createPanel.Text = "Create Panel"
        Me.createPanel.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(299, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(238, 754)
        Me.Panel2.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(238, 713)
        Me.Panel3.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.circuitTag)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.circuitName)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(238, 119)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Circuit Properties"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Circuit Name"
        '
        'circuitName
        '
        Me.circuitName.Location = New System.Drawing.Point(9, 41)
        Me.circuitName.Name = "circuitName"
        Me.circuitName.Size = New System.Drawing.Size(175, 20)
        Me.circuitName.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Circuit Tag"
        '
        'circuitTag
        '
        Me.circuitTag.Location = New System.Drawing.Point(11, 79)
        Me.circuitTag.Name = "circuitTag"
        Me.circuitTag.Size = New System.Drawing.Size(175, 20)
        Me.circuitTag.TabIndex = 11
        '
        'CircuitPanelDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 754)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.circuitListView)
        Me.Name = "CircuitPanelDesigner"
        Me.Text = "CircuitPanelDesigner"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents circuitListView As ListView
    Friend WithEvents circuitListViewColumn As ColumnHeader
    Friend WithEvents circuitListViewTagColumn As ColumnHeader
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents idlePreview As Label
    Friend WithEvents createAllPanels As Button
    Friend WithEvents createPanel As Button
    Friend WithEvents runningBackgroundColorBrowse As Button
    Friend WithEvents runningForegroundColorBrowse As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents runningDisplayText As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents runningBackgroundColor As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents runningForegroundColor As TextBox
    Friend WithEvents runningPreview As Label
    Friend WithEvents errorBackgroundColorBrowse As Button
    Friend WithEvents errorForegroundColorBrowse As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents errorDisplayText As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents errorBackgroundColor As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents errorForegroundColor As TextBox
    Friend WithEvents errorPreview As Label
    Friend WithEvents idleBackgroundColorBrowse As Button
    Friend WithEvents idleForegroundColorBrowse As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents idleDisplayText As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents idleBackgroundColor As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents idleForegroundColor As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents circuitTag As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents circuitName As TextBox
End Class
