<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchForm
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
        Me.cboField = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlTextSearch = New System.Windows.Forms.Panel()
        Me.cmdAddText = New System.Windows.Forms.Button()
        Me.radEndsWith = New System.Windows.Forms.RadioButton()
        Me.radContains = New System.Windows.Forms.RadioButton()
        Me.radStartsWith = New System.Windows.Forms.RadioButton()
        Me.radEquals = New System.Windows.Forms.RadioButton()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvTable = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pnlNumericSearch = New System.Windows.Forms.Panel()
        Me.cmdAddNumber = New System.Windows.Forms.Button()
        Me.lblAND = New System.Windows.Forms.Label()
        Me.txtNumber2 = New System.Windows.Forms.TextBox()
        Me.cboNumericOperand = New System.Windows.Forms.ComboBox()
        Me.txtNumber = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlDateSearch = New System.Windows.Forms.Panel()
        Me.cmdAddDate = New System.Windows.Forms.Button()
        Me.dtStop = New System.Windows.Forms.DateTimePicker()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.lblDateAnd = New System.Windows.Forms.Label()
        Me.cboDateOperand = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlTextSearch.SuspendLayout()
        Me.pnlNumericSearch.SuspendLayout()
        Me.pnlDateSearch.SuspendLayout()
        Me.mnuPopUp.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboField
        '
        Me.cboField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboField.FormattingEnabled = True
        Me.cboField.Items.AddRange(New Object() {"No Schema", "Infer Schema", "Load In-Line Schema", "Load as Schema Only"})
        Me.cboField.Location = New System.Drawing.Point(12, 25)
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(412, 21)
        Me.cboField.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Field"
        '
        'pnlTextSearch
        '
        Me.pnlTextSearch.Controls.Add(Me.cmdAddText)
        Me.pnlTextSearch.Controls.Add(Me.radEndsWith)
        Me.pnlTextSearch.Controls.Add(Me.radContains)
        Me.pnlTextSearch.Controls.Add(Me.radStartsWith)
        Me.pnlTextSearch.Controls.Add(Me.radEquals)
        Me.pnlTextSearch.Controls.Add(Me.txtSearch)
        Me.pnlTextSearch.Controls.Add(Me.Label2)
        Me.pnlTextSearch.Location = New System.Drawing.Point(15, 56)
        Me.pnlTextSearch.Name = "pnlTextSearch"
        Me.pnlTextSearch.Size = New System.Drawing.Size(409, 106)
        Me.pnlTextSearch.TabIndex = 21
        Me.pnlTextSearch.Visible = False
        '
        'cmdAddText
        '
        Me.cmdAddText.Location = New System.Drawing.Point(270, 70)
        Me.cmdAddText.Name = "cmdAddText"
        Me.cmdAddText.Size = New System.Drawing.Size(114, 23)
        Me.cmdAddText.TabIndex = 6
        Me.cmdAddText.Text = "Add to Criteria"
        Me.cmdAddText.UseVisualStyleBackColor = True
        '
        'radEndsWith
        '
        Me.radEndsWith.AutoSize = True
        Me.radEndsWith.Location = New System.Drawing.Point(309, 47)
        Me.radEndsWith.Name = "radEndsWith"
        Me.radEndsWith.Size = New System.Drawing.Size(74, 17)
        Me.radEndsWith.TabIndex = 5
        Me.radEndsWith.Text = "Ends With"
        Me.radEndsWith.UseVisualStyleBackColor = True
        '
        'radContains
        '
        Me.radContains.AutoSize = True
        Me.radContains.Location = New System.Drawing.Point(98, 47)
        Me.radContains.Name = "radContains"
        Me.radContains.Size = New System.Drawing.Size(66, 17)
        Me.radContains.TabIndex = 4
        Me.radContains.Text = "Contains"
        Me.radContains.UseVisualStyleBackColor = True
        '
        'radStartsWith
        '
        Me.radStartsWith.AutoSize = True
        Me.radStartsWith.Location = New System.Drawing.Point(198, 47)
        Me.radStartsWith.Name = "radStartsWith"
        Me.radStartsWith.Size = New System.Drawing.Size(77, 17)
        Me.radStartsWith.TabIndex = 3
        Me.radStartsWith.Text = "Starts With"
        Me.radStartsWith.UseVisualStyleBackColor = True
        '
        'radEquals
        '
        Me.radEquals.AutoSize = True
        Me.radEquals.Checked = True
        Me.radEquals.Location = New System.Drawing.Point(7, 47)
        Me.radEquals.Name = "radEquals"
        Me.radEquals.Size = New System.Drawing.Size(57, 17)
        Me.radEquals.TabIndex = 2
        Me.radEquals.TabStop = True
        Me.radEquals.Text = "Equals"
        Me.radEquals.UseVisualStyleBackColor = True
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(7, 21)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(378, 20)
        Me.txtSearch.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Search Text"
        '
        'lvTable
        '
        Me.lvTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvTable.HideSelection = False
        Me.lvTable.Location = New System.Drawing.Point(430, 13)
        Me.lvTable.Name = "lvTable"
        Me.lvTable.Size = New System.Drawing.Size(366, 149)
        Me.lvTable.TabIndex = 22
        Me.lvTable.UseCompatibleStateImageBehavior = False
        Me.lvTable.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Search Criteria"
        Me.ColumnHeader2.Width = 346
        '
        'pnlNumericSearch
        '
        Me.pnlNumericSearch.Controls.Add(Me.cmdAddNumber)
        Me.pnlNumericSearch.Controls.Add(Me.lblAND)
        Me.pnlNumericSearch.Controls.Add(Me.txtNumber2)
        Me.pnlNumericSearch.Controls.Add(Me.cboNumericOperand)
        Me.pnlNumericSearch.Controls.Add(Me.txtNumber)
        Me.pnlNumericSearch.Controls.Add(Me.Label3)
        Me.pnlNumericSearch.Location = New System.Drawing.Point(15, 204)
        Me.pnlNumericSearch.Name = "pnlNumericSearch"
        Me.pnlNumericSearch.Size = New System.Drawing.Size(409, 106)
        Me.pnlNumericSearch.TabIndex = 23
        Me.pnlNumericSearch.Visible = False
        '
        'cmdAddNumber
        '
        Me.cmdAddNumber.Location = New System.Drawing.Point(270, 70)
        Me.cmdAddNumber.Name = "cmdAddNumber"
        Me.cmdAddNumber.Size = New System.Drawing.Size(114, 23)
        Me.cmdAddNumber.TabIndex = 46
        Me.cmdAddNumber.Text = "Add to Criteria"
        Me.cmdAddNumber.UseVisualStyleBackColor = True
        '
        'lblAND
        '
        Me.lblAND.AutoSize = True
        Me.lblAND.Location = New System.Drawing.Point(231, 24)
        Me.lblAND.Name = "lblAND"
        Me.lblAND.Size = New System.Drawing.Size(30, 13)
        Me.lblAND.TabIndex = 45
        Me.lblAND.Text = "AND"
        Me.lblAND.Visible = False
        '
        'txtNumber2
        '
        Me.txtNumber2.Location = New System.Drawing.Point(267, 20)
        Me.txtNumber2.Name = "txtNumber2"
        Me.txtNumber2.Size = New System.Drawing.Size(118, 20)
        Me.txtNumber2.TabIndex = 44
        Me.txtNumber2.Visible = False
        '
        'cboNumericOperand
        '
        Me.cboNumericOperand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumericOperand.FormattingEnabled = True
        Me.cboNumericOperand.Items.AddRange(New Object() {"=", ">", "<", "<>", "BETWEEN"})
        Me.cboNumericOperand.Location = New System.Drawing.Point(3, 20)
        Me.cboNumericOperand.Name = "cboNumericOperand"
        Me.cboNumericOperand.Size = New System.Drawing.Size(118, 21)
        Me.cboNumericOperand.TabIndex = 43
        '
        'txtNumber
        '
        Me.txtNumber.Location = New System.Drawing.Point(127, 20)
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.Size = New System.Drawing.Size(99, 20)
        Me.txtNumber.TabIndex = 42
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Numeric Compare"
        '
        'pnlDateSearch
        '
        Me.pnlDateSearch.Controls.Add(Me.cmdAddDate)
        Me.pnlDateSearch.Controls.Add(Me.dtStop)
        Me.pnlDateSearch.Controls.Add(Me.dtStart)
        Me.pnlDateSearch.Controls.Add(Me.lblDateAnd)
        Me.pnlDateSearch.Controls.Add(Me.cboDateOperand)
        Me.pnlDateSearch.Controls.Add(Me.Label4)
        Me.pnlDateSearch.Location = New System.Drawing.Point(15, 357)
        Me.pnlDateSearch.Name = "pnlDateSearch"
        Me.pnlDateSearch.Size = New System.Drawing.Size(409, 106)
        Me.pnlDateSearch.TabIndex = 24
        Me.pnlDateSearch.Visible = False
        '
        'cmdAddDate
        '
        Me.cmdAddDate.Location = New System.Drawing.Point(270, 70)
        Me.cmdAddDate.Name = "cmdAddDate"
        Me.cmdAddDate.Size = New System.Drawing.Size(114, 23)
        Me.cmdAddDate.TabIndex = 54
        Me.cmdAddDate.Text = "Add to Criteria"
        Me.cmdAddDate.UseVisualStyleBackColor = True
        '
        'dtStop
        '
        Me.dtStop.CustomFormat = "ddddd, MMMM dd, yyyy hh:mm:ss tt"
        Me.dtStop.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStop.Location = New System.Drawing.Point(127, 47)
        Me.dtStop.Name = "dtStop"
        Me.dtStop.Size = New System.Drawing.Size(279, 20)
        Me.dtStop.TabIndex = 53
        Me.dtStop.Visible = False
        '
        'dtStart
        '
        Me.dtStart.CustomFormat = "ddddd, MMMM dd, yyyy hh:mm:ss tt"
        Me.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStart.Location = New System.Drawing.Point(127, 21)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Size = New System.Drawing.Size(279, 20)
        Me.dtStart.TabIndex = 52
        '
        'lblDateAnd
        '
        Me.lblDateAnd.AutoSize = True
        Me.lblDateAnd.Location = New System.Drawing.Point(91, 51)
        Me.lblDateAnd.Name = "lblDateAnd"
        Me.lblDateAnd.Size = New System.Drawing.Size(30, 13)
        Me.lblDateAnd.TabIndex = 51
        Me.lblDateAnd.Text = "AND"
        Me.lblDateAnd.Visible = False
        '
        'cboDateOperand
        '
        Me.cboDateOperand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateOperand.FormattingEnabled = True
        Me.cboDateOperand.Items.AddRange(New Object() {"=", ">", "<", "<>", "BETWEEN"})
        Me.cboDateOperand.Location = New System.Drawing.Point(3, 20)
        Me.cboDateOperand.Name = "cboDateOperand"
        Me.cboDateOperand.Size = New System.Drawing.Size(118, 21)
        Me.cboDateOperand.TabIndex = 44
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Date Range"
        '
        'cmdSearch
        '
        Me.cmdSearch.Location = New System.Drawing.Point(699, 169)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(96, 23)
        Me.cmdSearch.TabIndex = 25
        Me.cmdSearch.Text = "Accept Criteria"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'mnuPopUp
        '
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDelete})
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(153, 48)
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(152, 22)
        Me.mnuDelete.Text = "Delete"
        '
        'SearchForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1272, 774)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.pnlDateSearch)
        Me.Controls.Add(Me.pnlNumericSearch)
        Me.Controls.Add(Me.lvTable)
        Me.Controls.Add(Me.pnlTextSearch)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SearchForm"
        Me.Text = "SearchForm"
        Me.pnlTextSearch.ResumeLayout(False)
        Me.pnlTextSearch.PerformLayout()
        Me.pnlNumericSearch.ResumeLayout(False)
        Me.pnlNumericSearch.PerformLayout()
        Me.pnlDateSearch.ResumeLayout(False)
        Me.pnlDateSearch.PerformLayout()
        Me.mnuPopUp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlTextSearch As System.Windows.Forms.Panel
    Friend WithEvents cmdAddText As System.Windows.Forms.Button
    Friend WithEvents radEndsWith As System.Windows.Forms.RadioButton
    Friend WithEvents radContains As System.Windows.Forms.RadioButton
    Friend WithEvents radStartsWith As System.Windows.Forms.RadioButton
    Friend WithEvents radEquals As System.Windows.Forms.RadioButton
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvTable As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlNumericSearch As System.Windows.Forms.Panel
    Friend WithEvents cmdAddNumber As System.Windows.Forms.Button
    Friend WithEvents lblAND As System.Windows.Forms.Label
    Friend WithEvents txtNumber2 As System.Windows.Forms.TextBox
    Friend WithEvents cboNumericOperand As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlDateSearch As System.Windows.Forms.Panel
    Friend WithEvents cboDateOperand As System.Windows.Forms.ComboBox
    Friend WithEvents dtStop As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateAnd As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdAddDate As System.Windows.Forms.Button
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem

End Class
