' Rebuilds the display screen from a DataSet and manages the edit-mode mouse and key wiring of its
' display objects. LoadScreenFromDataSet applies form and status bar styling, then turns each
' "DisplayObject" row into a control by reflecting on a SeldaVex type's shared CreationFields and
' Create methods. Both lookups are cached across calls in methods and CreateDictionary. Status bar
' fonts travel as text through SerializeFont and DeserializeFont. AddEditEvents and
' RemoveEditEvents attach and detach the same four mouse handlers, SetToEdit applies the attach
' side to the master form and every managed control, and work on controls is first marshalled to
' their UI thread.
Option Explicit On

Imports MeldeNor
Imports BeltadorData
Imports BeltadorDisplayScripting
Imports BeltadorDisplays
Imports BeltadorLogging
Imports MibeNix.FormValidation
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Reflection
Imports System.Globalization
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports SeldaVex.Styling
Imports System.Text.RegularExpressions
Imports TelraNix
Imports AlveZa.Redirect

Partial Public Class ControlHandler

    ''' <summary>
    ''' Loads screen rows either as a replacement screen (fileload) or as additions to the current
    ''' one. When called off the UI thread it queues itself with BeginInvoke and returns at once, so
    ''' the caller cannot assume the load has finished. Rows whose parent differs from the first
    ''' row's parent are never selected, even when selectadded is True.
    ''' </summary>
    Public Sub LoadScreenFromDataSet(screenset As DataSet, Optional fileload As Boolean = False, Optional selectadded As Boolean = False, Optional CreateUndoState As Boolean = False)

        If frmMasterForm.InvokeRequired Then
            frmMasterForm.BeginInvoke(Sub(ss As DataSet, fl As Boolean, sa As Boolean, ud As Boolean) LoadScreenFromDataSet(ss, fl, sa, ud), screenset, fileload, selectadded, CreateUndoState)
            Exit Sub
        End If

        Try
            ' A failure in the style sheet or the stored color is swallowed, so the screen still
            ' loads with the current background.
            SeldaVex.Styling.StyleManager.ReadStyleSheet()
            If screenset.Tables.Contains("doMainScreen") AndAlso screenset.Tables("doMainScreen").Columns.Contains("Color") AndAlso screenset.Tables("doMainScreen").Rows.Count > 0 AndAlso Not IsDBNull(screenset.Tables("doMainScreen").Rows(0)("Color")) Then
                ' The stored value is a packed ARGB integer; for example -16777216 gives opaque
                ' black.
                frmMasterForm.BackgroundColor = Color.FromArgb(CInt(screenset.Tables("doMainScreen").Rows(0)("Color")))
            End If
        Catch ex As Exception
        End Try

        ' Edit mode is held off while controls are created and put back on every exit path below,
        ' including both early exits and the Finally.
        Dim wasEditMode As Boolean = Me.EditMode
        Me.EditMode = False
        Try
            ' Only NoticeBackColor and TextFont are checked. If another color column is missing or
            ' null, reading or casting it throws, the Catch swallows it, and the colors already
            ' assigned stay applied.
            If screenset.Tables.Contains("doStatusBar") AndAlso screenset.Tables("doStatusBar").Columns.Contains("NoticeBackColor") AndAlso screenset.Tables("doStatusBar").Rows.Count > 0 AndAlso Not IsDBNull(screenset.Tables("doStatusBar").Rows(0)("NoticeBackColor")) AndAlso screenset.Tables("doStatusBar").Columns.Contains("TextFont") Then
                frmMainScreen.getInstance.BeltadorStatusBar1.NoticeBackGroundColor = Color.FromArgb(CInt(screenset.Tables("doStatusBar").Rows(0)("NoticeBackColor")))
                frmMainScreen.getInstance.BeltadorStatusBar1.NoticeForeGroundColor = Color.FromArgb(CInt(screenset.Tables("doStatusBar").Rows(0)("NoticeForeColor")))
                frmMainScreen.getInstance.BeltadorStatusBar1.PromptBackGroundColor = Color.FromArgb(CInt(screenset.Tables("doStatusBar").Rows(0)("PromptBackColor")))
                frmMainScreen.getInstance.BeltadorStatusBar1.PromptForeGroundColor = Color.FromArgb(CInt(screenset.Tables("doStatusBar").Rows(0)("PromptForeColor")))
                frmMainScreen.getInstance.BeltadorStatusBar1.ErrorBackGroundColor = Color.FromArgb(CInt(screenset.Tables("doStatusBar").Rows(0)("ErrorBackColor")))
                frmMainScreen.getInstance.BeltadorStatusBar1.ErrorForeGroundColor = Color.FromArgb(CInt(screenset.Tables("doStatusBar").Rows(0)("ErrorForeColor")))
                ' TextFont is stored in the "Name,Size,Style" text form that DeserializeFont
                ' reads.
                frmMainScreen.getInstance.BeltadorStatusBar1.TextFont = DeserializeFont(CStr(screenset.Tables("doStatusBar").Rows(0)("TextFont")))
            End If
        Catch ex As Exception
        End Try

        Try
            ' DataSet.Tables returns Nothing for an absent table, so a set without DisplayObject
            ' rows changes only the styling.
            If screenset.Tables("DisplayObject") Is Nothing OrElse screenset.Tables("DisplayObject").Rows.Count < 1 Then
                If Me.EditMode <> wasEditMode Then Me.EditMode = wasEditMode
                Exit Sub
            End If
        Catch ex As Exception
            If Me.EditMode <> wasEditMode Then Me.EditMode = wasEditMode
            Exit Sub
        End Try

        Dim parent As String

        Try
            ' Layout is suspended on all three containers so adding many controls does not re-lay
            ' out after each one.
            frmMainScreen.getInstance.SuspendLayout()
            frmMasterForm.SuspendLayout()
            frmMasterForm.DisplayPanel.SuspendLayout()
            ' A file load replaces the screen. Otherwise rows are added to the current screen, and
            ' an undo snapshot of the screen before them is cached first.
            If fileload Then
                ' Clear receives CreateUndoState, so the decision about an undo entry for the
                ' replaced screen is made there.
                Clear(CreateUndoState)
            Else
                If CreateUndoState Then
                    CacheScreenData("Load Changes")
                End If
            End If
            ' The assembly and the method cache are created lazily and kept for later loads, so
            ' each control type is looked up by reflection only once.
            If assembly Is Nothing Then assembly = Assembly.Load("SeldaVex")
            If methods Is Nothing Then methods = New Dictionary(Of String, MethodInfo)
            ' Every row is compared with this first row's parent to decide whether it may be
            ' selected after adding.
            parent = CStr(screenset.Tables("DisplayObject").Rows(0)("parent"))
            For Each row As DataRow In screenset.Tables("DisplayObject").Rows
                Dim iType As Object = row("controltype")
                If fileload Then
                    ' iNameNumber advances once per row, and only for file loads.
                    iNameNumber += 1
                End If
                Dim method As MethodInfo
                ' One dictionary holds both lookups, keyed by the control type name followed by
                ' "CreationFields" or "Create".
                If methods.ContainsKey(CStr(iType & "CreationFields")) Then
                    method = methods(CStr(iType & "CreationFields"))
                Else
                    ' GetType returns Nothing for a control type not found as
                    ' "SeldaVex.<controltype>". This lookup is outside the per-row Try, so the outer
                    ' Catch logs it and the remaining rows are not loaded.
                    method = assembly.GetType(CStr("SeldaVex." & iType)).GetMethod("CreationFields")
                    methods.Add(CStr(iType & "CreationFields"), method)
                End If
                ' CreationFields is called as a shared method with no arguments and must return a
                ' table whose first row is the template filled in below.
                Dim dt As DataTable = CType(method.Invoke(Nothing, Nothing), DataTable)
                ' Only columns present in both the template and the DisplayObject table are
                ' copied; if the template has Name, Left and Top but the dataset lacks Top, Top
                ' keeps the template's value.
                For Each column As DataColumn In dt.Columns
                    If screenset.Tables("DisplayObject").Columns.Contains(column.ColumnName) Then
                        dt.Rows(0)(column.ColumnName) = row(column.ColumnName)
                    End If
                Next
                Dim AddSelected As Boolean = selectadded
                If AddSelected AndAlso row("parent") <> parent Then
                    AddSelected = False
                End If
                ' Operator and scanner boxes are kept in their own fields rather than passed to
                ' Add.
                If row("controltype") = "BeltadorOperatorBox" Then
                    OperatorBox = BeltadorOperatorBox.Create(dt)
                ElseIf row("controltype") = "BeltadorScannerBox" Then
                    ScannerBox = BeltadorScannerBox.Create(dt)
                Else
                    If methods.ContainsKey(CStr(iType & "Create")) Then
                        method = methods(CStr(iType & "Create"))
                    Else
                        method = assembly.GetType(CStr("SeldaVex." & iType)).GetMethod("Create")
                        methods.Add(CStr(iType & "Create"), method)
                    End If
                    Try
                        If CreateDictionary Is Nothing Then
                            CreateDictionary = New Dictionary(Of String, Func(Of DataTable, DisplayObject))
                        End If
                        Dim CreateMethod As Func(Of DataTable, DisplayObject) = Nothing
                        ' The Create method becomes a typed delegate once per control type, which
                        ' requires it to be shared, take a DataTable and return a DisplayObject;
                        ' later rows invoke the delegate without reflection.
                        If Not CreateDictionary.TryGetValue(CStr(iType), CreateMethod) Then
                            ' If CreateDelegate throws, nothing is cached, so the next row of that
                            ' type tries again and fails the same way.
                            CreateMethod = CType([Delegate].CreateDelegate(GetType(Func(Of DataTable, DisplayObject)), method), Func(Of DataTable, DisplayObject))
                            CreateDictionary.Add(CStr(iType), CreateMethod)
                        End If
                        If CreateMethod IsNot Nothing Then
                            Add(CreateMethod.Invoke(dt), AddSelected, False)
                        End If
                    Catch ex As Exception
                        ' A failure in one control is logged with its type and Name, and the loop
                        ' carries on with the next row.
                        Dim Inner As String = ""
                        If ex.InnerException IsNot Nothing Then Inner = $"Inner: {ex.InnerException.Message} \n Inner Stack: {ex.InnerException.StackTrace}"
                        ErrorConsumer.Consume(New DirectedError($"Failed to Load Control: {iType} - {row("Name")} \n Ex: {ex.Message} \n Stack: {ex.StackTrace} \n {Inner}.", Nothing, Nothing))
                    End Try
                End If
            Next
            If fileload Then
                ' After a file load the managed controls are visited from highest InitialZOrder to
                ' lowest, and each is given that value as its ZOrder.
                For Each mi As DisplayObject In (From temp As DisplayObject In ManagedControls.Values Order By temp.InitialZOrder Descending Select temp)
                    mi.ZOrder = mi.InitialZOrder
                Next
            End If
            Try
                ' Pending window messages are processed before layout is resumed; any failure
                ' there is ignored.
                Application.DoEvents()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Controls added before the failure stay on screen.
            ErrorConsumer.Consume(New DirectedError($"Failure Loading HMI Screen - {ex.Message} @ {ex.StackTrace}.", Nothing, Nothing))
        Finally
            If Me.EditMode <> wasEditMode Then
                Me.EditMode = wasEditMode
            End If
            ' Layout on all three containers is resumed whether the load succeeded or not.
            If frmMasterForm.InvokeRequired Then
                frmMasterForm.Invoke(Sub()
                                         frmMasterForm.ResumeLayout()
                                         frmMainScreen.getInstance.ResumeLayout()
                                         frmMasterForm.DisplayPanel.ResumeLayout()
                                     End Sub)
            Else
                frmMasterForm.ResumeLayout()
                frmMainScreen.getInstance.ResumeLayout()
                frmMasterForm.DisplayPanel.ResumeLayout()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes a font as "Name,Size,Style" with an invariant-culture size, the form DeserializeFont
    ''' reads back. For example Arial at 9.75 point, bold and italic, becomes "Arial,9.75,BI", and a
    ''' regular Arial becomes "Arial,9.75,R".
    ''' </summary>
    Public Shared Function SerializeFont(ByVal value As Font) As String

        Dim grammar As String = value.Name & "," & value.Size.ToString(CultureInfo.InvariantCulture) & ","
        If value.Style = FontStyle.Regular Then
            grammar &= "R"
        Else
            If value.Bold Then grammar &= "B"
            If value.Italic Then grammar &= "I"
            If value.Underline Then grammar &= "U"
        End If

        Return grammar

    End Function

    ''' <summary>
    ''' Parses the text written by SerializeFont and throws FormatException when the pattern does
    ''' not match. The name allows only word characters and spaces, the size a decimal with a dot,
    ''' and the style part is optional.
    ''' </summary>
    Public Shared Function DeserializeFont(ByVal value As String) As Font

        Dim result As Font

        Dim match = Regex.Match(value, "^(?<Font>[\w ]+),(?<Size>(\d+(\.\d+)?))(,(?<Style>(R|[BIU]{1,3})))?$", RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture)

        If match.Success Then
            ' With ExplicitCapture only the named groups are numbered, so group 3 is Style; when
            ' the style part is absent its value is empty and the Else branch builds a Regular
            ' style.
            If match.Groups.Count < 4 OrElse match.Groups(3).Value = "R" Then
                result = New Font(match.Groups("Font").Value, Single.Parse(match.Groups("Size").Value, CultureInfo.InvariantCulture)) ' Regular Font - Should be.
            Else
                ' Each letter present adds its flag, so "BU" gives Bold Or Underline.
                Dim style = CType(If(match.Groups(3).Value.IndexOf("B") >= 0, FontStyle.Bold, FontStyle.Regular) Or
                    If(match.Groups(3).Value.IndexOf("I") >= 0, FontStyle.Italic, FontStyle.Regular) Or
                    If(match.Groups(3).Value.IndexOf("U") >= 0, FontStyle.Underline, FontStyle.Regular), FontStyle)
                result = New Font(match.Groups("Font").Value, Single.Parse(match.Groups("Size").Value, CultureInfo.InvariantCulture), style)
            End If
        Else
            Throw New FormatException("Value is not properly formatted.")
        End If

        Return result

    End Function

    ''' <summary>
    ''' Registers a display object created in code, but only when its Name contains "PROGRAMMED_DO";
    ''' any other object is ignored. TryAdd leaves an existing entry with the same name untouched.
    ''' </summary>
    Public Sub AddProgrammedDisplayObjectToManagedControls(disobj As DisplayObject)
        If disobj.Name.Contains("PROGRAMMED_DO") Then
            ManagedControls.TryAdd(disobj.Name, disobj)
            ' The new object follows the current edit mode, so it behaves like the objects already
            ' on screen.
            If EditMode Then
                AddEditEvents(disobj)
            Else
                RemoveEditEvents(disobj)
            End If
            ' Copy, cut, delete, width, height, border, depth and take-parent-colors entries are
            ' removed from its context menu, along with two separators, so those actions are not
            ' offered for it.
            disobj.mnuContext.Items.Remove(disobj.CopyToolStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.DeleteToolStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.CutStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.WidthToolStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.HeightToolStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.BorderStyleToolStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.DepthToolStripMenuItem)
            disobj.ColorToolStripMenuItem.DropDownItems.Remove(disobj.TakeParentColorsToolStripMenuItem)
            disobj.mnuContext.Items.Remove(disobj.ToolStripSeparator1)
            disobj.mnuContext.Items.Remove(disobj.ToolStripSeparator2)
        End If

    End Sub



    ''' <summary>
    ''' Marks the object as editing and routes mouse click, move, up and down from its display
    ''' panel, the panel's non-DisplayObject children and their children to this handler's Process
    ''' methods. AddHandler does not check for an existing subscription, so calling this twice
    ''' without RemoveEditEvents in between delivers each event to the handlers twice.
    ''' </summary>
    Private Sub AddEditEvents(con As DisplayObject)

        If con IsNot Nothing Then
            con.Editing = True
            If con.GetDisplayPanel IsNot Nothing Then
                For Each ctr As Control In con.GetDisplayPanel.Controls
                    If Not TypeOf ctr Is DisplayObject Then
                        AddHandler ctr.MouseClick, AddressOf ProcessMouseClick
                        AddHandler ctr.MouseMove, AddressOf ProcessMouseMove
                        AddHandler ctr.MouseUp, AddressOf ProcessMouseUp
                        AddHandler ctr.MouseDown, AddressOf ProcessMouseDown
                        If ctr.Controls.Count > 0 Then
                            For Each toM As Control In ctr.Controls
                                If Not TypeOf ctr Is DisplayObject Then
                                    AddHandler toM.MouseClick, AddressOf ProcessMouseClick
                                    AddHandler toM.MouseMove, AddressOf ProcessMouseMove
                                    AddHandler toM.MouseUp, AddressOf ProcessMouseUp
                                    AddHandler toM.MouseDown, AddressOf ProcessMouseDown
                                End If
                            Next
                        End If
                    End If
                Next
                ' The panel itself is wired too, so clicks on its empty area reach the handlers.
                AddHandler con.GetDisplayPanel.MouseClick, AddressOf ProcessMouseClick
                AddHandler con.GetDisplayPanel.MouseMove, AddressOf ProcessMouseMove
                AddHandler con.GetDisplayPanel.MouseUp, AddressOf ProcessMouseUp
                AddHandler con.GetDisplayPanel.MouseDown, AddressOf ProcessMouseDown
            End If
        End If

    End Sub

    ''' <summary>
    ''' Undoes AddEditEvents on the same controls. Off the UI thread it reruns itself through Invoke
    ''' unless the object is being removed, in which case it detaches on the calling thread; an
    ''' object disposed during the Invoke is ignored.
    ''' </summary>
    Private Sub RemoveEditEvents(con As DisplayObject)

        If con IsNot Nothing Then
            If con.InvokeRequired AndAlso Not con.BeingRemoved Then
                Try
                    con.Invoke(Sub() RemoveEditEvents(con))
                Catch ex As ObjectDisposedException
                End Try
            Else
                ' RemoveHandler for a handler that was never added has no effect, so objects never
                ' put in edit mode pass through unchanged.
                con.Editing = False
                If con.GetDisplayPanel IsNot Nothing Then
                    For Each ctr As Control In con.GetDisplayPanel.Controls
                        If Not TypeOf ctr Is DisplayObject Then
                            RemoveHandler ctr.MouseClick, AddressOf ProcessMouseClick
                            RemoveHandler ctr.MouseMove, AddressOf ProcessMouseMove
                            RemoveHandler ctr.MouseUp, AddressOf ProcessMouseUp
                            RemoveHandler ctr.MouseDown, AddressOf ProcessMouseDown
                            If ctr.Controls.Count > 0 Then
                                For Each toM As Control In ctr.Controls
                                    If Not TypeOf ctr Is DisplayObject Then
                                        RemoveHandler toM.MouseClick, AddressOf ProcessMouseClick
                                        RemoveHandler toM.MouseMove, AddressOf ProcessMouseMove
                                        RemoveHandler toM.MouseUp, AddressOf ProcessMouseUp
                                        RemoveHandler toM.MouseDown, AddressOf ProcessMouseDown
                                    End If
                                Next
                            End If
                        End If
                    Next

                    RemoveHandler con.GetDisplayPanel.MouseClick, AddressOf ProcessMouseClick
                    RemoveHandler con.GetDisplayPanel.MouseMove, AddressOf ProcessMouseMove
                    RemoveHandler con.GetDisplayPanel.MouseUp, AddressOf ProcessMouseUp
                    RemoveHandler con.GetDisplayPanel.MouseDown, AddressOf ProcessMouseDown
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Switches the screen into editing by wiring the master form, which is itself a DisplayObject,
    ''' and every managed control, plus key handlers on the master and main forms. Like
    ''' AddEditEvents, it adds handlers again on each call.
    ''' </summary>
    Private Sub SetToEdit()

        AddEditEvents(frmMasterForm)
        AddHandler frmMasterForm.KeyDown, AddressOf ProcessKeyDown
        AddHandler frmMainScreen.getInstance.KeyDown, AddressOf ControlHandler_KeyDown
        AddHandler frmMasterForm.KeyUp, AddressOf ProcessKeyUp
        For Each con As DisplayObject In ManagedControls.Values
            AddEditEvents(con)
            ' Only controls with a live window handle are repainted, since RefreshControl may need
            ' to Invoke on the control.
            If Not (con Is Nothing OrElse Not con.IsHandleCreated Or con.IsDisposed Or con.Disposing) Then
                RefreshControl(con)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Repaints one control on its own UI thread, running ForceUpdateDisplay first for a
    ''' ReadDisplayObject; a control disposed in the meantime is skipped.
    ''' </summary>
    Private Sub RefreshControl(con As DisplayObject)

        If con.InvokeRequired Then
            con.Invoke(Sub() RefreshControl(con))
            Exit Sub
        End If

        Try
            If TypeOf con Is ReadDisplayObject Then
                DirectCast(con, ReadDisplayObject).ForceUpdateDisplay()
            End If
            con.Refresh()
        Catch ex As ObjectDisposedException
        End Try
    End Sub

End Class
