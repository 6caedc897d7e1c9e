<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRunConditionalIncomingScanItemPrompt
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
        Me.Title = New System.Windows.Forms.Label()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.ScanItemLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Result = New System.Windows.Forms.Label()
        Me.TitleLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.IconBox = New System.Windows.Forms.PictureBox()
        Me.ContentPanel.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.TitleLayout.SuspendLayout()
        CType(Me.IconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Title
        '
        Me.Title.AutoSize = True
        Me.Title.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Title.Font = New System.Drawing.Font("Arial", 22.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Title.ForeColor = System.Drawing.SystemColors.ScrollBar
        Me.Title.Location = New System.Drawing.Point(53, 0)
        Me.Title.Name = "Title"
        Me.Title.Size = New System.Drawing.Size(938, 50)
        Me.Title.TabIndex = 0
        Me.Title.Text = "Enter Additional Scan Items"
        Me.Title.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContentPanel
        '
        Me.ContentPanel.AutoScroll = True
        Me.ContentPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ContentPanel.Controls.Add(Me.ScanItemLayoutPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(3, 53)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(988, 183)
        Me.ContentPanel.TabIndex = 1
        '
        'ScanItemLayoutPanel
        '
        Me.ScanItemLayoutPanel.AutoSize = True
        Me.ScanItemLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ScanItemLayoutPanel.ColumnCount = 1
        Me.ScanItemLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ScanItemLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ScanItemLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.ScanItemLayoutPanel.Name = "ScanItemLayoutPanel"
        Me.ScanItemLayoutPanel.RowCount = 1
        Me.ScanItemLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ScanItemLayoutPanel.Size = New System.Drawing.Size(988, 0)
        Me.ScanItemLayoutPanel.TabIndex = 2
        '
        'MainLayout
        '
        Me.MainLayout.AutoSize = True
        Me.MainLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.ContentPanel, 0, 1)
        Me.MainLayout.Controls.Add(Me.Result, 0, 2)
        Me.MainLayout.Controls.Add(Me.TitleLayout, 0, 0)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 2
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.MainLayout.Size = New System.Drawing.Size(994, 289)
        Me.MainLayout.TabIndex = 2
        '
        'Result
        '
        Me.Result.AutoSize = True
        Me.Result.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Result.Font = New System.Drawing.Font("Arial", 22.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Result.Location = New System.Drawing.Point(3, 239)
        Me.Result.Name = "Result"
        Me.Result.Size = New System.Drawing.Size(988, 50)
        Me.Result.TabIndex = 3
        Me.Result.Text = "<Results>"
        Me.Result.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TitleLayout
        '
        Me.TitleLayout.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.TitleLayout.ColumnCount = 2
        Me.TitleLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TitleLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TitleLayout.Controls.Add(Me.IconBox, 0, 0)
        Me.TitleLayout.Controls.Add(Me.Title, 1, 0)
        Me.TitleLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLayout.Location = New System.Drawing.Point(0, 0)
        Me.TitleLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.TitleLayout.Name = "TitleLayout"
        Me.TitleLayout.RowCount = 1
        Me.TitleLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TitleLayout.Size = New System.Drawing.Size(994, 50)
        Me.TitleLayout.TabIndex = 2
        '
        'IconBox
        '
        Me.IconBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.IconBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IconBox.Image = My.Resources.Resources.excl
        Me.IconBox.Location = New System.Drawing.Point(3, 3)
        Me.IconBox.Name = "IconBox"
        Me.IconBox.Padding = New System.Windows.Forms.Padding(2)
        Me.IconBox.Size = New System.Drawing.Size(44, 44)
        Me.IconBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.IconBox.TabIndex = 6
        Me.IconBox.TabStop = False
        '
        'frmRunConditionalIncomingScanItemPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(994, 289)
        Me.Controls.Add(Me.MainLayout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmRunConditionalIncomingScanItemPrompt"
        Me.Text = "frmRunConditionalIncomingScanItemPrompt"
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.TitleLayout.ResumeLayout(False)
        Me.TitleLayout.PerformLayout()
        CType(Me.IconBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Title As Label
    Friend WithEvents ContentPanel As Panel
    Friend WithEvents ScanItemLayoutPanel As TableLayoutPanel
    Friend WithEvents MainLayout As TableLayoutPanel
    Friend WithEvents TitleLayout As TableLayoutPanel
    Friend WithEvents Result As Label
    Friend WithEvents IconBox As PictureBox
End Class
