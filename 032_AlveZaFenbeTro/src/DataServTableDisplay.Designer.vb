<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataServTableDisplay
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
        Me.lvData = New System.Windows.Forms.ListView()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.lblDisplayPos = New System.Windows.Forms.Label()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.mnuListPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuListNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboSortField = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboSortDirection = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkShowParameters = New System.Windows.Forms.CheckBox()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDirectSQL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFromDSE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCriteria = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowCriteria = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowParameters = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSaveChanges = New System.Windows.Forms.Button()
        Me.cmdBackToEdit = New System.Windows.Forms.Button()
        Me.sivData = New AlveZa.FenbeTro.FenbeTroControls.Serv_I_View()
        Me.mnuListPopup.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvData
        '
        Me.lvData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvData.FullRowSelect = True
        Me.lvData.Location = New System.Drawing.Point(12, 69)
        Me.lvData.Name = "lvData"
        Me.lvData.Size = New System.Drawing.Size(613, 460)
        Me.lvData.TabIndex = 5
        Me.lvData.UseCompatibleStateImageBehavior = False
        Me.lvData.View = System.Windows.Forms.View.Details
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.Location = New System.Drawing.Point(231, 535)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(55, 23)
        Me.cmdNext.TabIndex = 6
        Me.cmdNext.Text = "-->"
        Me.cmdNext.UseVisualStyleBackColor = True
        Me.cmdNext.Visible = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPrevious.Location = New System.Drawing.Point(12, 535)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(55, 23)
        Me.cmdPrevious.TabIndex = 7
        Me.cmdPrevious.Text = "<--"
        Me.cmdPrevious.UseVisualStyleBackColor = True
        Me.cmdPrevious.Visible = False
        '
        'lblDisplayPos
        '
        Me.lblDisplayPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDisplayPos.Location = New System.Drawing.Point(73, 535)
        Me.lblDisplayPos.Name = "lblDisplayPos"
        Me.lblDisplayPos.Size = New System.Drawing.Size(152, 23)
        Me.lblDisplayPos.TabIndex = 8
        Me.lblDisplayPos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDisplayPos.Visible = False
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(507, 42)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(116, 23)
        Me.cmdLoad.TabIndex = 10
        Me.cmdLoad.Text = "Load Data"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'mnuListPopup
        '
        Me.mnuListPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuListNew, Me.mnuListEdit, Me.mnuListDelete})
        Me.mnuListPopup.Name = "mnuListPopup"
        Me.mnuListPopup.Size = New System.Drawing.Size(108, 70)
        '
        'mnuListNew
        '
        Me.mnuListNew.Name = "mnuListNew"
        Me.mnuListNew.Size = New System.Drawing.Size(107, 22)
        Me.mnuListNew.Text = "New"
        '
        'mnuListEdit
        '
        Me.mnuListEdit.Name = "mnuListEdit"
        Me.mnuListEdit.Size = New System.Drawing.Size(107, 22)
        Me.mnuListEdit.Text = "Edit"
        '
        'mnuListDelete
        '
        Me.mnuListDelete.Name = "mnuListDelete"
        Me.mnuListDelete.Size = New System.Drawing.Size(107, 22)
        Me.mnuListDelete.Text = "Delete"
        '
        'cboSortField
        '
        Me.cboSortField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortField.FormattingEnabled = True
        Me.cboSortField.Location = New System.Drawing.Point(12, 42)
        Me.cboSortField.Name = "cboSortField"
        Me.cboSortField.Size = New System.Drawing.Size(301, 21)
        Me.cboSortField.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Sort Field"
        '
        'cboSortDirection
        '
        Me.cboSortDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortDirection.FormattingEnabled = True
        Me.cboSortDirection.Items.AddRange(New Object() {"ASC", "DESC"})
        Me.cboSortDirection.Location = New System.Drawing.Point(322, 42)
        Me.cboSortDirection.Name = "cboSortDirection"
        Me.cboSortDirection.Size = New System.Drawing.Size(83, 21)
        Me.cboSortDirection.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(319, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Sort Direction"
        '
        'chkShowParameters
        '
        Me.chkShowParameters.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowParameters.AutoSize = True
        Me.chkShowParameters.Location = New System.Drawing.Point(95, 502)
        Me.chkShowParameters.Name = "chkShowParameters"
        Me.chkShowParameters.Size = New System.Drawing.Size(148, 17)
        Me.chkShowParameters.TabIndex = 24
        Me.chkShowParameters.Text = "Show Lookup Parameters"
        Me.chkShowParameters.UseVisualStyleBackColor = True
        '
        'mnuMain
        '
        Me.mnuMain.AllowMerge = False
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuView, Me.mnuOptions})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(635, 24)
        Me.mnuMain.TabIndex = 5
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewEdit, Me.mnuViewList})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "View"
        '
        'mnuViewEdit
        '
        Me.mnuViewEdit.Name = "mnuViewEdit"
        Me.mnuViewEdit.Size = New System.Drawing.Size(94, 22)
        Me.mnuViewEdit.Text = "Edit"
        '
        'mnuViewList
        '
        Me.mnuViewList.Checked = True
        Me.mnuViewList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewList.Name = "mnuViewList"
        Me.mnuViewList.Size = New System.Drawing.Size(94, 22)
        Me.mnuViewList.Text = "List"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DataSourceToolStripMenuItem, Me.mnuPageData, Me.mnuCriteria, Me.mnuShowCriteria, Me.mnuShowParameters})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(61, 20)
        Me.mnuOptions.Text = "Options"
        '
        'DataSourceToolStripMenuItem
        '
        Me.DataSourceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDirectSQL, Me.mnuFromDSE})
        Me.DataSourceToolStripMenuItem.Name = "DataSourceToolStripMenuItem"
        Me.DataSourceToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.DataSourceToolStripMenuItem.Text = "Data Source"
        '
        'mnuDirectSQL
        '
        Me.mnuDirectSQL.Name = "mnuDirectSQL"
        Me.mnuDirectSQL.Size = New System.Drawing.Size(190, 22)
        Me.mnuDirectSQL.Text = "Direct SQL"
        '
        'mnuFromDSE
        '
        Me.mnuFromDSE.Checked = True
        Me.mnuFromDSE.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuFromDSE.Name = "mnuFromDSE"
        Me.mnuFromDSE.Size = New System.Drawing.Size(190, 22)
        Me.mnuFromDSE.Text = "From DataServ Engine"
        '
        'mnuPageData
        '
        Me.mnuPageData.Name = "mnuPageData"
        Me.mnuPageData.Size = New System.Drawing.Size(208, 22)
        Me.mnuPageData.Text = "Page Data"
        '
        'mnuCriteria
        '
        Me.mnuCriteria.Name = "mnuCriteria"
        Me.mnuCriteria.Size = New System.Drawing.Size(208, 22)
        Me.mnuCriteria.Text = "Use Criteria in Search"
        '
        'mnuShowCriteria
        '
        Me.mnuShowCriteria.Name = "mnuShowCriteria"
        Me.mnuShowCriteria.Size = New System.Drawing.Size(208, 22)
        Me.mnuShowCriteria.Text = "Change Criteria"
        '
        'mnuShowParameters
        '
        Me.mnuShowParameters.Name = "mnuShowParameters"
        Me.mnuShowParameters.Size = New System.Drawing.Size(208, 22)
        Me.mnuShowParameters.Text = "Show Lookup Parameters"
        Me.mnuShowParameters.Visible = False
        '
        'cmdSaveChanges
        '
        Me.cmdSaveChanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveChanges.Location = New System.Drawing.Point(507, 535)
        Me.cmdSaveChanges.Name = "cmdSaveChanges"
        Me.cmdSaveChanges.Size = New System.Drawing.Size(116, 23)
        Me.cmdSaveChanges.TabIndex = 23
        Me.cmdSaveChanges.Text = "Save Data"
        Me.cmdSaveChanges.UseVisualStyleBackColor = True
        Me.cmdSaveChanges.Visible = False
        '
        'cmdBackToEdit
        '
        Me.cmdBackToEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBackToEdit.Location = New System.Drawing.Point(385, 535)
        Me.cmdBackToEdit.Name = "cmdBackToEdit"
        Me.cmdBackToEdit.Size = New System.Drawing.Size(116, 23)
        Me.cmdBackToEdit.TabIndex = 24
        Me.cmdBackToEdit.Text = "Back to List View"
        Me.cmdBackToEdit.UseVisualStyleBackColor = True
        Me.cmdBackToEdit.Visible = False
        '
        'sivData
        '
        Me.sivData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sivData.Location = New System.Drawing.Point(12, 69)
        Me.sivData.Name = "sivData"
        Me.sivData.Size = New System.Drawing.Size(613, 460)
        Me.sivData.TabIndex = 22
        '
        'DataServTableDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 570)
        Me.Controls.Add(Me.cmdBackToEdit)
        Me.Controls.Add(Me.cmdSaveChanges)
        Me.Controls.Add(Me.cboSortDirection)
        Me.Controls.Add(Me.cboSortField)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.lblDisplayPos)
        Me.Controls.Add(Me.cmdPrevious)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.lvData)
        Me.Controls.Add(Me.sivData)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "DataServTableDisplay"
        Me.Text = "DataServTableDisplay"
        Me.mnuListPopup.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sivData As FenbeTroControls.Serv_I_View
    Friend WithEvents lvData As System.Windows.Forms.ListView
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents lblDisplayPos As System.Windows.Forms.Label
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents mnuListPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuListEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboSortField As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboSortDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkShowParameters As System.Windows.Forms.CheckBox
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDirectSQL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFromDSE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPageData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCriteria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowParameters As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowCriteria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSaveChanges As System.Windows.Forms.Button
    Friend WithEvents cmdBackToEdit As System.Windows.Forms.Button
End Class
