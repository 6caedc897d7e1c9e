Partial Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainScreen))
        Me.MainMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConfigToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.FormEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrossContainerSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.GridSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FitToGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ScaleCurrentScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToCurrentResolutionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByFactorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ControlOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopLeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BottomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BothToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.WidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BorderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForegroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BothToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentAlignmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSSStyleNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropogateAllOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FindReplaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveAllBordersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadMainScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveToScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.HMIResetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HMISettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.RequestHMIFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateInputControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateOutputControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateStepPanelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateWireTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateCircuitPanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServiceModeGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProcessSwitchGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReprints = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateAvailable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIgnoreAllUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIgnoreCurrentUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuApplyUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFluidCalibration = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PuttingSomethingHereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.doMainScreen = New DisplayObject()
        Me.BeltadorStatusBar1 = New BeltadorStatusBar()
        Me.LimitedText = New System.Windows.Forms.Label()
        Me.LimitedIcon = New FontAwesome.Sharp.IconPictureBox()
        Me.ScreenshotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitHMIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartACycleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunThisModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecipesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewRecipesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewRevisionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKeyComponent = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SnifferHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualOperationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnalogCalibrationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnvironmentSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewDocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecurityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowBeltadorEngineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWipeAllCycles = New System.Windows.Forms.ToolStripMenuItem()
        Me.TagViewerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagnostics = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSnifferTestEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServiceModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecordScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CaptureDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpaceEvenly = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParentalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenuStrip.SuspendLayout()
        Me.mnuContext.SuspendLayout()
        CType(Me.LimitedIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenuStrip
        '
        Me.MainMenuStrip.BackColor = System.Drawing.Color.Transparent
        Me.MainMenuStrip.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem1, Me.FileToolStripMenuItem, Me.ConfigToolStripMenuItem, Me.FormEditorToolStripMenuItem, Me.mnuReprints, Me.mnuUpdateAvailable, Me.mnuFluidCalibration})
        Me.MainMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainMenuStrip.Name = "MainMenuStrip"
        Me.MainMenuStrip.Size = New System.Drawing.Size(795, 36)
        Me.MainMenuStrip.TabIndex = 0
        Me.MainMenuStrip.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem1
        '
        Me.FileToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScreenshotToolStripMenuItem, Me.ToolStripSeparator8, Me.ExitHMIToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(59, 32)
        Me.FileToolStripMenuItem1.Text = "File"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(288, 6)
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartACycleToolStripMenuItem, Me.RunThisModelToolStripMenuItem, Me.XxxToolStripMenuItem, Me.RecipesToolStripMenuItem, Me.mnuKeyComponent, Me.RunHistoryToolStripMenuItem, Me.SnifferHistoryToolStripMenuItem, Me.ToolStripSeparator12, Me.ManualOperationsToolStripMenuItem, Me.AnalogCalibrationsToolStripMenuItem, Me.ToolStripSeparator5, Me.EnvironmentSettingsToolStripMenuItem, Me.ViewDocumentationToolStripMenuItem, Me.SecurityToolStripMenuItem, Me.ToolStripSeparator2, Me.ShowBeltadorEngineToolStripMenuItem, Me.mnuWipeAllCycles, Me.AToolStripMenuItem, Me.TagViewerToolStripMenuItem1, Me.mnuDiagnostics, Me.ToolStripMenuItem2, Me.mnuSnifferTestEditor})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(113, 32)
        Me.FileToolStripMenuItem.Text = "BeltaDor"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(307, 6)
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(307, 6)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(307, 6)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(307, 6)
        '
        'AToolStripMenuItem
        '
        Me.AToolStripMenuItem.Name = "AToolStripMenuItem"
        Me.AToolStripMenuItem.Size = New System.Drawing.Size(307, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(307, 6)
        '
        'ConfigToolStripMenuItem
        '
        Me.ConfigToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditModeToolStripMenuItem, Me.ServiceModeToolStripMenuItem, Me.ToolStripSeparator9, Me.LoadScreenToolStripMenuItem, Me.RecordScreenToolStripMenuItem, Me.CaptureDataToolStripMenuItem})
        Me.ConfigToolStripMenuItem.Name = "ConfigToolStripMenuItem"
        Me.ConfigToolStripMenuItem.Size = New System.Drawing.Size(80, 32)
        Me.ConfigToolStripMenuItem.Text = "Mode"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(252, 6)
        '
        'FormEditorToolStripMenuItem
        '
        Me.FormEditorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CrossContainerSelectionToolStripMenuItem, Me.ToolStripSeparator13, Me.GridSizeToolStripMenuItem, Me.SpaceEvenly, Me.FitToGridToolStripMenuItem, Me.ToolStripSeparator14, Me.ScaleCurrentScreenToolStripMenuItem, Me.ToolStripSeparator1, Me.ControlOptionsToolStripMenuItem, Me.PropogateAllOptionsToolStripMenuItem, Me.ToolStripSeparator3, Me.FindReplaceToolStripMenuItem, Me.RemoveAllBordersToolStripMenuItem, Me.ToolStripSeparator16, Me.SaveScreenToolStripMenuItem, Me.LoadMainScreenToolStripMenuItem, Me.MoveToScreen, Me.ToolStripSeparator6, Me.HMIResetToolStripMenuItem, Me.HMISettingsToolStripMenuItem, Me.ToolStripSeparator10, Me.RequestHMIFilesToolStripMenuItem, Me.ToolStripSeparator11, Me.CreateInputControlsToolStripMenuItem, Me.CreateOutputControlsToolStripMenuItem, Me.CreateStepPanelsToolStripMenuItem, Me.CreateWireTestToolStripMenuItem, Me.CreateCircuitPanelToolStripMenuItem, Me.ServiceModeGeneratorToolStripMenuItem, Me.ProcessSwitchGeneratorToolStripMenuItem, Me.ImportControlsToolStripMenuItem, Me.ExportControlsToolStripMenuItem, Me.ToolStripSeparator15, Me.UndoToolStripMenuItem})
        Me.FormEditorToolStripMenuItem.Enabled = False
        Me.FormEditorToolStripMenuItem.Name = "FormEditorToolStripMenuItem"
        Me.FormEditorToolStripMenuItem.Size = New System.Drawing.Size(137, 32)
        Me.FormEditorToolStripMenuItem.Text = "Form Editor"
        '
        'CrossContainerSelectionToolStripMenuItem
        '
        Me.CrossContainerSelectionToolStripMenuItem.Name = "CrossContainerSelectionToolStripMenuItem"
        Me.CrossContainerSelectionToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.CrossContainerSelectionToolStripMenuItem.Text = "Cross Container Selection"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(349, 6)
        '
        'GridSizeToolStripMenuItem
        '
        Me.GridSizeToolStripMenuItem.Name = "GridSizeToolStripMenuItem"
        Me.GridSizeToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.GridSizeToolStripMenuItem.Text = "Grid Size"
        '
        'FitToGridToolStripMenuItem
        '
        Me.FitToGridToolStripMenuItem.Name = "FitToGridToolStripMenuItem"
        Me.FitToGridToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.FitToGridToolStripMenuItem.Text = "Fit To Grid"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(349, 6)
        '
        'ScaleCurrentScreenToolStripMenuItem
        '
        Me.ScaleCurrentScreenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToCurrentResolutionToolStripMenuItem, Me.ByFactorToolStripMenuItem})
        Me.ScaleCurrentScreenToolStripMenuItem.Name = "ScaleCurrentScreenToolStripMenuItem"
        Me.ScaleCurrentScreenToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.ScaleCurrentScreenToolStripMenuItem.Text = "Scale Current Screen"
        '
        'ToCurrentResolutionToolStripMenuItem
        '
        Me.ToCurrentResolutionToolStripMenuItem.Name = "ToCurrentResolutionToolStripMenuItem"
        Me.ToCurrentResolutionToolStripMenuItem.Size = New System.Drawing.Size(304, 32)
        Me.ToCurrentResolutionToolStripMenuItem.Text = "To Current Resolution"
        '
        'ByFactorToolStripMenuItem
        '
        Me.ByFactorToolStripMenuItem.Name = "ByFactorToolStripMenuItem"
        Me.ByFactorToolStripMenuItem.Size = New System.Drawing.Size(304, 32)
        Me.ByFactorToolStripMenuItem.Text = "By Factor"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(349, 6)
        '
        'ControlOptionsToolStripMenuItem
        '
        Me.ControlOptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AlignToolStripMenuItem, Me.SizeToolStripMenuItem, Me.StyleToolStripMenuItem, Me.NumberFormatToolStripMenuItem, Me.CSSStyleNameToolStripMenuItem})
        Me.ControlOptionsToolStripMenuItem.Name = "ControlOptionsToolStripMenuItem"
        Me.ControlOptionsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.ControlOptionsToolStripMenuItem.Text = "Propogate Control Options"
        '
        'AlignToolStripMenuItem
        '
        Me.AlignToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopLeftToolStripMenuItem, Me.ToolStripSeparator4, Me.TopToolStripMenuItem, Me.LeftToolStripMenuItem, Me.RightToolStripMenuItem, Me.BottomToolStripMenuItem})
        Me.AlignToolStripMenuItem.Name = "AlignToolStripMenuItem"
        Me.AlignToolStripMenuItem.Size = New System.Drawing.Size(248, 32)
        Me.AlignToolStripMenuItem.Text = "Align"
        '
        'TopLeftToolStripMenuItem
        '
        Me.TopLeftToolStripMenuItem.Name = "TopLeftToolStripMenuItem"
        Me.TopLeftToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.TopLeftToolStripMenuItem.Text = "Top/Left"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(175, 6)
        '
        'TopToolStripMenuItem
        '
        Me.TopToolStripMenuItem.Name = "TopToolStripMenuItem"
        Me.TopToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.TopToolStripMenuItem.Text = "Top"
        '
        'LeftToolStripMenuItem
        '
        Me.LeftToolStripMenuItem.Name = "LeftToolStripMenuItem"
        Me.LeftToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.LeftToolStripMenuItem.Text = "Left"
        '
        'RightToolStripMenuItem
        '
        Me.RightToolStripMenuItem.Name = "RightToolStripMenuItem"
        Me.RightToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.RightToolStripMenuItem.Text = "Right"
        '
        'BottomToolStripMenuItem
        '
        Me.BottomToolStripMenuItem.Name = "BottomToolStripMenuItem"
        Me.BottomToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.BottomToolStripMenuItem.Text = "Bottom"
        '
        'SizeToolStripMenuItem
        '
        Me.SizeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BothToolStripMenuItem1, Me.ToolStripSeparator7, Me.WidthToolStripMenuItem, Me.HeightToolStripMenuItem})
        Me.SizeToolStripMenuItem.Name = "SizeToolStripMenuItem"
        Me.SizeToolStripMenuItem.Size = New System.Drawing.Size(248, 32)
        Me.SizeToolStripMenuItem.Text = "Size"
        '
        'BothToolStripMenuItem1
        '
        Me.BothToolStripMenuItem1.Name = "BothToolStripMenuItem1"
        Me.BothToolStripMenuItem1.Size = New System.Drawing.Size(162, 32)
        Me.BothToolStripMenuItem1.Text = "Both"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(159, 6)
        '
        'WidthToolStripMenuItem
        '
        Me.WidthToolStripMenuItem.Name = "WidthToolStripMenuItem"
        Me.WidthToolStripMenuItem.Size = New System.Drawing.Size(162, 32)
        Me.WidthToolStripMenuItem.Text = "Width"
        '
        'HeightToolStripMenuItem
        '
        Me.HeightToolStripMenuItem.Name = "HeightToolStripMenuItem"
        Me.HeightToolStripMenuItem.Size = New System.Drawing.Size(162, 32)
        Me.HeightToolStripMenuItem.Text = "Height"
        '
        'StyleToolStripMenuItem
        '
        Me.StyleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BorderToolStripMenuItem, Me.FontToolStripMenuItem, Me.ColorToolStripMenuItem, Me.ContentAlignmentToolStripMenuItem, Me.AllStyleToolStripMenuItem})
        Me.StyleToolStripMenuItem.Name = "StyleToolStripMenuItem"
        Me.StyleToolStripMenuItem.Size = New System.Drawing.Size(248, 32)
        Me.StyleToolStripMenuItem.Text = "Style"
        '
        'BorderToolStripMenuItem
        '
        Me.BorderToolStripMenuItem.Name = "BorderToolStripMenuItem"
        Me.BorderToolStripMenuItem.Size = New System.Drawing.Size(278, 32)
        Me.BorderToolStripMenuItem.Text = "Border"
        '
        'FontToolStripMenuItem
        '
        Me.FontToolStripMenuItem.Name = "FontToolStripMenuItem"
        Me.FontToolStripMenuItem.Size = New System.Drawing.Size(278, 32)
        Me.FontToolStripMenuItem.Text = "Font"
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackgroundToolStripMenuItem, Me.ForegroundToolStripMenuItem, Me.BothToolStripMenuItem})
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(278, 32)
        Me.ColorToolStripMenuItem.Text = "Color"
        '
        'BackgroundToolStripMenuItem
        '
        Me.BackgroundToolStripMenuItem.Name = "BackgroundToolStripMenuItem"
        Me.BackgroundToolStripMenuItem.Size = New System.Drawing.Size(211, 32)
        Me.BackgroundToolStripMenuItem.Text = "Background"
        '
        'ForegroundToolStripMenuItem
        '
        Me.ForegroundToolStripMenuItem.Name = "ForegroundToolStripMenuItem"
        Me.ForegroundToolStripMenuItem.Size = New System.Drawing.Size(211, 32)
        Me.ForegroundToolStripMenuItem.Text = "Foreground"
        '
        'BothToolStripMenuItem
        '
        Me.BothToolStripMenuItem.Name = "BothToolStripMenuItem"
        Me.BothToolStripMenuItem.Size = New System.Drawing.Size(211, 32)
        Me.BothToolStripMenuItem.Text = "Both"
        '
        'ContentAlignmentToolStripMenuItem
        '
        Me.ContentAlignmentToolStripMenuItem.Name = "ContentAlignmentToolStripMenuItem"
        Me.ContentAlignmentToolStripMenuItem.Size = New System.Drawing.Size(278, 32)
        Me.ContentAlignmentToolStripMenuItem.Text = "Content Alignment"
        '
        'AllStyleToolStripMenuItem
        '
        Me.AllStyleToolStripMenuItem.Name = "AllStyleToolStripMenuItem"
        Me.AllStyleToolStripMenuItem.Size = New System.Drawing.Size(278, 32)
        Me.AllStyleToolStripMenuItem.Text = "All"
        '
        'NumberFormatToolStripMenuItem
        '
        Me.NumberFormatToolStripMenuItem.Name = "NumberFormatToolStripMenuItem"
        Me.NumberFormatToolStripMenuItem.Size = New System.Drawing.Size(248, 32)
        Me.NumberFormatToolStripMenuItem.Text = "Number Format"
        '
        'CSSStyleNameToolStripMenuItem
        '
        Me.CSSStyleNameToolStripMenuItem.Name = "CSSStyleNameToolStripMenuItem"
        Me.CSSStyleNameToolStripMenuItem.Size = New System.Drawing.Size(248, 32)
        Me.CSSStyleNameToolStripMenuItem.Text = "CSS Style Name"
        '
        'PropogateAllOptionsToolStripMenuItem
        '
        Me.PropogateAllOptionsToolStripMenuItem.Name = "PropogateAllOptionsToolStripMenuItem"
        Me.PropogateAllOptionsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.PropogateAllOptionsToolStripMenuItem.Text = "Propogate All Options"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(349, 6)
        '
        'FindReplaceToolStripMenuItem
        '
        Me.FindReplaceToolStripMenuItem.Name = "FindReplaceToolStripMenuItem"
        Me.FindReplaceToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.FindReplaceToolStripMenuItem.Text = "Find/Replace"
        '
        'RemoveAllBordersToolStripMenuItem
        '
        Me.RemoveAllBordersToolStripMenuItem.Name = "RemoveAllBordersToolStripMenuItem"
        Me.RemoveAllBordersToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.RemoveAllBordersToolStripMenuItem.Text = "Apply Flat UI"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(349, 6)
        '
        'SaveScreenToolStripMenuItem
        '
        Me.SaveScreenToolStripMenuItem.Name = "SaveScreenToolStripMenuItem"
        Me.SaveScreenToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.SaveScreenToolStripMenuItem.Text = "Save Screen"
        '
        'LoadMainScreenToolStripMenuItem
        '
        Me.LoadMainScreenToolStripMenuItem.Name = "LoadMainScreenToolStripMenuItem"
        Me.LoadMainScreenToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.LoadMainScreenToolStripMenuItem.Text = "Load Main Screen"
        '
        'MoveToScreen
        '
        Me.MoveToScreen.Name = "MoveToScreen"
        Me.MoveToScreen.Size = New System.Drawing.Size(352, 32)
        Me.MoveToScreen.Text = "Move To"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(349, 6)
        '
        'HMIResetToolStripMenuItem
        '
        Me.HMIResetToolStripMenuItem.Name = "HMIResetToolStripMenuItem"
        Me.HMIResetToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.HMIResetToolStripMenuItem.Text = "HMI Reset"
        '
        'HMISettingsToolStripMenuItem
        '
        Me.HMISettingsToolStripMenuItem.Name = "HMISettingsToolStripMenuItem"
        Me.HMISettingsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.HMISettingsToolStripMenuItem.Text = "HMI Settings"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(349, 6)
        '
        'RequestHMIFilesToolStripMenuItem
        '
        Me.RequestHMIFilesToolStripMenuItem.Name = "RequestHMIFilesToolStripMenuItem"
        Me.RequestHMIFilesToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.RequestHMIFilesToolStripMenuItem.Text = "Request HMI Files"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(349, 6)
        '
        'CreateInputControlsToolStripMenuItem
        '
        Me.CreateInputControlsToolStripMenuItem.Name = "CreateInputControlsToolStripMenuItem"
        Me.CreateInputControlsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.CreateInputControlsToolStripMenuItem.Text = "Create Input Controls"
        '
        'CreateOutputControlsToolStripMenuItem
        '
        Me.CreateOutputControlsToolStripMenuItem.Name = "CreateOutputControlsToolStripMenuItem"
        Me.CreateOutputControlsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.CreateOutputControlsToolStripMenuItem.Text = "Create Output Controls"
        '
        'CreateStepPanelsToolStripMenuItem
        '
        Me.CreateStepPanelsToolStripMenuItem.Name = "CreateStepPanelsToolStripMenuItem"
        Me.CreateStepPanelsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.CreateStepPanelsToolStripMenuItem.Text = "Create Step Panels"
        '
        'CreateWireTestToolStripMenuItem
        '
        Me.CreateWireTestToolStripMenuItem.Name = "CreateWireTestToolStripMenuItem"
        Me.CreateWireTestToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.CreateWireTestToolStripMenuItem.Text = "Create Wire Test"
        '
        'CreateCircuitPanelToolStripMenuItem
        '
        Me.CreateCircuitPanelToolStripMenuItem.Name = "CreateCircuitPanelToolStripMenuItem"
        Me.CreateCircuitPanelToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.CreateCircuitPanelToolStripMenuItem.Text = "Create Circuit Panels"
        '
        'ServiceModeGeneratorToolStripMenuItem
        '
        Me.ServiceModeGeneratorToolStripMenuItem.Name = "ServiceModeGeneratorToolStripMenuItem"
        Me.ServiceModeGeneratorToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.ServiceModeGeneratorToolStripMenuItem.Text = "Service Mode Generator"
        '
        'ProcessSwitchGeneratorToolStripMenuItem
        '
        Me.ProcessSwitchGeneratorToolStripMenuItem.Name = "ProcessSwitchGeneratorToolStripMenuItem"
        Me.ProcessSwitchGeneratorToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.ProcessSwitchGeneratorToolStripMenuItem.Text = "Process Switch Generator"
        '
        'ImportControlsToolStripMenuItem
        '
        Me.ImportControlsToolStripMenuItem.Name = "ImportControlsToolStripMenuItem"
        Me.ImportControlsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.ImportControlsToolStripMenuItem.Text = "Import Control(s)"
        '
        'ExportControlsToolStripMenuItem
        '
        Me.ExportControlsToolStripMenuItem.Name = "ExportControlsToolStripMenuItem"
        Me.ExportControlsToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.ExportControlsToolStripMenuItem.Text = "Export Control(s)"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(349, 6)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(352, 32)
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'mnuReprints
        '
        Me.mnuReprints.Name = "mnuReprints"
        Me.mnuReprints.Size = New System.Drawing.Size(105, 32)
        Me.mnuReprints.Text = "Reprints"
        Me.mnuReprints.Visible = False
        '
        'mnuIgnoreAllUpdates
        '
        Me.mnuIgnoreAllUpdates.Name = "mnuIgnoreAllUpdates"
        Me.mnuIgnoreAllUpdates.Size = New System.Drawing.Size(84, 24)
        Me.mnuIgnoreAllUpdates.Text = "Ignore All Updates"
        '
        'mnuIgnoreCurrentUpdate
        '
        Me.mnuIgnoreCurrentUpdate.Name = "mnuIgnoreCurrentUpdate"
        Me.mnuIgnoreCurrentUpdate.Size = New System.Drawing.Size(84, 24)
        Me.mnuIgnoreCurrentUpdate.Text = "Ignore Current Update"
        '
        'mnuApplyUpdate
        '
        Me.mnuApplyUpdate.Name = "mnuApplyUpdate"
        Me.mnuApplyUpdate.Size = New System.Drawing.Size(84, 24)
        Me.mnuApplyUpdate.Text = "Apply Current Update"
        '
        'mnuUpdateAvailable
        '
        Me.mnuUpdateAvailable.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuIgnoreAllUpdates, Me.mnuIgnoreCurrentUpdate, Me.mnuApplyUpdate})
        Me.mnuUpdateAvailable.Name = "mnuUpdateAvailable"
        Me.mnuUpdateAvailable.Size = New System.Drawing.Size(105, 32)
        Me.mnuUpdateAvailable.Text = "↪ Update Available"
        Me.mnuUpdateAvailable.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuUpdateAvailable.Visible = False
        '
        'mnuFluidCalibration
        '
        Me.mnuFluidCalibration.Name = "mnuFluidCalibration"
        Me.mnuFluidCalibration.Size = New System.Drawing.Size(182, 32)
        Me.mnuFluidCalibration.Text = "Fluid Calibration"
        Me.mnuFluidCalibration.Visible = False
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.TestToolStripMenuItem.Text = "Key Components"
        '
        'mnuContext
        '
        Me.mnuContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PuttingSomethingHereToolStripMenuItem})
        Me.mnuContext.Name = "ContextMenuStrip1"
        Me.mnuContext.Size = New System.Drawing.Size(233, 28)
        '
        'PuttingSomethingHereToolStripMenuItem
        '
        Me.PuttingSomethingHereToolStripMenuItem.Name = "PuttingSomethingHereToolStripMenuItem"
        Me.PuttingSomethingHereToolStripMenuItem.Size = New System.Drawing.Size(232, 24)
        Me.PuttingSomethingHereToolStripMenuItem.Text = "Putting something here"
        '
        'doMainScreen
        '
        Me.doMainScreen.ActivelyEditing = False
        Me.doMainScreen.Alignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.doMainScreen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.doMainScreen.BackColor = System.Drawing.Color.Transparent
        Me.doMainScreen.BackgroundColor = System.Drawing.Color.Silver
        Me.doMainScreen.DisplayBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.doMainScreen.Editing = False
        Me.doMainScreen.ForegroundColor = System.Drawing.SystemColors.ControlText
        Me.doMainScreen.InFront = True
        Me.doMainScreen.Location = New System.Drawing.Point(0, 58)
        Me.doMainScreen.Margin = New System.Windows.Forms.Padding(0)
        Me.doMainScreen.MinimumSize = New System.Drawing.Size(10, 10)
        Me.doMainScreen.Movable = True
        Me.doMainScreen.Name = "doMainScreen"
        Me.doMainScreen.ParentDisplayObject = Nothing
        Me.doMainScreen.Pastable = True
        Me.doMainScreen.Selected = DisplayObject.SelectedType.NotSelected
        Me.doMainScreen.Sizable = True
        Me.doMainScreen.Size = New System.Drawing.Size(795, 458)
        Me.doMainScreen.TabIndex = 1
        Me.doMainScreen.TakeParentColors = False
        Me.doMainScreen.TextFont = Nothing
        Me.doMainScreen.ZOrder = 0
        '
        'BeltadorStatusBar1
        '
        Me.BeltadorStatusBar1.ActivelyEditing = False
        Me.BeltadorStatusBar1.Alignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.BeltadorStatusBar1.AllowDrop = True
        Me.BeltadorStatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BeltadorStatusBar1.BackColor = System.Drawing.Color.Transparent
        Me.BeltadorStatusBar1.BackgroundColor = System.Drawing.Color.LightGray
        Me.BeltadorStatusBar1.DisplayBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BeltadorStatusBar1.Editing = False
        Me.BeltadorStatusBar1.ErrorBackGroundColor = System.Drawing.Color.DarkRed
        Me.BeltadorStatusBar1.ErrorForeGroundColor = System.Drawing.Color.LightYellow
        Me.BeltadorStatusBar1.ForegroundColor = System.Drawing.Color.Black
        Me.BeltadorStatusBar1.InFront = True
        Me.BeltadorStatusBar1.Location = New System.Drawing.Point(0, 27)
        Me.BeltadorStatusBar1.Margin = New System.Windows.Forms.Padding(0)
        Me.BeltadorStatusBar1.MinimumSize = New System.Drawing.Size(10, 10)
        Me.BeltadorStatusBar1.Movable = True
        Me.BeltadorStatusBar1.Name = "BeltadorStatusBar1"
        Me.BeltadorStatusBar1.NoticeBackGroundColor = System.Drawing.Color.LightGray
        Me.BeltadorStatusBar1.NoticeForeGroundColor = System.Drawing.Color.Black
        Me.BeltadorStatusBar1.ParentDisplayObject = Nothing
        Me.BeltadorStatusBar1.Pastable = True
        Me.BeltadorStatusBar1.PromptBackGroundColor = System.Drawing.Color.Blue
        Me.BeltadorStatusBar1.PromptForeGroundColor = System.Drawing.Color.White
        Me.BeltadorStatusBar1.Selected = DisplayObject.SelectedType.NotSelected
        Me.BeltadorStatusBar1.Sizable = True
        Me.BeltadorStatusBar1.Size = New System.Drawing.Size(795, 31)
        Me.BeltadorStatusBar1.TabIndex = 2
        Me.BeltadorStatusBar1.TakeParentColors = False
        Me.BeltadorStatusBar1.TextFont = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.BeltadorStatusBar1.ZOrder = 0
        '
        'LimitedText
        '
        Me.LimitedText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimitedText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LimitedText.Location = New System.Drawing.Point(620, 0)
        Me.LimitedText.Name = "LimitedText"
        Me.LimitedText.Size = New System.Drawing.Size(175, 28)
        Me.LimitedText.TabIndex = 4
        Me.LimitedText.Text = "Limited Functionality"
        Me.LimitedText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LimitedText.Visible = False
        '
        'LimitedIcon
        '
        Me.LimitedIcon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimitedIcon.BackColor = System.Drawing.SystemColors.Control
        Me.LimitedIcon.ForeColor = System.Drawing.Color.IndianRed
        Me.LimitedIcon.IconChar = FontAwesome.Sharp.IconChar.CircleExclamation
        Me.LimitedIcon.IconColor = System.Drawing.Color.IndianRed
        Me.LimitedIcon.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.LimitedIcon.IconSize = 24
        Me.LimitedIcon.Location = New System.Drawing.Point(590, 4)
        Me.LimitedIcon.Name = "LimitedIcon"
        Me.LimitedIcon.Size = New System.Drawing.Size(28, 24)
        Me.LimitedIcon.TabIndex = 3
        Me.LimitedIcon.TabStop = False
        Me.LimitedIcon.Visible = False
        '
        'ScreenshotToolStripMenuItem
        '
        Me.ScreenshotToolStripMenuItem.Image = CType(resources.GetObject("ScreenshotToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ScreenshotToolStripMenuItem.Name = "ScreenshotToolStripMenuItem"
        Me.ScreenshotToolStripMenuItem.Size = New System.Drawing.Size(291, 32)
        Me.ScreenshotToolStripMenuItem.Text = "Screenshot"
        '
        'ExitHMIToolStripMenuItem
        '
        Me.ExitHMIToolStripMenuItem.Image = CType(resources.GetObject("ExitHMIToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitHMIToolStripMenuItem.Name = "ExitHMIToolStripMenuItem"
        Me.ExitHMIToolStripMenuItem.Size = New System.Drawing.Size(291, 32)
        Me.ExitHMIToolStripMenuItem.Text = "Exit HMI"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(291, 32)
        Me.ExitToolStripMenuItem.Text = "Exit HMI and Engine"
        '
        'StartACycleToolStripMenuItem
        '
        Me.StartACycleToolStripMenuItem.Image = CType(resources.GetObject("StartACycleToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StartACycleToolStripMenuItem.Name = "StartACycleToolStripMenuItem"
        Me.StartACycleToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.StartACycleToolStripMenuItem.Text = "Start a Cycle"
        Me.StartACycleToolStripMenuItem.Visible = False
        '
        'RunThisModelToolStripMenuItem
        '
        Me.RunThisModelToolStripMenuItem.Image = CType(resources.GetObject("RunThisModelToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RunThisModelToolStripMenuItem.Name = "RunThisModelToolStripMenuItem"
        Me.RunThisModelToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.RunThisModelToolStripMenuItem.Text = "Run This Model"
        '
        'RecipesToolStripMenuItem
        '
        Me.RecipesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewRecipesToolStripMenuItem, Me.ViewRevisionsToolStripMenuItem})
        Me.RecipesToolStripMenuItem.Image = CType(resources.GetObject("RecipesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RecipesToolStripMenuItem.Name = "RecipesToolStripMenuItem"
        Me.RecipesToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.RecipesToolStripMenuItem.Text = "Recipes"
        '
        'ViewRecipesToolStripMenuItem
        '
        Me.ViewRecipesToolStripMenuItem.Name = "ViewRecipesToolStripMenuItem"
        Me.ViewRecipesToolStripMenuItem.Size = New System.Drawing.Size(239, 32)
        Me.ViewRecipesToolStripMenuItem.Text = "View Recipes"
        '
        'ViewRevisionsToolStripMenuItem
        '
        Me.ViewRevisionsToolStripMenuItem.Name = "ViewRevisionsToolStripMenuItem"
        Me.ViewRevisionsToolStripMenuItem.Size = New System.Drawing.Size(239, 32)
        Me.ViewRevisionsToolStripMenuItem.Text = "View Revisions"
        '
        'mnuKeyComponent
        '
        Me.mnuKeyComponent.Image = CType(resources.GetObject("mnuKeyComponent.Image"), System.Drawing.Image)
        Me.mnuKeyComponent.Name = "mnuKeyComponent"
        Me.mnuKeyComponent.Size = New System.Drawing.Size(310, 32)
        Me.mnuKeyComponent.Text = "Key Component"
        '
        'RunHistoryToolStripMenuItem
        '
        Me.RunHistoryToolStripMenuItem.Image = CType(resources.GetObject("RunHistoryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RunHistoryToolStripMenuItem.Name = "RunHistoryToolStripMenuItem"
        Me.RunHistoryToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.RunHistoryToolStripMenuItem.Text = "Run History"
        '
        'SnifferHistoryToolStripMenuItem
        '
        Me.SnifferHistoryToolStripMenuItem.Image = CType(resources.GetObject("SnifferHistoryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SnifferHistoryToolStripMenuItem.Name = "SnifferHistoryToolStripMenuItem"
        Me.SnifferHistoryToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.SnifferHistoryToolStripMenuItem.Text = "Sniffer History"
        '
        'ManualOperationsToolStripMenuItem
        '
        Me.ManualOperationsToolStripMenuItem.Image = CType(resources.GetObject("ManualOperationsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ManualOperationsToolStripMenuItem.Name = "ManualOperationsToolStripMenuItem"
        Me.ManualOperationsToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.ManualOperationsToolStripMenuItem.Text = "Manual Operations"
        '
        'AnalogCalibrationsToolStripMenuItem
        '
        Me.AnalogCalibrationsToolStripMenuItem.Image = CType(resources.GetObject("AnalogCalibrationsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnalogCalibrationsToolStripMenuItem.Name = "AnalogCalibrationsToolStripMenuItem"
        Me.AnalogCalibrationsToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.AnalogCalibrationsToolStripMenuItem.Text = "Analog Calibrations"
        '
        'EnvironmentSettingsToolStripMenuItem
        '
        Me.EnvironmentSettingsToolStripMenuItem.Image = CType(resources.GetObject("EnvironmentSettingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EnvironmentSettingsToolStripMenuItem.Name = "EnvironmentSettingsToolStripMenuItem"
        Me.EnvironmentSettingsToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.EnvironmentSettingsToolStripMenuItem.Text = "Environment Settings"
        '
        'ViewDocumentationToolStripMenuItem
        '
        Me.ViewDocumentationToolStripMenuItem.Image = CType(resources.GetObject("ViewDocumentationToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ViewDocumentationToolStripMenuItem.Name = "ViewDocumentationToolStripMenuItem"
        Me.ViewDocumentationToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.ViewDocumentationToolStripMenuItem.Text = "View Documentation"
        '
        'SecurityToolStripMenuItem
        '
        Me.SecurityToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoginToolStripMenuItem, Me.LogoutToolStripMenuItem})
        Me.SecurityToolStripMenuItem.Image = CType(resources.GetObject("SecurityToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SecurityToolStripMenuItem.Name = "SecurityToolStripMenuItem"
        Me.SecurityToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.SecurityToolStripMenuItem.Text = "Security"
        '
        'LoginToolStripMenuItem
        '
        Me.LoginToolStripMenuItem.Name = "LoginToolStripMenuItem"
        Me.LoginToolStripMenuItem.Size = New System.Drawing.Size(164, 32)
        Me.LoginToolStripMenuItem.Text = "Login"
        '
        'LogoutToolStripMenuItem
        '
        Me.LogoutToolStripMenuItem.Name = "LogoutToolStripMenuItem"
        Me.LogoutToolStripMenuItem.Size = New System.Drawing.Size(164, 32)
        Me.LogoutToolStripMenuItem.Text = "Logout"
        '
        'ShowBeltadorEngineToolStripMenuItem
        '
        Me.ShowBeltadorEngineToolStripMenuItem.Image = CType(resources.GetObject("ShowBeltadorEngineToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ShowBeltadorEngineToolStripMenuItem.Name = "ShowBeltadorEngineToolStripMenuItem"
        Me.ShowBeltadorEngineToolStripMenuItem.Size = New System.Drawing.Size(310, 32)
        Me.ShowBeltadorEngineToolStripMenuItem.Text = "Show Beltador Engine"
        '
        'mnuWipeAllCycles
        '
        Me.mnuWipeAllCycles.Image = CType(resources.GetObject("mnuWipeAllCycles.Image"), System.Drawing.Image)
        Me.mnuWipeAllCycles.Name = "mnuWipeAllCycles"
        Me.mnuWipeAllCycles.Size = New System.Drawing.Size(310, 32)
        Me.mnuWipeAllCycles.Text = "Wipe All Cycle States"
        '
        'TagViewerToolStripMenuItem1
        '
        Me.TagViewerToolStripMenuItem1.Image = CType(resources.GetObject("TagViewerToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.TagViewerToolStripMenuItem1.Name = "TagViewerToolStripMenuItem1"
        Me.TagViewerToolStripMenuItem1.Size = New System.Drawing.Size(310, 32)
        Me.TagViewerToolStripMenuItem1.Text = "Tag Viewer"
        '
        'mnuDiagnostics
        '
        Me.mnuDiagnostics.Image = CType(resources.GetObject("mnuDiagnostics.Image"), System.Drawing.Image)
        Me.mnuDiagnostics.Name = "mnuDiagnostics"
        Me.mnuDiagnostics.Size = New System.Drawing.Size(310, 32)
        Me.mnuDiagnostics.Text = "Diagnostics"
        '
        'mnuSnifferTestEditor
        '
        Me.mnuSnifferTestEditor.Image = CType(resources.GetObject("mnuSnifferTestEditor.Image"), System.Drawing.Image)
        Me.mnuSnifferTestEditor.Name = "mnuSnifferTestEditor"
        Me.mnuSnifferTestEditor.Size = New System.Drawing.Size(310, 32)
        Me.mnuSnifferTestEditor.Text = "Sniffer Tests"
        '
        'EditModeToolStripMenuItem
        '
        Me.EditModeToolStripMenuItem.Image = CType(resources.GetObject("EditModeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EditModeToolStripMenuItem.Name = "EditModeToolStripMenuItem"
        Me.EditModeToolStripMenuItem.Size = New System.Drawing.Size(255, 32)
        Me.EditModeToolStripMenuItem.Text = "Edit Mode"
        '
        'ServiceModeToolStripMenuItem
        '
        Me.ServiceModeToolStripMenuItem.Image = CType(resources.GetObject("ServiceModeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ServiceModeToolStripMenuItem.Name = "ServiceModeToolStripMenuItem"
        Me.ServiceModeToolStripMenuItem.Size = New System.Drawing.Size(255, 32)
        Me.ServiceModeToolStripMenuItem.Text = "To Service Mode"
        '
        'LoadScreenToolStripMenuItem
        '
        Me.LoadScreenToolStripMenuItem.Image = CType(resources.GetObject("LoadScreenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LoadScreenToolStripMenuItem.Name = "LoadScreenToolStripMenuItem"
        Me.LoadScreenToolStripMenuItem.Size = New System.Drawing.Size(255, 32)
        Me.LoadScreenToolStripMenuItem.Text = "Change Screen"
        '
        'RecordScreenToolStripMenuItem
        '
        Me.RecordScreenToolStripMenuItem.Image = CType(resources.GetObject("RecordScreenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RecordScreenToolStripMenuItem.Name = "RecordScreenToolStripMenuItem"
        Me.RecordScreenToolStripMenuItem.Size = New System.Drawing.Size(255, 32)
        Me.RecordScreenToolStripMenuItem.Text = "Record Screen"
        '
        'CaptureDataToolStripMenuItem
        '
        Me.CaptureDataToolStripMenuItem.Image = My.Resources.Resources.play_flat
        Me.CaptureDataToolStripMenuItem.Name = "CaptureDataToolStripMenuItem"
        Me.CaptureDataToolStripMenuItem.Size = New System.Drawing.Size(255, 32)
        Me.CaptureDataToolStripMenuItem.Text = "Capture Data"
        '
        'SpaceEvenly
        '
        Me.SpaceEvenly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParentalToolStripMenuItem, Me.SelectiveToolStripMenuItem})
        Me.SpaceEvenly.Name = "SpaceEvenly"
        Me.SpaceEvenly.Size = New System.Drawing.Size(352, 32)
        Me.SpaceEvenly.Text = "Space Evenly"
        '
        'ParentalToolStripMenuItem
        '
        Me.ParentalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HorizontalToolStripMenuItem, Me.VerticalToolStripMenuItem})
        Me.ParentalToolStripMenuItem.Name = "ParentalToolStripMenuItem"
        Me.ParentalToolStripMenuItem.Size = New System.Drawing.Size(224, 32)
        Me.ParentalToolStripMenuItem.Text = "Parental"
        '
        'SelectiveToolStripMenuItem
        '
        Me.SelectiveToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HorizontalToolStripMenuItem1, Me.VerticalToolStripMenuItem1})
        Me.SelectiveToolStripMenuItem.Name = "SelectiveToolStripMenuItem"
        Me.SelectiveToolStripMenuItem.Size = New System.Drawing.Size(224, 32)
        Me.SelectiveToolStripMenuItem.Text = "Selective"
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(224, 32)
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'VerticalToolStripMenuItem
        '
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Size = New System.Drawing.Size(224, 32)
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        '
        'HorizontalToolStripMenuItem1
        '
        Me.HorizontalToolStripMenuItem1.Name = "HorizontalToolStripMenuItem1"
        Me.HorizontalToolStripMenuItem1.Size = New System.Drawing.Size(224, 32)
        Me.HorizontalToolStripMenuItem1.Text = "Horizontal"
        '
        'VerticalToolStripMenuItem1
        '
        Me.VerticalToolStripMenuItem1.Name = "VerticalToolStripMenuItem1"
        Me.VerticalToolStripMenuItem1.Size = New System.Drawing.Size(224, 32)
        Me.VerticalToolStripMenuItem1.Text = "Vertical"
        '
        'frmMainScreen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(795, 518)
        Me.ControlBox = False
        Me.Controls.Add(Me.LimitedText)
        Me.Controls.Add(Me.LimitedIcon)
        Me.Controls.Add(Me.doMainScreen)
        Me.Controls.Add(Me.BeltadorStatusBar1)
        Me.Controls.Add(Me.MainMenuStrip)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmMainScreen"
        Me.Opacity = 0.0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "SeldaVex"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainMenuStrip.ResumeLayout(False)
        Me.MainMenuStrip.PerformLayout()
        Me.mnuContext.ResumeLayout(False)
        CType(Me.LimitedIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
