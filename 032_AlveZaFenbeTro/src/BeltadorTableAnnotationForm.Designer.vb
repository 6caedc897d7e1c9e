<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorTableAnnotationForm
    Inherits MetroFramework.Forms.MetroForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BeltadorTableAnnotationForm))
        Me.FormLabel = New MetroFramework.Controls.MetroLabel()
        Me.SourceListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.RecordLabel = New MetroFramework.Controls.MetroLabel()
        Me.MetroButton1 = New MetroFramework.Controls.MetroButton()
        Me.PageLabel = New MetroFramework.Controls.MetroLabel()
        Me.PageDownButton = New MetroFramework.Controls.MetroButton()
        Me.PageNumberLabel = New MetroFramework.Controls.MetroLabel()
        Me.PageUpButton = New MetroFramework.Controls.MetroButton()
        Me.NoteTB = New System.Windows.Forms.TextBox()
        Me.UserTB = New System.Windows.Forms.TextBox()
        Me.UserLabel = New MetroFramework.Controls.MetroLabel()
        Me.NoticeLabel = New System.Windows.Forms.Label()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.SearchLabel = New MetroFramework.Controls.MetroLabel()
        Me.ClearSearchButton = New MetroFramework.Controls.MetroButton()
        Me.SearchButton = New MetroFramework.Controls.MetroButton()
        Me.SuspendLayout
        '
        'FormLabel
        '
        resources.ApplyResources(Me.FormLabel, "FormLabel")
        Me.FormLabel.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.FormLabel.Name = "FormLabel"
        Me.FormLabel.UseStyleColors = true
        '
        'SourceListView
        '
        resources.ApplyResources(Me.SourceListView, "SourceListView")
        Me.SourceListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.SourceListView.FullRowSelect = true
        Me.SourceListView.Name = "SourceListView"
        Me.SourceListView.UseCompatibleStateImageBehavior = false
        Me.SourceListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'RecordLabel
        '
        resources.ApplyResources(Me.RecordLabel, "RecordLabel")
        Me.RecordLabel.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.RecordLabel.Name = "RecordLabel"
        Me.RecordLabel.UseStyleColors = true
        '
        'MetroButton1
        '
        resources.ApplyResources(Me.MetroButton1, "MetroButton1")
        Me.MetroButton1.Name = "MetroButton1"
        Me.MetroButton1.UseSelectable = true
        '
        'PageLabel
        '
        resources.ApplyResources(Me.PageLabel, "PageLabel")
        Me.PageLabel.Name = "PageLabel"
        '
        'PageDownButton
        '
        resources.ApplyResources(Me.PageDownButton, "PageDownButton")
        Me.PageDownButton.Name = "PageDownButton"
        Me.PageDownButton.UseSelectable = true
        '
        'PageNumberLabel
        '
        resources.ApplyResources(Me.PageNumberLabel, "PageNumberLabel")
        Me.PageNumberLabel.Name = "PageNumberLabel"
        '
        'PageUpButton
        '
        resources.ApplyResources(Me.PageUpButton, "PageUpButton")
        Me.PageUpButton.Name = "PageUpButton"
        Me.PageUpButton.UseSelectable = true
        '
        'NoteTB
        '
        resources.ApplyResources(Me.NoteTB, "NoteTB")
        Me.NoteTB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoteTB.ForeColor = System.Drawing.SystemColors.GrayText
        Me.NoteTB.Name = "NoteTB"
        '
        'UserTB
        '
        resources.ApplyResources(Me.UserTB, "UserTB")
        Me.UserTB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserTB.ForeColor = System.Drawing.SystemColors.GrayText
        Me.UserTB.Name = "UserTB"
        '
        'UserLabel
        '
        resources.ApplyResources(Me.UserLabel, "UserLabel")
        Me.UserLabel.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.UserLabel.Name = "UserLabel"
        Me.UserLabel.UseStyleColors = true
        '
        'NoticeLabel
        '
        resources.ApplyResources(Me.NoticeLabel, "NoticeLabel")
        Me.NoticeLabel.Name = "NoticeLabel"
        '
        'SearchTextBox
        '
        resources.ApplyResources(Me.SearchTextBox, "SearchTextBox")
        Me.SearchTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SearchTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SearchTextBox.Name = "SearchTextBox"
        '
        'SearchLabel
        '
        resources.ApplyResources(Me.SearchLabel, "SearchLabel")
        Me.SearchLabel.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.UseStyleColors = true
        '
        'ClearSearchButton
        '
        resources.ApplyResources(Me.ClearSearchButton, "ClearSearchButton")
        Me.ClearSearchButton.Name = "ClearSearchButton"
        Me.ClearSearchButton.UseSelectable = true
        '
        'SearchButton
        '
        resources.ApplyResources(Me.SearchButton, "SearchButton")
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.UseSelectable = true
        '
        'BeltadorTableAnnotationForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.ClearSearchButton)
        Me.Controls.Add(Me.SearchTextBox)
        Me.Controls.Add(Me.SearchLabel)
        Me.Controls.Add(Me.NoticeLabel)
        Me.Controls.Add(Me.UserTB)
        Me.Controls.Add(Me.UserLabel)
        Me.Controls.Add(Me.NoteTB)
        Me.Controls.Add(Me.PageUpButton)
        Me.Controls.Add(Me.PageNumberLabel)
        Me.Controls.Add(Me.PageDownButton)
        Me.Controls.Add(Me.PageLabel)
        Me.Controls.Add(Me.MetroButton1)
        Me.Controls.Add(Me.RecordLabel)
        Me.Controls.Add(Me.SourceListView)
        Me.Controls.Add(Me.FormLabel)
        Me.DisplayHeader = false
        Me.Name = "BeltadorTableAnnotationForm"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents FormLabel As MetroFramework.Controls.MetroLabel
    Friend WithEvents SourceListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents RecordLabel As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroButton1 As MetroFramework.Controls.MetroButton
    Friend WithEvents PageLabel As MetroFramework.Controls.MetroLabel
    Friend WithEvents PageDownButton As MetroFramework.Controls.MetroButton
    Friend WithEvents PageNumberLabel As MetroFramework.Controls.MetroLabel
    Friend WithEvents PageUpButton As MetroFramework.Controls.MetroButton
    Friend WithEvents NoteTB As TextBox
    Friend WithEvents UserTB As TextBox
    Friend WithEvents UserLabel As MetroFramework.Controls.MetroLabel
    Friend WithEvents NoticeLabel As Label
    Friend WithEvents SearchTextBox As TextBox
    Friend WithEvents SearchLabel As MetroFramework.Controls.MetroLabel
    Friend WithEvents ClearSearchButton As MetroFramework.Controls.MetroButton
    Friend WithEvents SearchButton As MetroFramework.Controls.MetroButton
End Class
