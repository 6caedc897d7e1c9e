' Lays out captured controls and records snapshots of the screen. Captured controls are spaced
' inside their parent or aligned to the master captured control, and the move methods first record
' a labeled snapshot of the screen. The snapshot comes from GenerateScreenDataSet, which walks the
' display-object tree from the master form and merges each object's saved tables into one DataSet
' named "Screen". CacheScreenData keeps the newest five snapshots in CachedDataSet, guarded by
' CacheLock. The text-rendering helpers walk the managed controls and their child controls to set
' paint styles and force repaints.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Threading
Imports TelraNix
Imports BeltadorData
Imports CalveVel
Imports SeldaVex.Styling
Imports BeltadorCommunications
Imports BeltadorGlobal
Imports BelvaZa
Imports BeltadorLog
Imports BeltadorMessaging
Imports TormeMex
Imports BeltadorTag
Imports System.Drawing.Text
Imports System.Net.NetworkInformation
Imports Newtonsoft.Json.Linq
Imports MibeNix
Imports DataservAnalytics
Imports CytaLio
Imports BeltadorLookup

Partial Public Class ControlHandler

    ''' <summary>
    ''' Selectively evenly spaces selected controls - analogous to distribute vertically in Visio
    ''' </summary>
    Public Sub SelectiveVerticalSpaceEvenly()

        ' The snapshot is taken before any location changes, so the cached copy holds the layout
        ' as it was before the move.
        CacheScreenData("Selective Evenly Vertical")

        Dim sideMargin As String = InputBox("Enter uniform top/bottom margin (leave blank for default spacing):", "Side Margin")
        Dim marginValue As Integer = 0
        ' A blank or non-numeric entry leaves marginSet False and selects default spacing, while
        ' an entry of "0" counts as a set margin of zero.
        Dim marginSet As Boolean = Integer.TryParse(sideMargin, marginValue)

        Dim controlList As BindingList(Of DisplayObject) = CaptureControlList

        If controlList.Count > 0 Then
            ' Only the first control's parent height is used, so every captured control is spaced
            ' as if it sat in that parent.
            Dim parentHeight As Integer = controlList(0).ParentDisplayObject.Height
            Dim totalHeight As Integer = controlList.Sum(Function(item) item.Height)

            If marginSet Then
                ' Apply uniform margin logic
                Dim gaps As Integer = controlList.Count - 1
                ' Example: parent 300, three controls of height 50 and margin 10 give
                ' availableSpace 130 and spacing 65, so the tops are 10, 125 and 240 and the last
                ' bottom is 290. If the controls are taller than the parent, this value goes
                ' negative and the controls overlap.
                Dim availableSpace As Integer = parentHeight - totalHeight - (2 * marginValue)
                ' With a single control there are no gaps, so it is simply placed at the margin.
                Dim spacing As Integer = If(gaps > 0, availableSpace \ gaps, 0)

                Dim currentY As Integer = marginValue
                ' Controls are stacked in capture-list order, not sorted by their current Y.
                For Each control As DisplayObject In controlList
                    control.Location = New Point(control.Location.X, currentY)
                    currentY += control.Height + spacing
                Next
            Else
                ' Apply default-margin logic
                Dim totalMargin As Integer = parentHeight - totalHeight
                ' One division more than there are controls, so equal gaps sit above the first
                ' control, between controls and below the last.
                Dim divisions As Integer = controlList.Count + 1
                Dim defaultMargin As Integer = totalMargin \ divisions
                Dim remainder As Integer = totalMargin Mod divisions
                ' Example: parent 300 with three controls of height 50 gives totalMargin 150,
                ' defaultMargin 37, remainder 2 and startY 38, so the tops are 38, 125 and 212,
                ' leaving 38 below.
                Dim startY As Integer = defaultMargin + remainder \ 2

                Dim currentY As Integer = startY
                For Each control As DisplayObject In controlList
                    control.Location = New Point(control.Location.X, currentY)
                    currentY += control.Height + defaultMargin
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' aligns all selected controls to the first captured control
    ''' </summary>
    ''' <param name="opts"></param>
    Public Sub AlignControls(opts As AlignOptions)
        ' A snapshot is recorded before any control is moved.
        CacheScreenData("Align Control(s)")
        For Each ctrlItem In CaptureControlList
            ' Flags can be combined; if both Top and Bottom are set, the Bottom step runs later
            ' and wins, and Right likewise wins over Left.
            If ((opts And AlignOptions.Top) <> 0) Then
                ctrlItem.Location = New Point(ctrlItem.Location.X, MasterCaptureControl.Location.Y)
            End If
            If ((opts And AlignOptions.Bottom) <> 0) Then
                ' Matches bottom edges: master Y 100 with height 40 and a control of height 20
                ' gives Y 120.
                ctrlItem.Location = New Point(ctrlItem.Location.X, MasterCaptureControl.Location.Y + (MasterCaptureControl.Height - ctrlItem.Height))
            End If
            If ((opts And AlignOptions.Left) <> 0) Then
                ctrlItem.Location = New Point(MasterCaptureControl.Location.X, ctrlItem.Location.Y)
            End If
            If ((opts And AlignOptions.Right) <> 0) Then
                ctrlItem.Location = New Point(MasterCaptureControl.Location.X + (MasterCaptureControl.Width - ctrlItem.Width), ctrlItem.Location.Y)
            End If
        Next
    End Sub

    ''' <summary>
    ''' sets all captured controls style class to the style of the first captured selection
    ''' </summary>
    Public Sub PropagateCssStyle()
        ' No snapshot is cached here, unlike the two layout methods above.
        For Each ctrlItem In CaptureControlList
            ctrlItem.StyleName = MasterCaptureControl.StyleName
        Next
        ' The style sheet is reread only after every captured control has its new style name.
        StyleManager.ReadStyleSheet()
    End Sub


    ''' <summary>
    ''' Optimize text rendering for better quality and clarity
    ''' </summary>
    Private Sub OptimizeScaledTextRendering()
        ' Any exception ends the whole pass silently, so controls after the failing one are not
        ' processed.
        Try
            For Each dObj As DisplayObject In ManagedControls.Values
                ' Disposed objects and objects without a window handle are skipped.
                If dObj Is Nothing OrElse dObj.IsDisposed OrElse Not dObj.IsHandleCreated Then
                    Continue For
                End If
                If TypeOf dObj Is BeltadorLabel Then
                    Dim label As BeltadorLabel = CType(dObj, BeltadorLabel)
                    ' Labels narrower than 50 or wider than 500, or shorter than 15 or taller than
                    ' 200, get AutoSizeFont turned on; labels inside those ranges keep their
                    ' current setting, yet every live label is repainted.
                    If label.Width < 50 OrElse label.Height < 15 OrElse label.Width > 500 OrElse label.Height > 200 Then
                        label.AutoSizeFont = True
                    End If
                    label.ForceUpdateDisplay()
                End If

                ' Ensure all controls within this panel have proper text rendering
                If Not dObj.GetDisplayPanel Is Nothing Then
                    ' Every control on the object's display panel is handed to the recursive
                    ' helper, whatever its type.
                    For Each ctrl As Control In dObj.GetDisplayPanel.Controls
                        OptimizeTextRenderingForControl(ctrl)
                    Next
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Apply text rendering optimizations to a specific control
    ''' </summary>
    Private Sub OptimizeTextRenderingForControl(control As Control)
        If control Is Nothing OrElse control.IsDisposed Then Return

        ' An exception stops the rest of this control's subtree without being reported.
        Try
            ' Handle different control types
            If TypeOf control Is Label Then
                Dim label As Label = CType(control, Label)

                ' Prevent flickering by configuring control styles ONCE
                ' Use reflection to call SetStyle (it's protected in Control class)
                Dim setStyleMethod = control.GetType().GetMethod("SetStyle",
                    Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                ' SetStyle is protected on Control, so it is looked up by reflection among
                ' non-public instance methods; if the lookup finds nothing, the style step is
                ' skipped.
                If setStyleMethod Is Nothing = False Then
                    ' Turns on both AllPaintingInWmPaint and OptimizedDoubleBuffer together.
                    setStyleMethod.Invoke(control, New Object() {
                        ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True})
                End If

                ' Force a single clean repaint
                control.Invalidate()

            ElseIf TypeOf control Is Button Then
                ' Buttons and text boxes are only invalidated, with no style change.
                control.Invalidate()
            ElseIf TypeOf control Is TextBox Then
                control.Invalidate()
            End If

            ' Process all child controls recursively
            For Each childCtrl As Control In control.Controls
                ' Recursion reaches every descendant, not only labels, buttons and text boxes.
                OptimizeTextRenderingForControl(childCtrl)
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' general method to cache components for the control changes view
    ''' </summary>
    ''' <param name="doText"></param>
    Public Shared Async Sub CacheScreenData(doText As String)
        ' TryEnter does not wait, so if another snapshot holds the lock, this call records
        ' nothing. Being Async Sub, callers continue without waiting for the snapshot.
        If frmMainScreen.Exists() AndAlso Monitor.TryEnter(CacheLock) Then
            Try
                Try
                    ' Each entry pairs the action label with the generated DataSet; if generation
                    ' throws, nothing is added.
                    CachedDataSet.AddLast(New Tuple(Of String, DataSet)(doText, Await GetInstance.GenerateScreenDataSet()))
                    ' Only the five newest snapshots are kept, and the oldest is dropped first.
                    If CachedDataSet.Count > 5 Then
                        CachedDataSet.RemoveFirst()
                    End If
                Catch ex As Exception
                End Try
            Finally
                Monitor.Pulse(CacheLock)
                Monitor.Exit(CacheLock)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the screen's controls with the HMI settings into the screen file (the old copy goes to
    ''' Backup) and sends it to the engine. OK when written; Cancel, after the error is shown, when not.
    ''' </summary>
    Public Function SaveToFileStream(screenName As String, screen As DataSet, hmiSettings As DataTable, comment As String, version As String) As Task(Of DialogResult)
        Try
            ' The screen is copied so the caller's DataSet is not altered. The settings table is
            ' also copied, because an ADO.NET table can belong to only one DataSet.
            Dim file As DataSet = screen.Copy()
            file.Tables.Add(hmiSettings.Copy())
            ' The file content is the XML of the combined DataSet; the comment argument is not
            ' written.
            FileHandler.getInstance.WriteFile(screenName, file.GetXml())
            ' The work runs synchronously, and the result is wrapped in a completed task.
            Return Task.FromResult(DialogResult.OK)
        Catch ex As Exception
            ' The error text carries the screen name, the version and the exception message.
            Dim message As New BeltadorMessaging.MessageDisplay("Screen Not Saved", $"Screen '{screenName}' (version {version}) could not be saved: {ex.Message}", BeltadorMessaging.Theme.Themes.Error)
            Return Task.FromResult(DialogResult.Cancel)
        End Try
    End Function

#Region "Transform Graphics"

    Public Async Function GenerateScreenDataSet() As Task(Of DataSet)
        ' The parameterless overload starts the walk at the master form.
        Return Await Me.GenerateScreenDataSet(Me.frmMasterForm)
    End Function
    Public Async Function GenerateScreenDataSet(dObj As DisplayObject) As Task(Of DataSet)
        Dim result As New DataSet
        result.DataSetName = "Screen"
        Dim isFormObject = dObj Is Me.frmMasterForm
        ' Objects whose name contains PROGRAMMED_DO add no table of their own, but their children
        ' are still walked.
        Dim isProgrammedDO = dObj.Name.Contains("PROGRAMMED_DO")

        If Not isFormObject AndAlso Not isProgrammedDO Then
            ' The master form adds no table of its own; its data goes into doMainScreen and
            ' doStatusBar instead.
            result.Tables.Add(dObj.Save)
        End If

        If isFormObject Then
            result.Tables.Add("doMainScreen")
            result.Tables("doMainScreen").Columns.Add("Color")
            Dim righ = result.Tables("doMainScreen").NewRow
            ' Colors are stored as ARGB integers.
            righ.SetField(Of Integer)("Color", Me.frmMasterForm.BackgroundColor.ToArgb)
            result.Tables("doMainScreen").Rows.Add(righ)

            result.Tables.Add("doStatusBar")
            result.Tables("doStatusBar").Columns.Add("NoticeBackColor")
            result.Tables("doStatusBar").Columns.Add("NoticeForeColor")
            result.Tables("doStatusBar").Columns.Add("PromptBackColor")
            result.Tables("doStatusBar").Columns.Add("PromptForeColor")
            result.Tables("doStatusBar").Columns.Add("ErrorBackColor")
            result.Tables("doStatusBar").Columns.Add("ErrorForeColor")
            result.Tables("doStatusBar").Columns.Add("TextFont")
            Dim rowStatusBar = result.Tables("doStatusBar").NewRow
            rowStatusBar.SetField(Of Integer)("NoticeBackColor", frmMainScreen.getInstance.BeltadorStatusBar1.NoticeBackGroundColor.ToArgb)
            rowStatusBar.SetField(Of Integer)("NoticeForeColor", frmMainScreen.getInstance.BeltadorStatusBar1.NoticeForeGroundColor.ToArgb)
            rowStatusBar.SetField(Of Integer)("PromptBackColor", frmMainScreen.getInstance.BeltadorStatusBar1.PromptBackGroundColor.ToArgb)
            rowStatusBar.SetField(Of Integer)("PromptForeColor", frmMainScreen.getInstance.BeltadorStatusBar1.PromptForeGroundColor.ToArgb)
            rowStatusBar.SetField(Of Integer)("ErrorBackColor", frmMainScreen.getInstance.BeltadorStatusBar1.ErrorBackGroundColor.ToArgb)
            rowStatusBar.SetField(Of Integer)("ErrorForeColor", frmMainScreen.getInstance.BeltadorStatusBar1.ErrorForeGroundColor.ToArgb)
            ' The status bar font is stored as the string produced by SerializeFont.
            rowStatusBar.SetField(Of String)("TextFont", ControlHandler.SerializeFont(frmMainScreen.getInstance.BeltadorStatusBar1.TextFont))
            result.Tables("doStatusBar").Rows.Add(rowStatusBar)
        End If

        ' Controls that are neither DisplayObjects nor TabControls are ignored.
        For Each c As Control In dObj.GetDisplayPanel.Controls
            If TypeOf c Is DisplayObject Then
                ' Merge folds each child's tables into the result, so tables with the same name
                ' are combined rather than added twice.
                result.Merge(Await Me.GenerateScreenDataSet(CType(c, DisplayObject)))
            ElseIf TypeOf c Is TabControl Then
                Dim tabCtrl As TabControl = CType(c, TabControl)
                For Each tabp As TabPage In tabCtrl.TabPages
                    ' Each tab page must hold exactly one DisplayObject. Otherwise the throw
                    ' aborts the whole generation, which CacheScreenData then swallows.
                    If tabp.Controls.Count = 1 AndAlso TypeOf tabp.Controls(0) Is DisplayObject Then
                        result.Merge(Await GenerateScreenDataSet(CType(tabp.Controls(0), DisplayObject)))
                    Else
                        Throw New Exception("A Control Got Added Improperly to a BeltadorTabPanel!")
                    End If
                Next
            End If
        Next


        Return result
    End Function

#End Region

End Class
