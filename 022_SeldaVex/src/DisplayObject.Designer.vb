<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplayObject
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            BeingRemoved = True

            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
            If resizeTimer IsNot Nothing Then
                resizeTimer.Stop()
                resizeTimer.Dispose()
                resizeTimer = Nothing
            End If

            If disposing AndAlso pSelectionFrame IsNot Nothing Then
                pSelectionFrame.Dispose()
                pSelectionFrame = Nothing

                'Must first clear all it's children.
                For i As Integer = DisplayPanel.Controls.Count - 1 To 0 Step -1
                    Dim d As Control = DisplayPanel.Controls(i)
                    Try
                        d.Dispose()
                    Catch ex As Exception
                    End Try
                Next

                DisplayPanel.Controls.Clear()
                DisplayPanel.Dispose()
                DisplayPanel = Nothing
            End If
        Catch ex As Exception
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
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddNewControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DepthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BringToFrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetZOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundColorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForegroundColorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TakeParentColorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BorderStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixedSingleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayPanel = New SeldaVex.DoubleBufferedPanel()
        Me.mnuContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewControlToolStripMenuItem, Me.ToolStripSeparator4, Me.CutStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator2, Me.WidthToolStripMenuItem, Me.HeightToolStripMenuItem, Me.DepthToolStripMenuItem, Me.ToolStripSeparator3, Me.ColorToolStripMenuItem, Me.BorderStyleToolStripMenuItem, Me.ToolStripSeparator1, Me.DeleteToolStripMenuItem})
        Me.mnuContext.Name = "mnuContext"
        Me.mnuContext.Size = New System.Drawing.Size(167, 248)
        '
        'AddNewControlToolStripMenuItem
        '
        Me.AddNewControlToolStripMenuItem.Name = "AddNewControlToolStripMenuItem"
        Me.AddNewControlToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.AddNewControlToolStripMenuItem.Text = "Add New Control"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(163, 6)
        '
        'CutStripMenuItem
        '
        Me.CutStripMenuItem.Name = "CutStripMenuItem"
        Me.CutStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CutStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(163, 6)
        '
        'WidthToolStripMenuItem
        '
        Me.WidthToolStripMenuItem.Name = "WidthToolStripMenuItem"
        Me.WidthToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.WidthToolStripMenuItem.Text = "Width"
        '
        'HeightToolStripMenuItem
        '
        Me.HeightToolStripMenuItem.Name = "HeightToolStripMenuItem"
        Me.HeightToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.HeightToolStripMenuItem.Text = "Height"
        '
        'DepthToolStripMenuItem
        '
        Me.DepthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BringToFrontToolStripMenuItem, Me.SendToBackToolStripMenuItem, Me.SetZOrderToolStripMenuItem})
        Me.DepthToolStripMenuItem.Name = "DepthToolStripMenuItem"
        Me.DepthToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DepthToolStripMenuItem.Text = "Depth"
        '
        'BringToFrontToolStripMenuItem
        '
        Me.BringToFrontToolStripMenuItem.Name = "BringToFrontToolStripMenuItem"
        Me.BringToFrontToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.BringToFrontToolStripMenuItem.Text = "Bring to Front"
        '
        'SendToBackToolStripMenuItem
        '
        Me.SendToBackToolStripMenuItem.Name = "SendToBackToolStripMenuItem"
        Me.SendToBackToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.SendToBackToolStripMenuItem.Text = "Send to Back"
        '
        'SetZOrderToolStripMenuItem
        '
        Me.SetZOrderToolStripMenuItem.Name = "SetZOrderToolStripMenuItem"
        Me.SetZOrderToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.SetZOrderToolStripMenuItem.Text = "Set Z-Index"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(163, 6)
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackgroundColorToolStripMenuItem1, Me.ForegroundColorToolStripMenuItem1, Me.TakeParentColorsToolStripMenuItem})
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ColorToolStripMenuItem.Text = "Color"
        '
        'BackgroundColorToolStripMenuItem1
        '
        Me.BackgroundColorToolStripMenuItem1.Name = "BackgroundColorToolStripMenuItem1"
        Me.BackgroundColorToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.BackgroundColorToolStripMenuItem1.Text = "Background Color"
        '
        'ForegroundColorToolStripMenuItem1
        '
        Me.ForegroundColorToolStripMenuItem1.Name = "ForegroundColorToolStripMenuItem1"
        Me.ForegroundColorToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.ForegroundColorToolStripMenuItem1.Text = "Foreground Color"
        '
        'TakeParentColorsToolStripMenuItem
        '
        Me.TakeParentColorsToolStripMenuItem.Name = "TakeParentColorsToolStripMenuItem"
        Me.TakeParentColorsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.TakeParentColorsToolStripMenuItem.Text = "Take Parent Colors"
        '
        'BorderStyleToolStripMenuItem
        '
        Me.BorderStyleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoneToolStripMenuItem, Me.FixedSingleToolStripMenuItem, Me.DToolStripMenuItem})
        Me.BorderStyleToolStripMenuItem.Name = "BorderStyleToolStripMenuItem"
        Me.BorderStyleToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.BorderStyleToolStripMenuItem.Text = "Border Style"
        '
        'NoneToolStripMenuItem
        '
        Me.NoneToolStripMenuItem.Name = "NoneToolStripMenuItem"
        Me.NoneToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.NoneToolStripMenuItem.Text = "None"
        '
        'FixedSingleToolStripMenuItem
        '
        Me.FixedSingleToolStripMenuItem.Name = "FixedSingleToolStripMenuItem"
        Me.FixedSingleToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.FixedSingleToolStripMenuItem.Text = "Fixed Single"
        '
        'DToolStripMenuItem
        '
        Me.DToolStripMenuItem.Name = "DToolStripMenuItem"
        Me.DToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.DToolStripMenuItem.Text = "3D"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisplayPanel.Location = New System.Drawing.Point(0, 0)
        Me.DisplayPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.DisplayPanel.Name = "DisplayPanel"
        Me.DisplayPanel.Size = New System.Drawing.Size(340, 206)
        Me.DisplayPanel.TabIndex = 1
        '
        'DisplayObject
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.DisplayPanel)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "DisplayObject"
        Me.Size = New System.Drawing.Size(340, 206)
        Me.mnuContext.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CutStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Public WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents AddNewControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents WidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents HeightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents BorderStyleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents NoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents FixedSingleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TakeParentColorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BackgroundColorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ForegroundColorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents DepthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BringToFrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents SendToBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents SetZOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents DisplayPanel As DoubleBufferedPanel
End Class
