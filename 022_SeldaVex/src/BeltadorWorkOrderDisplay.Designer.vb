<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorWorkOrderDisplay
    Inherits BeltadorLabel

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
        components = New System.ComponentModel.Container()
        WorkOrderWebView = New Microsoft.Web.WebView2.WinForms.WebView2()
        TableLayoutPanel1 = New TableLayoutPanel()
        NavForwardBtn = New Button()
        ExpandBtn = New Button()
        NavBackBtn = New Button()
        DisabledPanel = New Panel()
        DisabledLabel = New AntiAliasedLabel(components)
        DisplayPanel.SuspendLayout()
        CType(WorkOrderWebView, ComponentModel.ISupportInitialize).BeginInit()
        TableLayoutPanel1.SuspendLayout()
        DisabledPanel.SuspendLayout()
        SuspendLayout()
        ' 
        ' DisplayLabel
        ' 
        DisplayLabel.Visible = False
        ' 
        ' DisplayPanel
        ' 
        DisplayPanel.Controls.Add(TableLayoutPanel1)
        DisplayPanel.Controls.Add(WorkOrderWebView)
        DisplayPanel.Controls.Add(DisabledPanel)
        DisplayPanel.Controls.SetChildIndex(DisplayLabel, 0)
        DisplayPanel.Controls.SetChildIndex(DisabledPanel, 0)
        DisplayPanel.Controls.SetChildIndex(WorkOrderWebView, 0)
        DisplayPanel.Controls.SetChildIndex(TableLayoutPanel1, 0)
        ' 
        ' WorkOrderWebView
        ' 
        WorkOrderWebView.AllowExternalDrop = True
        WorkOrderWebView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        WorkOrderWebView.CreationProperties = Nothing
        WorkOrderWebView.DefaultBackgroundColor = Color.White
        WorkOrderWebView.Location = New Point(0, 0)
        WorkOrderWebView.Margin = New Padding(0)
        WorkOrderWebView.Name = "WorkOrderWebView"
        WorkOrderWebView.Size = New Size(340, 150)
        WorkOrderWebView.TabIndex = 0
        WorkOrderWebView.ZoomFactor = 1R
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TableLayoutPanel1.ColumnCount = 3
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 34F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33F))
        TableLayoutPanel1.Controls.Add(NavForwardBtn, 2, 0)
        TableLayoutPanel1.Controls.Add(ExpandBtn, 1, 0)
        TableLayoutPanel1.Controls.Add(NavBackBtn, 0, 0)
        TableLayoutPanel1.Location = New Point(4, 154)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 1
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.Size = New Size(333, 49)
        TableLayoutPanel1.TabIndex = 1
        ' 
        ' NavForwardBtn
        ' 
        NavForwardBtn.BackgroundImage = My.Resources.Resources._Next
        NavForwardBtn.BackgroundImageLayout = ImageLayout.Zoom
        NavForwardBtn.Dock = DockStyle.Fill
        NavForwardBtn.Location = New Point(225, 3)
        NavForwardBtn.Name = "NavForwardBtn"
        NavForwardBtn.Size = New Size(105, 43)
        NavForwardBtn.TabIndex = 2
        NavForwardBtn.UseVisualStyleBackColor = True
        ' 
        ' ExpandBtn
        ' 
        ExpandBtn.BackgroundImage = My.Resources.Resources.ExpandArrow
        ExpandBtn.BackgroundImageLayout = ImageLayout.Zoom
        ExpandBtn.Dock = DockStyle.Fill
        ExpandBtn.Location = New Point(112, 3)
        ExpandBtn.Name = "ExpandBtn"
        ExpandBtn.Size = New Size(107, 43)
        ExpandBtn.TabIndex = 1
        ExpandBtn.UseVisualStyleBackColor = True
        ' 
        ' NavBackBtn
        ' 
        NavBackBtn.BackgroundImage = My.Resources.Resources.Previous
        NavBackBtn.BackgroundImageLayout = ImageLayout.Zoom
        NavBackBtn.Dock = DockStyle.Fill
        NavBackBtn.Location = New Point(3, 3)
        NavBackBtn.Name = "NavBackBtn"
        NavBackBtn.Size = New Size(103, 43)
        NavBackBtn.TabIndex = 0
        NavBackBtn.UseVisualStyleBackColor = True
        ' 
        ' DisabledPanel
        ' 
        DisabledPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        DisabledPanel.Controls.Add(DisabledLabel)
        DisabledPanel.Location = New Point(7, 4)
        DisabledPanel.Name = "DisabledPanel"
        DisabledPanel.Size = New Size(327, 144)
        DisabledPanel.TabIndex = 2
        DisabledPanel.Visible = False
        ' 
        ' DisabledLabel
        ' 
        DisabledLabel.Dock = DockStyle.Fill
        DisabledLabel.Location = New Point(0, 0)
        DisabledLabel.Name = "DisabledLabel"
        DisabledLabel.Size = New Size(327, 144)
        DisabledLabel.TabIndex = 0
        DisabledLabel.Text = "No Active Work Order"
        DisabledLabel.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' BeltadorWorkOrderDisplay
        ' 
        AutoScaleMode = AutoScaleMode.None
        Name = "BeltadorWorkOrderDisplay"
        Controls.SetChildIndex(pSelectionFrame, 0)
        Controls.SetChildIndex(DisplayPanel, 0)
        DisplayPanel.ResumeLayout(False)
        CType(WorkOrderWebView, ComponentModel.ISupportInitialize).EndInit()
        TableLayoutPanel1.ResumeLayout(False)
        DisabledPanel.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents WorkOrderWebView As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents NavForwardBtn As Button
    Friend WithEvents ExpandBtn As Button
    Friend WithEvents NavBackBtn As Button
    Friend WithEvents DisabledPanel As Panel
    Friend WithEvents DisabledLabel As Label
End Class
