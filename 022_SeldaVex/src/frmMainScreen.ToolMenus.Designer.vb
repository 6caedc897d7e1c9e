Partial Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

    Friend WithEvents LoadScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TagViewerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ShowBeltadorEngineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StartACycleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewDocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDiagnostics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKeyComponent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SecurityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReprints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdateAvailable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIgnoreAllUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIgnoreCurrentUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuApplyUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateInputControlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateOutputControlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RequestHMIFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnalogCalibrationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateStepPanelsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScaleCurrentScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToCurrentResolutionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByFactorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunThisModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWipeAllCycles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FitToGridToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As ToolStripSeparator
    Friend WithEvents RecordScreenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CreateWireTestToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents RemoveAllBordersToolStripMenuItem As ToolStripMenuItem
End Class
