' Backs a form for editing a print layout held in a DataSet, with a data path stored alongside it.
' Assigning LayoutDataset also keeps a copy of the dataset. On closing, the current dataset's XML
' is compared with that copy to decide whether to offer a save. A dataset and path can also arrive
' through ProcessEvent, which stores them and refills the layouts through FillLayouts. A 200 ms
' thread-pool timer mirrors the screen cursor position into lblLocation.
Imports BeltadorGlobal
Imports SeldaVex
Imports MeldeNor
Imports BeltadorManualOperations
Imports MibeNix
Imports System.Timers

Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    Friend WithEvents doLayout As SeldaVex.DisplayObject
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents lvShapes As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlShapeInsideColor As System.Windows.Forms.Panel
    Friend WithEvents pnlShapeBorderColor As System.Windows.Forms.Panel
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents udBorderWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents mnuImageObject As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPrintMapping As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents udDPI As System.Windows.Forms.NumericUpDown
    Friend WithEvents mnuCopyLayout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparatorToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents udForcedHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents cmdSetDefaultHeight As System.Windows.Forms.Button
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmdCloneSelected As System.Windows.Forms.Button
    Friend WithEvents cmdTextUp As System.Windows.Forms.Button
    Friend WithEvents cmdTextDown As System.Windows.Forms.Button
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents txtRevision As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TypeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TitleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdTemplates As System.Windows.Forms.Button
    Friend WithEvents SerialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private ControlHandler As SeldaVex.ControlHandler
    Private sDataPath As String
    Private dsPrintLayout As DataSet
    ''' <summary>
    ''' Snapshot taken when LayoutDataset is assigned; FormClosing treats any difference in GetXml
    ''' between it and dsPrintLayout as unsaved changes.
    ''' </summary>
    Private dsPrintLayout_Original As DataSet

    ''' <summary>
    ''' Carries the sender, a dataset and its data path, the same three values ProcessEvent accepts.
    ''' </summary>
    Public Event PrintLayout_Dataset_Accepted As PrintLayout_Dataset_AcceptedEventHandler
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsPrintLayout As DataSet, ByVal sDataPath As String)
        RaiseEvent PrintLayout_Dataset_Accepted(sender, dsPrintLayout, sDataPath)
    End Sub
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsPrintLayout As DataSet, ByVal sDataPath As String)
        ' Only the working dataset is replaced here, so the snapshot from the last LayoutDataset
        ' assignment stays the baseline for the closing check.
        Me.dsPrintLayout = dsPrintLayout
        Me.sDataPath = sDataPath
        FillLayouts()
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread rather than the UI thread, so the
    ''' handler has to marshal any control access.
    ''' </summary>
    Private WithEvents LocationTimer As New Timers.Timer(200)
    Private Sub SetLocation(ByVal sender As System.Object, ByVal e As ElapsedEventArgs) Handles LocationTimer.Elapsed
        ' Stopping first keeps a slow tick from overlapping the next one; the timer is started
        ' again only after the label update has been queued.
        LocationTimer.Stop()
        If Not Disposing Then
            ' BeginInvoke needs a window handle, so ticks that come before the handle exists skip
            ' the update but still reschedule.
            If IsHandleCreated Then
                BeginInvoke(Sub() lblLocation.Text = Cursor.Position.ToString)
            End If
            ' Not restarting while Disposing is what ends the polling loop when the form is torn
            ' down.
            LocationTimer.Start()
        End If
    End Sub

    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(value As String)
            sDataPath = value
        End Set
    End Property

    Public Property LayoutDataset As DataSet
        Get
            Return dsPrintLayout
        End Get
        Set(value As DataSet)
            dsPrintLayout = value
            ' value must not be Nothing, since Copy is called on it; the copy holds both schema
            ' and data, so later edits to dsPrintLayout do not reach it.
            dsPrintLayout_Original = dsPrintLayout.Copy
        End Set
    End Property

    ''' <summary>
    ''' Clean up functions when layout screen is closing
    ''' </summary>
    Private Sub AdministrationPrintLayout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Detaches the layout display object from the handler before the handler reference is
        ' dropped.
        ControlHandler.Remove(doLayout)
        ControlHandler = Nothing
    End Sub
    Private Sub AdministrationPrintLayout_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Both datasets must be set by this point, or GetXml throws. Comparing the serialized XML
        ' catches changed values as well as added or removed rows.
        If dsPrintLayout.GetXml <> dsPrintLayout_Original.GetXml Then
            ' Yes saves and then closes (a failed save keeps the form open). No closes without
            ' saving. Cancel keeps the form open.
            Select Case MsgBox("Layout information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case = MsgBoxResult.Yes
                    SaveData()
                    ' A save counts as successful only when it leaves the working dataset's XML
                    ' equal to the snapshot.
                    If dsPrintLayout.GetXml <> dsPrintLayout_Original.GetXml Then e.Cancel = True
                Case = MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub
End Class
