<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLeakLocations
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
        Me.DoneButton = New System.Windows.Forms.Button()
        Me.CommitedLeakLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MouseSubmitLeakPanel = New System.Windows.Forms.Panel()
        Me.SubmitLeakDescLV = New System.Windows.Forms.ListBox()
        Me.SubmitLeakLocLV = New System.Windows.Forms.ListBox()
        Me.SubmitOtherLocationTB = New System.Windows.Forms.TextBox()
        Me.SubmitLeakDescOtherTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SubmitLeakButton = New System.Windows.Forms.Button()
        Me.ModelImagePB = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PromptTitleLabel = New System.Windows.Forms.Label()
        Me.NoticeTextLabel = New System.Windows.Forms.Label()
        Me.NoticePanel2 = New System.Windows.Forms.Panel()
        Me.MouseSubmitLeakPanel.SuspendLayout()
        CType(Me.ModelImagePB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.NoticePanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DoneButton
        '
        Me.DoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DoneButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoneButton.Location = New System.Drawing.Point(806, 658)
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Size = New System.Drawing.Size(118, 33)
        Me.DoneButton.TabIndex = 1
        Me.DoneButton.Text = "Done"
        Me.DoneButton.UseVisualStyleBackColor = True
        '
        'CommitedLeakLV
        '
        Me.CommitedLeakLV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommitedLeakLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.CommitedLeakLV.FullRowSelect = True
        Me.CommitedLeakLV.GridLines = True
        Me.CommitedLeakLV.HideSelection = False
        Me.CommitedLeakLV.Location = New System.Drawing.Point(2, 38)
        Me.CommitedLeakLV.MultiSelect = False
        Me.CommitedLeakLV.Name = "CommitedLeakLV"
        Me.CommitedLeakLV.Size = New System.Drawing.Size(901, 147)
        Me.CommitedLeakLV.TabIndex = 2
        Me.CommitedLeakLV.UseCompatibleStateImageBehavior = False
        Me.CommitedLeakLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Leak Location"
        Me.ColumnHeader1.Width = 360
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Leak Description"
        Me.ColumnHeader2.Width = 522
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Commited Leaks:"
        '
        'MouseSubmitLeakPanel
        '
        Me.MouseSubmitLeakPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MouseSubmitLeakPanel.Controls.Add(Me.SubmitLeakDescLV)
        Me.MouseSubmitLeakPanel.Controls.Add(Me.SubmitLeakLocLV)
        Me.MouseSubmitLeakPanel.Controls.Add(Me.SubmitOtherLocationTB)
        Me.MouseSubmitLeakPanel.Controls.Add(Me.SubmitLeakDescOtherTB)
        Me.MouseSubmitLeakPanel.Controls.Add(Me.Label2)
        Me.MouseSubmitLeakPanel.Controls.Add(Me.SubmitLeakButton)
        Me.MouseSubmitLeakPanel.Location = New System.Drawing.Point(3, 261)
        Me.MouseSubmitLeakPanel.Name = "MouseSubmitLeakPanel"
        Me.MouseSubmitLeakPanel.Size = New System.Drawing.Size(906, 182)
        Me.MouseSubmitLeakPanel.TabIndex = 4
        '
        'SubmitLeakDescLV
        '
        Me.SubmitLeakDescLV.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubmitLeakDescLV.FormattingEnabled = True
        Me.SubmitLeakDescLV.ItemHeight = 20
        Me.SubmitLeakDescLV.Location = New System.Drawing.Point(279, 30)
        Me.SubmitLeakDescLV.Name = "SubmitLeakDescLV"
        Me.SubmitLeakDescLV.Size = New System.Drawing.Size(500, 104)
        Me.SubmitLeakDescLV.TabIndex = 10
        '
        'SubmitLeakLocLV
        '
        Me.SubmitLeakLocLV.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubmitLeakLocLV.FormattingEnabled = True
        Me.SubmitLeakLocLV.ItemHeight = 20
        Me.SubmitLeakLocLV.Location = New System.Drawing.Point(8, 30)
        Me.SubmitLeakLocLV.Name = "SubmitLeakLocLV"
        Me.SubmitLeakLocLV.Size = New System.Drawing.Size(265, 104)
        Me.SubmitLeakLocLV.TabIndex = 9
        '
        'SubmitOtherLocationTB
        '
        Me.SubmitOtherLocationTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SubmitOtherLocationTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubmitOtherLocationTB.Location = New System.Drawing.Point(8, 146)
        Me.SubmitOtherLocationTB.Name = "SubmitOtherLocationTB"
        Me.SubmitOtherLocationTB.Size = New System.Drawing.Size(265, 26)
        Me.SubmitOtherLocationTB.TabIndex = 7
        '
        'SubmitLeakDescOtherTB
        '
        Me.SubmitLeakDescOtherTB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubmitLeakDescOtherTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubmitLeakDescOtherTB.Location = New System.Drawing.Point(279, 146)
        Me.SubmitLeakDescOtherTB.Name = "SubmitLeakDescOtherTB"
        Me.SubmitLeakDescOtherTB.Size = New System.Drawing.Size(500, 26)
        Me.SubmitLeakDescOtherTB.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(227, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Submit New Leak Location:"
        '
        'SubmitLeakButton
        '
        Me.SubmitLeakButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SubmitLeakButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubmitLeakButton.Location = New System.Drawing.Point(781, 140)
        Me.SubmitLeakButton.Name = "SubmitLeakButton"
        Me.SubmitLeakButton.Size = New System.Drawing.Size(118, 39)
        Me.SubmitLeakButton.TabIndex = 2
        Me.SubmitLeakButton.Text = "Submit"
        Me.SubmitLeakButton.UseVisualStyleBackColor = True
        '
        'ModelImagePB
        '
        Me.ModelImagePB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModelImagePB.Location = New System.Drawing.Point(3, 68)
        Me.ModelImagePB.Name = "ModelImagePB"
        Me.ModelImagePB.Size = New System.Drawing.Size(906, 187)
        Me.ModelImagePB.TabIndex = 5
        Me.ModelImagePB.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ModelImagePB, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.MouseSubmitLeakPanel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PromptTitleLabel, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 188.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(912, 640)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.CommitedLeakLV)
        Me.Panel1.Location = New System.Drawing.Point(3, 449)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(906, 188)
        Me.Panel1.TabIndex = 7
        '
        'PromptTitleLabel
        '
        Me.PromptTitleLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromptTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromptTitleLabel.Location = New System.Drawing.Point(3, 0)
        Me.PromptTitleLabel.Name = "PromptTitleLabel"
        Me.PromptTitleLabel.Size = New System.Drawing.Size(906, 65)
        Me.PromptTitleLabel.TabIndex = 8
        Me.PromptTitleLabel.Text = "%Prompt Title%"
        Me.PromptTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NoticeTextLabel
        '
        Me.NoticeTextLabel.AutoSize = True
        Me.NoticeTextLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NoticeTextLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoticeTextLabel.Location = New System.Drawing.Point(0, 0)
        Me.NoticeTextLabel.Name = "NoticeTextLabel"
        Me.NoticeTextLabel.Size = New System.Drawing.Size(114, 18)
        Me.NoticeTextLabel.TabIndex = 7
        Me.NoticeTextLabel.Text = "<Notice Text>"
        Me.NoticeTextLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NoticePanel2
        '
        Me.NoticePanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoticePanel2.Controls.Add(Me.NoticeTextLabel)
        Me.NoticePanel2.Location = New System.Drawing.Point(12, 658)
        Me.NoticePanel2.Name = "NoticePanel2"
        Me.NoticePanel2.Size = New System.Drawing.Size(788, 38)
        Me.NoticePanel2.TabIndex = 8
        '
        'frmLeakLocations
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(936, 725)
        Me.ControlBox = False
        Me.Controls.Add(Me.NoticePanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.DoneButton)
        Me.MinimumSize = New System.Drawing.Size(646, 573)
        Me.Name = "frmLeakLocations"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Leak Locations"
        Me.MouseSubmitLeakPanel.ResumeLayout(False)
        Me.MouseSubmitLeakPanel.PerformLayout()
        CType(Me.ModelImagePB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.NoticePanel2.ResumeLayout(False)
        Me.NoticePanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DoneButton As Button
    Friend WithEvents CommitedLeakLV As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents MouseSubmitLeakPanel As Panel
    Friend WithEvents SubmitLeakButton As Button
    Friend WithEvents ModelImagePB As PictureBox
    Friend WithEvents SubmitOtherLocationTB As TextBox
    Friend WithEvents SubmitLeakDescOtherTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents NoticeTextLabel As Label
    Friend WithEvents NoticePanel2 As Panel
    Friend WithEvents PromptTitleLabel As Label
    Friend WithEvents SubmitLeakLocLV As ListBox
    Friend WithEvents SubmitLeakDescLV As ListBox
End Class
