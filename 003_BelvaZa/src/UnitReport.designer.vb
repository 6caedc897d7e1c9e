<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitReport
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
        Me.UnitSerialLabel = New System.Windows.Forms.Label()
        Me.UnitSerialSearchTB = New System.Windows.Forms.TextBox()
        Me.UnitSerialSearchButton = New System.Windows.Forms.Button()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.WPF_UnitReport = New System.Windows.Forms.Integration.ElementHost()
        Me.SearchPanel = New System.Windows.Forms.Panel()
        Me.SearchPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UnitSerialLabel
        '
        Me.UnitSerialLabel.AutoSize = True
        Me.UnitSerialLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitSerialLabel.Location = New System.Drawing.Point(13, 13)
        Me.UnitSerialLabel.Name = "UnitSerialLabel"
        Me.UnitSerialLabel.Size = New System.Drawing.Size(86, 18)
        Me.UnitSerialLabel.TabIndex = 0
        Me.UnitSerialLabel.Text = "Unit Serial:"
        '
        'UnitSerialSearchTB
        '
        Me.UnitSerialSearchTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitSerialSearchTB.Location = New System.Drawing.Point(106, 10)
        Me.UnitSerialSearchTB.Name = "UnitSerialSearchTB"
        Me.UnitSerialSearchTB.Size = New System.Drawing.Size(156, 26)
        Me.UnitSerialSearchTB.TabIndex = 1
        '
        'UnitSerialSearchButton
        '
        Me.UnitSerialSearchButton.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitSerialSearchButton.Location = New System.Drawing.Point(268, 11)
        Me.UnitSerialSearchButton.Name = "UnitSerialSearchButton"
        Me.UnitSerialSearchButton.Size = New System.Drawing.Size(75, 23)
        Me.UnitSerialSearchButton.TabIndex = 2
        Me.UnitSerialSearchButton.Text = "Search"
        Me.UnitSerialSearchButton.UseVisualStyleBackColor = True
        '
        'ErrorLabel
        '
        Me.ErrorLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorLabel.Location = New System.Drawing.Point(349, 9)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(439, 78)
        Me.ErrorLabel.TabIndex = 5
        Me.ErrorLabel.Text = "[N/A]"
        Me.ErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WPF_UnitReport
        '
        Me.WPF_UnitReport.BackColor = System.Drawing.SystemColors.Control
        Me.WPF_UnitReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WPF_UnitReport.Location = New System.Drawing.Point(0, 100)
        Me.WPF_UnitReport.Name = "WPF_UnitReport"
        Me.WPF_UnitReport.Size = New System.Drawing.Size(800, 732)
        Me.WPF_UnitReport.TabIndex = 6
        Me.WPF_UnitReport.Text = "ElementHost1"
        Me.WPF_UnitReport.Child = Nothing
        '
        'SearchPanel
        '
        Me.SearchPanel.Controls.Add(Me.ErrorLabel)
        Me.SearchPanel.Controls.Add(Me.UnitSerialLabel)
        Me.SearchPanel.Controls.Add(Me.UnitSerialSearchTB)
        Me.SearchPanel.Controls.Add(Me.UnitSerialSearchButton)
        Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SearchPanel.Location = New System.Drawing.Point(0, 0)
        Me.SearchPanel.Name = "SearchPanel"
        Me.SearchPanel.Size = New System.Drawing.Size(800, 100)
        Me.SearchPanel.TabIndex = 7
        '
        'UnitReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 832)
        Me.Controls.Add(Me.WPF_UnitReport)
        Me.Controls.Add(Me.SearchPanel)
        Me.Name = "UnitReport"
        Me.Text = "UnitReport"
        Me.SearchPanel.ResumeLayout(False)
        Me.SearchPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UnitSerialLabel As Label
    Friend WithEvents UnitSerialSearchTB As TextBox
    Friend WithEvents UnitSerialSearchButton As Button
    Friend WithEvents ErrorLabel As Label
    Friend WithEvents WPF_UnitReport As Integration.ElementHost
    Friend WithEvents SearchPanel As Panel
End Class
