' A display control that keeps a map from tag keys to their latest values, refreshes those values
' from TagHandler in the background, and then redraws and restyles itself on the UI thread. AddTag
' fills the map, both from Create when a saved control is loaded and from the tag picker menu.
' UpdateValues refreshes the values on thread-pool tasks and hands off to RefreshOnUI, which calls
' the overridable UpdateDisplay and then applies the CSS style. Save and Create round-trip the
' control through a one-row DataTable shaped by CreationFields, with the tag keys stored as one
' semicolon-joined string. UpdateValues, Save, AddTag and ClearTagMap take updateLock around their
' use of the map.
Imports System.Text
Imports System.Threading
Imports AlveZa.Components
Imports AlveZa.Components.Tags

Public Class ReadDisplayObject
    Inherits DisplayObject

    ''' <summary>
    ''' Returns the same dictionary instance the control updates, so callers see later value
    ''' changes.
    ''' </summary>
    Public ReadOnly Property TagMap As Dictionary(Of String, Object)
        Get
            Return dTagMap
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.AutoScaleMode = AutoScaleMode.None
    End Sub

    ''' <summary>
    ''' Keys are tag keys such as "TAGGROUP::&lt;group&gt;::TAG::&lt;name&gt;" or plain literal
    ''' strings; values are the last known value for each key.
    ''' </summary>
    Protected dTagMap As New Dictionary(Of String, Object)
    Private updateLock As New Object
    ''' <summary>
    ''' Starts at MinValue so the first refresh always passes the 100 ms throttle.
    ''' </summary>
    Private lastUpdateTime As Date = Date.MinValue
    ''' <summary>
    ''' A Nothing tUpdate refreshes every mapped tag; anything else is treated as a single Tag. The
    ''' method returns at once when there is no window handle, because BeginInvoke needs one.
    ''' </summary>
    Public Overrides Sub UpdateValues(tUpdate As Object)
        If Me.IsHandleCreated = False Then
            Exit Sub
        End If
        If dTagMap Is Nothing Then 'in case it was decided in the past that controls should delete these things
            dTagMap = New Dictionary(Of String, Object)
        End If

        ' The refresh runs on a thread-pool task, so UpdateValues returns at once. UpdateDisplay
        ' and the style are then run on the UI thread through BeginInvoke.
        Dim t As New Task(New Action(
                          Sub()
                              ' Enter waits while another update (or Dispose) holds the lock, so
                              ' this update is queued rather than dropped.
                              Monitor.Enter(updateLock)
                              Try
                                  If Me.IsHandleCreated = False Then
                                      Exit Sub
                                  End If
                                  ' Keys that the tag list cannot resolve, such as literal
                                  ' entries, keep their previous value.
                                  If tUpdate Is Nothing Then 'update all tags according to taghandler
                                      If dTagMap IsNot Nothing Then
                                          ' Only values are reassigned inside this loop, so the
                                          ' key set and its order stay fixed while it walks the
                                          ' keys by position.
                                          For tagCounter As Integer = 0 To dTagMap.Keys.Count - 1
                                              Dim k As String = dTagMap.Keys(tagCounter)
                                              Dim currentTag = TagHandler.GetInstance.Taglist.Tag(k)
                                              If currentTag IsNot Nothing Then
                                                  dTagMap(k) = currentTag.Value
                                              End If
                                          Next
                                          If Me.IsDisposed = False AndAlso Disposing = False AndAlso ControlHandler.GetInstance.RefreshTimer.Enabled Then
                                              ' The throttle keeps refreshes at least 100 ms
                                              ' apart. For example, updates at 0, 60 and 150 ms
                                              ' schedule refreshes at 0 and 150 ms. The value
                                              ' stored at 60 ms is still shown by the later
                                              ' refresh.
                                              If (Date.Now - lastUpdateTime).TotalMilliseconds > 100 Then
                                                  lastUpdateTime = Date.Now
                                                  Me.BeginInvoke(New Action(AddressOf RefreshOnUI))
                                              End If
                                          End If
                                      End If
                                  ElseIf dTagMap IsNot Nothing Then 'an update has been given
                                      ' If tUpdate is not a Tag, DirectCast throws and the empty
                                      ' Catch ignores the update. Finally still releases the lock.
                                      Dim updatedTag As Tag = DirectCast(tUpdate, Tag) 'ASSUME tag
                                      ' This key is built in the same format as AddTag(Tag), so
                                      ' group "Line1" and tag "Speed" give
                                      ' "TAGGROUP::Line1::TAG::Speed". Tags that are not in the
                                      ' map are ignored.
                                      Dim s As String = "TAGGROUP::" & updatedTag.GroupName & "::TAG::" & updatedTag.Name
                                      If dTagMap Is Nothing Then 'condition added based on crash log
                                          Exit Sub
                                      End If
                                      If dTagMap.ContainsKey(s) Then
                                          dTagMap(s) = updatedTag.Value
                                          ' The throttle check for a single-tag update runs on its
                                          ' own task and does not take updateLock.
                                          Dim refreshTask As New Task(Sub()
                                                                 If Me.IsDisposed = False AndAlso Disposing = False AndAlso ControlHandler.GetInstance.RefreshTimer.Enabled Then
                                                                     If (Date.Now - lastUpdateTime).TotalMilliseconds > 100 Then
                                                                         lastUpdateTime = Date.Now
                                                                         Me.BeginInvoke(New Action(AddressOf RefreshOnUI))
                                                                     End If
                                                                 End If
                                                             End Sub)
                                          refreshTask.Start()

                                      End If
                                  End If
                              Catch ex As Exception

                              Finally
                                  ' Runs on every path, including the early Exit Sub and any
                                  ' caught exception, so later updates and Save are not blocked.
                                  Monitor.Exit(updateLock)
                              End Try
                          End Sub))
        t.Start()

    End Sub
    ''' <summary>UpdateValues' refresh, run on the UI thread through BeginInvoke.</summary>
    Private Sub RefreshOnUI()
        UpdateDisplay()

        ' Starts from the base style. For the three multistate types, an exact type match swaps in
        ' the child style for the current state. Subclasses of those types do not match and keep
        ' the base style.
        Dim s As Styling.Style = Styling.StyleManager.GetStyle(StyleName)
        If Me.GetType Is GetType(BeltadorMultistateButton) Then
            Dim mb = CType(Me, BeltadorMultistateButton)
            s = Styling.StyleManager.GetChildStyle(StyleName, mb.CurrentState.StateName)
        ElseIf Me.GetType Is GetType(BeltadorMultiStatePanel) Then
            Dim mb = CType(Me, BeltadorMultiStatePanel)
            s = Styling.StyleManager.GetChildStyle(StyleName, mb.CurrentState.StateName)
        ElseIf Me.GetType Is GetType(BeltadorMultistateLabel) Then
            Dim mb = CType(Me, BeltadorMultistateLabel)
            s = Styling.StyleManager.GetChildStyle(StyleName, mb.CurrentState.StateName)
        End If
        ' If the style manager has no style under that name, nothing is applied and the control
        ' keeps its current look.
        If s IsNot Nothing Then
            s.Apply(Me)
        End If
    End Sub
    ''' <summary>
    ''' Fills the default row from CreationFields. Tags are written as "a;b;", and Create's
    ''' RemoveEmptyEntries drops the trailing empty entry.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim dt As DataTable = CreationFields()
        dt.Rows(0).SetField("controltype", "ReadDisplayObject")
        dt.Rows(0).SetField("name", Me.Name)
        dt.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dt.Rows(0).SetField("x", Me.Location.X)
        dt.Rows(0).SetField("y", Me.Location.Y)
        dt.Rows(0).SetField("zorder", ZOrder)
        dt.Rows(0).SetField("width", Me.Width)
        dt.Rows(0).SetField("height", Me.Height)
        dt.Rows(0).SetField("InFront", InFront)
        dt.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb)
        dt.Rows(0).SetField("foregroundcolor", Me.ForegroundColor.ToArgb)
        dt.Rows(0).SetField("takeparentcolors", Me.TakeParentColors)
        dt.Rows(0).SetField("borderstyle", CInt(Me.DisplayBorderStyle))
        Dim tagList As New StringBuilder
        ' The keys are copied under the lock so that a concurrent AddTag or ClearTagMap cannot
        ' change them mid-loop.
        SyncLock updateLock
            For Each tag As String In dTagMap.Keys.ToList
                tagList.Append(tag & ";")
            Next
        End SyncLock
        dt.Rows(0).SetField("tags", tagList.ToString)

        Return dt
    End Function

    ''' <summary>
    ''' An empty hook that subclasses can override.
    ''' </summary>
    Public Overridable Sub UpdateTagFields(values As DataTable)

    End Sub

    ''' <summary>
    ''' Reads the same columns that Save writes. The columns are created without a type, so they are
    ''' string columns and each value is converted on assignment.
    ''' </summary>
    Public Shared Function Create(values As DataTable) As DisplayObject
        Dim newControl As New ReadDisplayObject
        newControl.Name = values.Rows(0)("name")
        newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(CType(values.Rows(0)("parent"), String))
        newControl.Location = New Point(CType(values.Rows(0)("x"), Integer), CType(values.Rows(0)("y"), Integer))
        newControl.ZOrder = values.Rows(0)("zorder")
        newControl.Width = values.Rows(0)("width")
        newControl.Height = values.Rows(0)("height")
        newControl.InFront = values.Rows(0)("InFront")
        newControl.GetDisplayPanel.BackColor = Color.FromArgb(values.Rows(0)("backgroundcolor"))
        newControl.GetDisplayPanel.ForeColor = Color.FromArgb(values.Rows(0)("foregroundcolor"))
        newControl.TakeParentColors = values.Rows(0)("takeparentcolors")
        newControl.DisplayBorderStyle = CType(values.Rows(0)("borderstyle"), BorderStyle)
        Dim tagArr As String()
        ' A DBNull "tags" cell fails the cast to String, and the control is created with no tags.
        Try
            tagArr = CType(values.Rows(0)("tags"), String).Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As InvalidCastException
            tagArr = {}
        End Try
        For Each s As String In tagArr
            newControl.AddTag(s)
        Next

        Return newControl
    End Function

    ''' <summary>
    ''' Defines the persistence schema with one default row. Save overwrites the placeholder name
    ''' and parent values.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim dt As New DataTable("DisplayObject")
        dt.Columns.Add("controltype")
        dt.Columns.Add("name")
        dt.Columns.Add("parent")
        dt.Columns.Add("x")
        dt.Columns.Add("y")
        dt.Columns.Add("zorder")
        dt.Columns.Add("width")
        dt.Columns.Add("height")
        dt.Columns.Add("InFront")
        dt.Columns.Add("backgroundcolor")
        dt.Columns.Add("foregroundcolor")
        dt.Columns.Add("takeparentcolors")
        dt.Columns.Add("borderstyle")
        dt.Columns.Add("tags")
        dt.Rows.Add("ReadDisplayObject", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, Control.DefaultBackColor.ToArgb, Control.DefaultForeColor.ToArgb, False, CInt(BorderStyle.Fixed3D), "")
        Return dt
    End Function

    ''' <summary>
    ''' The initial value comes from TagHandler. If it has none, a "LITERAL::" prefix is stripped,
    ''' because Mid is 1-based and position 10 follows the 9-character prefix, so "LITERAL::Hello"
    ''' maps to "Hello". Any other key becomes its own value.
    ''' </summary>
    Public Sub AddTag(ByVal s As String)
        Dim val As Object = TagHandler.GetInstance.GetValueForTag(s)
        If val Is Nothing Then
            If s.StartsWith("LITERAL::") Then
                val = Mid(s, 10)
            Else
                val = s
            End If
        End If

        SyncLock updateLock
            If dTagMap Is Nothing Then 'in case it was decided in the past that controls should delete these things
                dTagMap = New Dictionary(Of String, Object)
            End If
            ' A duplicate key is ignored, so adding the same key twice leaves the first value in
            ' place.
            If dTagMap.Keys.Contains(s) = False Then
                Try
                    dTagMap.Add(s, val)
                Catch ex As Exception

                End Try

            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Unlike the String overload, this one does not skip duplicates; Dictionary.Add throws when
    ''' the key is already present.
    ''' </summary>
    Public Sub AddTag(t As Tag)
        SyncLock updateLock
            dTagMap.Add("TAGGROUP::" & t.GroupName & "::TAG::" & t.Name, t.Value)
        End SyncLock
    End Sub

    Public Sub ClearTagMap()
        SyncLock updateLock
            dTagMap.Clear()
        End SyncLock
    End Sub

    ''' <summary>The control's own tag fields, which RemoveUnsharedTag counts.</summary>
    Protected Overridable ReadOnly Property TagFields As String()
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' For a tag property's setter: drops its old tag from dTagMap unless another of the
    ''' control's TagFields (the changing one included) still holds that tag.
    ''' </summary>
    Protected Sub RemoveUnsharedTag(ByVal tag As String)
        ' TagFields is assumed to still hold the old value when this runs. For fields
        ' {"A","A","B"}, changing one "A" finds two holders, so "A" stays in the map; changing "B"
        ' finds one, so "B" is removed.
        If TagFields.Count(Function(t) t = tag) < 2 Then dTagMap.Remove(tag)
    End Sub

    ''' <summary>
    ''' Called by RefreshOnUI after each throttled refresh and by ForceUpdateDisplay; subclasses
    ''' draw their values here.
    ''' </summary>
    Protected Overridable Sub UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Runs synchronously on the caller's thread, with no throttle and no style step.
    ''' </summary>
    Public Sub ForceUpdateDisplay()
        UpdateDisplay()
    End Sub

    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        Me.mnuTagPickerToolStripMenuItem = New ToolStripMenuItem
        Me.mnuTagPickerToolStripMenuItem.Name = "mnuTagPickerToolStripMenuItem"
        Me.mnuTagPickerToolStripMenuItem.Text = "Tag(s)"

        Me.mnuStyle = New ToolStripMenuItem
        Me.mnuStyle.Name = "mnuStyleToolStripMenuItem"
        Me.mnuStyle.Text = "CSS Style"


        ' Fixed indexes 12–15 require the base menu to hold at least 12 items by this point;
        ' otherwise Insert throws.
        Me.mnuContext.Items.Insert(12, New ToolStripSeparator)
        Me.mnuContext.Items.Insert(13, mnuTagPickerToolStripMenuItem)
        Me.mnuContext.Items.Insert(14, New ToolStripSeparator)
        Me.mnuContext.Items.Insert(15, mnuStyle)
    End Sub

    ''' <summary>
    ''' OK replaces the whole tag set: the map is cleared and each picked key is re-added. A
    ''' cancelled dialog leaves the map unchanged.
    ''' </summary>
    Protected Overridable Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Generic) = DialogResult.OK Then
            Me.ClearTagMap()
            For Each s As String In FormHandler.getInstance.TagPickerForm.GenericResult
                Me.AddTag(s)
            Next
        End If
    End Sub

    Protected Overridable Sub mnuStyleClicked(sender As Object, e As EventArgs) Handles mnuStyle.Click
        ' InputBox returns an empty string on cancel, so a blank entry or a cancel both keep the
        ' current StyleName.
        Dim s As String = InputBox(StyleName & " is the current style name, enter a new value to change it, leave blank or exit to keep.", "Change CSS Style")
        If String.IsNullOrEmpty(s) = False Then
            StyleName = s
        End If
    End Sub

    Private Sub ReadDisplayObject_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        MsgBox(e.Data.ToString & " was dropped on " & Me.Name)
    End Sub

    Public Overrides Function ToString() As String
        ' Gives the name, then each tag key on its own line.
        Return String.Format("Name: {0}{1}Tags:{2}{3}", Me.Name, vbCrLf, vbCrLf, String.Join(vbCrLf, dTagMap.Keys))
    End Function

End Class
