<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorOperatorBox
    Inherits DisplayObject

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

            If disposing AndAlso ShiftLogoutTimer IsNot Nothing Then
                ShiftLogoutTimer.Stop()
                ShiftLogoutTimer.Dispose()
            End If
        Catch ex As Exception

        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BeltadorOperatorBox))
        Me.tbOP = New System.Windows.Forms.TextBox()
        Me.opLabel = New AntiAliasedLabel(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DisplayPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Controls.Add(Me.TableLayoutPanel1)
        Me.DisplayPanel.Size = New System.Drawing.Size(122, 65)
        '
        'pSelectionFrame
        '
        Me.pSelectionFrame.BackgroundImage = CType(resources.GetObject("pSelectionFrame.BackgroundImage"), System.Drawing.Image)
        Me.pSelectionFrame.Size = New System.Drawing.Size(122, 65)
        '
        'tbOP
        '
        Me.tbOP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbOP.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbOP.Location = New System.Drawing.Point(6, 32)
        Me.tbOP.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbOP.MinimumSize = New System.Drawing.Size(50, 29)
        Me.tbOP.Name = "tbOP"
        Me.tbOP.Size = New System.Drawing.Size(110, 35)
        Me.tbOP.TabIndex = 0
        Me.tbOP.Text = "Null"
        Me.tbOP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'opLabel
        '
        Me.opLabel.AutoSize = True
        Me.opLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.opLabel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opLabel.Location = New System.Drawing.Point(0, 0)
        Me.opLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.opLabel.Name = "opLabel"
        Me.opLabel.Size = New System.Drawing.Size(122, 32)
        Me.opLabel.TabIndex = 1
        Me.opLabel.Text = "Operator"
        Me.opLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opLabel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Me.opLabel.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tbOP, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.opLabel, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(122, 64)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'BeltadorOperatorBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Name = "BeltadorOperatorBox"
        Me.Size = New System.Drawing.Size(122, 65)
        Me.Controls.SetChildIndex(Me.pSelectionFrame, 0)
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.DisplayPanel.ResumeLayout(False)
        Me.DisplayPanel.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbOP As TextBox
    Friend WithEvents opLabel As SeldaVex.AntiAliasedLabel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents mnuFontToolStripMenuItem As ToolStripMenuItem
End Class
