' Implements a tab-panel display object that saves itself to a one-row DataTable and rebuilds from
' one, and that switches its selected tab when a watched tag's value matches a value stored on a
' tab. Every tab page is meant to hold a single child DisplayObject. AddDisplayObjectsToTabs
' creates these children and registers them with ControlHandler, and RemoveTab and ReIndex keep
' their names tied to tab position. A 500 ms timer polls dTagMap for ReadTag and drives the tab
' switching. Save, Create and CreationFields share one column layout, in which tabs are encoded as
' "text|value|;" entries. The context menu gains a tab designer entry and an alignment submenu.
Imports System.ComponentModel
Imports System.Text
Imports BeltadorMessaging

Public Class BeltadorTabPanel
    Inherits ReadDisplayObject

    ''' <summary>
    ''' Name of the tag whose value picks the tab. It is set from the "tagfor_ReadTag" column in
    ''' Create and in UpdateTagFields.
    ''' </summary>
    Private ReadTag As String = ""
    Private TabPanelTabDesignerMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Last tag value the timer acted on, so tabs are only switched when the value changes. A tab
    ''' the user picks by hand stays selected until the tag value moves again.
    ''' </summary>
    Private PreviousReadTagValue As String = ""

    Private WithEvents updateTimer As System.Timers.Timer
    Private WithEvents mnuTabAlignmentToolStripMenuItem As ToolStripMenuItem

    Protected seperator1 As ToolStripSeparator

    ''' <summary>
    ''' Sets up a 500 ms polling timer. Because its SynchronizingObject is this control, Elapsed is
    ''' marshalled onto the control's thread. Pasting into this control is turned off.
    ''' </summary>
    Public Sub New()

        'This call is required by the designer.
        InitializeComponent()

        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.None
        updateTimer = New System.Timers.Timer(500)
        updateTimer.SynchronizingObject = Me
        updateTimer.Enabled = True
        Me.bPasteable = False
    End Sub

    Protected Overrides Sub UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Fills the default row from CreationFields with current state. Create reads this row back, so
    ''' every column name written here must match a Case there.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim dt As DataTable = CreationFields()

        dt.Rows(0).SetField("controltype", "BeltadorTabPanel")
        dt.Rows(0).SetField("name", Me.Name)
        dt.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dt.Rows(0).SetField("x", Me.Location.X)
        dt.Rows(0).SetField("y", Me.Location.Y)
        dt.Rows(0).SetField("zorder", Me.ZOrder)
        dt.Rows(0).SetField("width", Me.Width)
        dt.Rows(0).SetField("height", Me.Height)
        dt.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb)
        dt.Rows(0).SetField("foregroundcolor", Me.ForegroundColor.ToArgb)
        dt.Rows(0).SetField("takeparentcolors", Me.TakeParentColors)
        dt.Rows(0).SetField("InFront", Me.InFront)

        ' build tags string
        Dim tagsString As New StringBuilder()
        Dim tag As String
        ' Tag names are joined as "a;b;", and Create splits them again with RemoveEmptyEntries, so
        ' the trailing ";" adds no empty tag.
        For Each tag In dTagMap.Keys.ToList
            tagsString.Append(tag + ";")
        Next
        dt.Rows(0).SetField("tags", tagsString.ToString)

        dt.Rows(0).SetField("font_family", DisplayTabControl.Font.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CInt(DisplayTabControl.Font.Style))
        ' The font size is truncated to an integer, so a size of 8.25 is saved as 8.
        dt.Rows(0).SetField("font_size", CInt(DisplayTabControl.Font.Size))

        ' TAB PANEL SPECIFICS:
        dt.Rows(0).SetField("tagfor_ReadTag", Me.ReadTag)
        dt.Rows(0).SetField("TabAlignment", CInt(Me.TabAlignment))

        tagsString.Clear()

        ' Each tab becomes "Text|Tag|;". For example, a page "Run" with Tag "2" gives "Run|2|;",
        ' and a page with no Tag gives "Run||;". Create needs the "|" to be present so that index
        ' 1 exists after splitting.
        For Each tab As TabPage In Me.DisplayTabControl.TabPages
            tagsString.Append(tab.Text)
            tagsString.Append("|")
            If Not tab.Tag Is Nothing Then
                tagsString.Append(tab.Tag)
            End If
            tagsString.Append("|")
            tagsString.Append(";")
        Next
        dt.Rows(0).SetField("tabs", tagsString.ToString())

        Return dt

    End Function


    ''' <summary>
    ''' Builds a panel from a saved row by applying each non-null column in table order. When the
    ''' columns follow CreationFields order, "name" is set before "tabs", so the child objects made
    ''' by AddTab get names based on the panel's final name.
    ''' </summary>
    Public Shared Shadows Function Create(ByVal values As DataTable) As DisplayObject
        Dim displayObject As BeltadorTabPanel = New BeltadorTabPanel

        Try

            For Each column As DataColumn In values.Columns
                If TypeOf (values.Rows(0)(column.ColumnName)) Is DBNull Then Continue For 'don't even process nulls

                Select Case column.ColumnName
                    Case "name"
                        displayObject.Name = values.Rows(0)(column.ColumnName)
                    Case "parent"
                        displayObject.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)(column.ColumnName))
                    Case "x"
                        displayObject.Location = New System.Drawing.Point(values.Rows(0)(column.ColumnName), displayObject.Location.Y)
                    Case "y"
                        displayObject.Location = New System.Drawing.Point(displayObject.Location.X, values.Rows(0)(column.ColumnName))
                    Case "zorder"
                        displayObject.ZOrder = values.Rows(0)(column.ColumnName)
                    Case "width"
                        displayObject.Width = values.Rows(0)(column.ColumnName)
                    Case "height"
                        displayObject.Height = values.Rows(0)(column.ColumnName)
                    Case "backgroundcolor"
                        displayObject.BackgroundColor = Color.FromArgb(values.Rows(0)(column.ColumnName))
                    Case "foregroundcolor"
                        displayObject.ForegroundColor = Color.FromArgb(values.Rows(0)(column.ColumnName))
                    Case "takeparentcolors"
                        displayObject.TakeParentColors = values.Rows(0)(column.ColumnName)
                    Case "InFront"
                        displayObject.InFront = values.Rows(0)(column.ColumnName)
                    Case "tags"
                        Dim Tags As String() = CStr(values.Rows(0)(column.ColumnName)).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

                        Dim I As Integer
                        Dim Tag As String
                        For I = 0 To Tags.Length - 1
                            Tag = Tags(I)
                            displayObject.AddTag(Tag)
                        Next

                    Case "font_family"
                        ' Reads font size and style from the same row, so these columns must be
                        ' present and non-null whenever font_family is.
                        displayObject.Font = New System.Drawing.Font(values.Rows(0)("font_family").ToString, CSng(values.Rows(0)("font_size")), CType(CInt(values.Rows(0)("font_style")), FontStyle))
                    Case "tagfor_ReadTag"
                        displayObject.ReadTag = values.Rows(0)(column.ColumnName)

                    'Tabpanel specifics
                    Case "tabs"
                        Dim entries As String() = CStr(values.Rows(0)(column.ColumnName)).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        For Each entry As String In entries
                            Dim tab As String() = entry.Split(New Char() {"|"c}, StringSplitOptions.None)
                            ' tab(1) is the value that the timer compares against the watched tag.
                            displayObject.AddTab(tab(0), tab(1))
                        Next
                    Case "TabAlignment"
                        displayObject.TabAlignment = values.Rows(0)(column.ColumnName)

                End Select
            Next
        Catch ex As Exception

            ' Any failure stops further columns from being applied and is reported through
            ' MessageDisplay. The partly built panel is still returned.
            Dim mymessage As New MessageDisplay("failed in tabcontrol", $"{ex.Message} - {ex.StackTrace}", Theme.Themes.Error, ButtonType.Okay, Nothing)

        End Try

        ' Guarantees at least one page. The default "tabs" value of "" adds none, so a new panel
        ' gets "<Default Tab>".
        If displayObject.DisplayTabControl.TabPages.Count = 0 Then
            displayObject.AddTab("<Default Tab>")
        End If

        Return displayObject
    End Function

    ''' <summary>
    ''' After the base fields are updated, the read tag is taken from the same row. The row must
    ''' therefore include "tagfor_ReadTag".
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        MyBase.UpdateTagFields(values)

        ' TAB PANEL SPECIFICS
        ReadTag = values.Rows(0)("tagfor_ReadTag")
    End Sub

    ' TAB PANEL SPECIFICS
    Public Shared Shadows Function CreationFields() As DataTable
        ' Defines the column layout and one default row. The 20 values in the row line up with the
        ' 20 columns in order, so adding a column means adding a value at the same position.
        Dim dt As New DataTable("DisplayObject")
        dt.Columns.Add("controltype")
        dt.Columns.Add("name")
        dt.Columns.Add("parent")
        dt.Columns.Add("x")
        dt.Columns.Add("y")
        dt.Columns.Add("zorder")
        dt.Columns.Add("width")
        dt.Columns.Add("height")
        dt.Columns.Add("backgroundcolor")
        dt.Columns.Add("foregroundcolor")
        dt.Columns.Add("takeparentcolors")
        dt.Columns.Add("InFront")
        dt.Columns.Add("tags")
        dt.Columns.Add("basetextstring")

        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("tagfor_ReadTag")
        dt.Columns.Add("TabAlignment")
        dt.Columns.Add("tabs")

        dt.Rows.Add(New Object() {"BeltadorTabPanel", "shouldhavethis", "needthistoo", 1, 1, 0,
                    100, 100, Control.DefaultBackColor.ToArgb, Control.DefaultForeColor.ToArgb, False, True, "", "<Default Text>", "Arial", 1, 12, "", 0, ""})
        Return dt

    End Function

    ''' <summary>
    ''' Only index 0 creates a page, whose Name and Text are both tabname and whose Tag holds the
    ''' value to match. Every call then gives any empty page its child display object.
    ''' </summary>
    Public Sub AddTab(ByVal tabname As String, Optional readValue As String = "", Optional ByVal index As Integer = 0)
        If index = 0 Then
            Dim page As New TabPage
            page.Text = tabname
            page.Tag = readValue
            page.Name = tabname
            page.Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
            Me.DisplayTabControl.TabPages.Add(page)
        End If
        AddDisplayObjectsToTabs()
    End Sub

    ''' <summary>
    ''' Looks the page up by Name first and then by visible Text, taking the first Text match. If
    ''' neither matches, the overload receives Nothing, removes nothing and only re-indexes.
    ''' </summary>
    Public Sub RemoveTab(ByVal tabname As String)
        Dim page As TabPage

        page = Me.DisplayTabControl.TabPages(tabname)
        If page Is Nothing Then
            For i = 0 To Me.DisplayTabControl.TabPages.Count - 1
                If Me.DisplayTabControl.TabPages(i).Text.Equals(tabname) Then
                    page = Me.DisplayTabControl.TabPages(i)
                    Exit For
                End If
            Next
        End If

        RemoveTab(page)
    End Sub

    ''' <summary>
    ''' Unregisters the page's child display object from ControlHandler before dropping the page, so
    ''' the handler does not keep an object that no longer appears on screen.
    ''' </summary>
    Public Sub RemoveTab(ByVal page As TabPage)
        If Not page Is Nothing Then
            If page.Controls.Count > 0 Then
                If TypeOf page.Controls(0) Is DisplayObject Then
                    ControlHandler.GetInstance.Remove(page.Controls(0))
                End If
            End If

            Me.DisplayTabControl.TabPages.Remove(page)

        End If

        ReIndex()

    End Sub

    ''' <summary>
    ''' Renames each page's child to match its current position. For example, after the first of
    ''' three tabs is removed, the children named _TAB1 and _TAB2 become _TAB0 and _TAB1, the same
    ''' scheme that AddDisplayObjectsToTabs uses.
    ''' </summary>
    Private Sub ReIndex()
        For i = 0 To Me.DisplayTabControl.TabPages.Count - 1
            Dim tp As TabPage = Me.DisplayTabControl.TabPages(i)
            If tp.Controls.Count > 0 AndAlso TypeOf (tp.Controls(0)) Is DisplayObject Then
                tp.Controls(0).Name = $"{Me.Name}_PROGRAMMED_DO_TAB{i}"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares visible Text. When several pages share the text the last one wins, and Nothing is
    ''' returned when no page matches.
    ''' </summary>
    Public Function GetTabPageByText(ByVal TabText As String) As TabPage

        Dim tabToReturn As TabPage = Nothing
        For Each tab As TabPage In Me.DisplayTabControl.TabPages
            If tab.Text = TabText Then
                tabToReturn = tab
            End If
        Next

        Return tabToReturn

    End Function

    ''' <summary>
    ''' Gives each page that has no controls a borderless, fixed, full-size DisplayObject. It is
    ''' anchored on all sides, takes the parent's colours, is named
    ''' "&lt;Name&gt;_PROGRAMMED_DO_TAB&lt;i&gt;" and is registered with ControlHandler as a
    ''' programmed object.
    ''' </summary>
    Private Sub AddDisplayObjectsToTabs()

        For i = 0 To Me.DisplayTabControl.TabCount - 1 Step 1
            If Me.DisplayTabControl.TabPages(i).Controls.Count = 0 Then
                Dim dt As Data.DataTable = DisplayObject.CreationFields()
                dt.Rows(0).Item("controltype") = "DisplayObject"
                dt.Rows(0).Item("name") = Me.Name & "_PROGRAMMED_DO_TAB" & i
                dt.Rows(0).Item("parent") = Me.Name
                dt.Rows(0).Item("x") = 0
                dt.Rows(0).Item("y") = 0
                Dim newObj As DisplayObject = DisplayObject.Create(dt)
                newObj.BackgroundColor = Me.BackgroundColor
                newObj.TakeParentColors = True
                newObj.Movable = False
                newObj.Width = Me.Width
                newObj.Height = Me.Height
                newObj.DisplayBorderStyle = BorderStyle.None
                newObj.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

                Me.DisplayTabControl.TabPages(i).Controls.Add(newObj)
                newObj.AutoScaleMode = AutoScaleMode.None
                ControlHandler.GetInstance.AddProgrammedDisplayObjectToManagedControls(newObj)

            End If
        Next
    End Sub

#Region "properties"
    ''' <summary>
    ''' The colour is kept on DisplayPanel. Setting it pushes the colour to each page's first child
    ''' that has TakeParentColors set, which every child made by AddDisplayObjectsToTabs does.
    ''' </summary>
    Public Overrides Property BackgroundColor() As Color
        Get
            Return Me.DisplayPanel.BackColor
        End Get
        Set(ByVal value As Color)
            Me.DisplayPanel.BackColor = value
            If Not Me.DisplayTabControl Is Nothing Then
                For Each tp As TabPage In Me.DisplayTabControl.TabPages
                    Dim c As Control = tp.Controls(0)
                    If TypeOf c Is DisplayObject Then
                        Dim child As DisplayObject = DirectCast(c, DisplayObject)
                        If child.TakeParentColors Then
                            child.BackgroundColor = Me.BackgroundColor
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the alignment of the inner tab control. Once the context menu exists, the
    ''' setter also moves the check mark to the submenu item whose Tag equals the new alignment.
    ''' </summary>
    Public Property TabAlignment As Windows.Forms.TabAlignment
        Get
            Return DisplayTabControl.Alignment
        End Get
        Set(value As Windows.Forms.TabAlignment)
            If Not DisplayTabControl Is Nothing Then
                DisplayTabControl.Alignment = value

                If bContextMenuSetup Then
                    For Each item As ToolStripMenuItem In mnuTabAlignmentToolStripMenuItem.DropDownItems
                        item.Checked = False
                        If CInt(item.Tag) = DisplayTabControl.Alignment Then item.Checked = True
                    Next
                End If
            End If
        End Set
    End Property



#End Region

#Region "background work"
    ''' <summary>
    ''' Keeps the tab control the same size as DisplayPanel and each page's first control the same
    ''' size as its page.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.DisplayTabControl Is Nothing Then
            Me.DisplayTabControl.Size = Me.DisplayPanel.Size
            For Each tp As TabPage In Me.DisplayTabControl.TabPages
                tp.Controls(0).Size = tp.Size
            Next
        End If

    End Sub

    ''' <summary>
    ''' Does nothing until ReadTag is in dTagMap, and registers it through AddTag the first time it
    ''' is missing. Once the value changes, the page whose non-empty Tag equals the new value is
    ''' selected if it is not already selected. For example, with tabs "A|1|;B|2|;" a change to "2"
    ''' selects B. Exceptions are discarded so that polling keeps running.
    ''' </summary>
    Private Sub UpdateTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles updateTimer.Elapsed
        Try
            If dTagMap.Keys.Contains(Me.ReadTag) Then
                Dim tagValue As String = dTagMap(Me.ReadTag).ToString
                If tagValue <> Me.PreviousReadTagValue Then
                    Me.PreviousReadTagValue = tagValue
                    For Each p As TabPage In Me.DisplayTabControl.TabPages
                        If Not p.Tag Is Nothing AndAlso p.Tag <> "" AndAlso tagValue = p.Tag AndAlso Me.DisplayTabControl.SelectedIndex <> Me.DisplayTabControl.TabPages.IndexOf(p) Then
                            If Me.InvokeRequired Then
                                Me.BeginInvoke(Sub() Me.DisplayTabControl.SelectTab(p))
                            Else
                                Me.DisplayTabControl.SelectTab(p)
                            End If

                        End If
                    Next
                End If
            Else
                AddTag(Me.ReadTag)
                UpdateDisplay()
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Removes the base menu items this panel does not use. It then inserts the designer item at 12
    ''' and ToolStripSeparator4 at 13, after which seperator1 is inserted at 13 and the alignment
    ''' submenu at 14, which pushes ToolStripSeparator4 to 15. The menu needs at least 12 items left
    ''' after the removals for these positions to be valid.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        'remove unneeded items
        Me.mnuContext.Items.Remove(ToolStripSeparator4)
        Me.mnuContext.Items.Remove(Me.AddNewControlToolStripMenuItem)
        Me.mnuContext.Items.Remove(Me.PasteToolStripMenuItem)

        'Remove tags, this control has a read tag
        RemoveHandler Me.mnuTagPickerToolStripMenuItem.Click, AddressOf Me.mnuTagPickerToolStripMenuItem_Clicked

        'Adds the tab designer menu item
        TabPanelTabDesignerMenuItem = New ToolStripMenuItem
        TabPanelTabDesignerMenuItem.Text = "Tab Designer"
        Me.mnuContext.Items.Insert(12, TabPanelTabDesignerMenuItem)

        Me.mnuContext.Items.Insert(13, ToolStripSeparator4)
        AddHandler TabPanelTabDesignerMenuItem.Click, AddressOf TabPanelTabDesignerMenuItem_Clicked

        'Create tab panel alignments
        mnuTabAlignmentToolStripMenuItem = New ToolStripMenuItem
        mnuTabAlignmentToolStripMenuItem.Name = "mnuTabAlignmentToolStripMenuItem"
        mnuTabAlignmentToolStripMenuItem.Text = "Tab Alignment"
        seperator1 = New ToolStripSeparator
        Me.mnuContext.Items.Insert(13, seperator1)
        Me.mnuContext.Items.Insert(14, mnuTabAlignmentToolStripMenuItem)        'Add all tab alignments and an EventHandler to handle the future click events

        ' One submenu item is added per TabAlignment value. The item's Tag holds that value so
        ' Alignment_Click can apply it.
        For Each t As Integer In System.Enum.GetValues(GetType(Windows.Forms.TabAlignment))
            Dim mnuTabAlignment_ToolStripMenuItem As New ToolStripMenuItem
            Dim tabAlignment_Value As TabAlignment = CType(t, TabAlignment)

            'Check whether the alignment matches with the current alignment of the control
            If Not DisplayTabControl Is Nothing Then
                If DisplayTabControl.Alignment.Equals(tabAlignment_Value) Then
                    mnuTabAlignment_ToolStripMenuItem.Checked = True
                End If
            End If

            mnuTabAlignment_ToolStripMenuItem.Name = "mnuShape_" & System.Enum.GetName(GetType(TabAlignment), tabAlignment_Value) & "_ToolStripMenuItem"
            mnuTabAlignment_ToolStripMenuItem.Text = AlveZa.Global.Functions.GetEnumDescription(tabAlignment_Value)
            mnuTabAlignment_ToolStripMenuItem.Tag = tabAlignment_Value

            'Add the event handler to respond to a click.
            AddHandler mnuTabAlignment_ToolStripMenuItem.Click, AddressOf Me.Alignment_Click

            'add a new alignment selection to the menu.
            mnuTabAlignmentToolStripMenuItem.DropDownItems.Add(mnuTabAlignment_ToolStripMenuItem)
        Next

        'Set the check mark on the right alignment
        For Each item As ToolStripMenuItem In mnuTabAlignmentToolStripMenuItem.DropDownItems
            item.Checked = False
            If CInt(item.Tag) = DisplayTabControl.Alignment Then item.Checked = True
        Next
    End Sub

    ''' <summary>
    ''' The sender's Tag holds the TabAlignment stored by SetupContextMenu, and it goes through the
    ''' property setter so the check marks are updated too.
    ''' </summary>
    Protected Overridable Sub Alignment_Click(ByVal sender As Object, ByVal e As EventArgs)
        TabAlignment = sender.Tag
    End Sub

    ''' <summary>
    ''' Opens the tag picker in Specific mode. On OK, its result row is passed to UpdateTagFields,
    ''' which sets ReadTag.
    ''' </summary>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = Windows.Forms.DialogResult.OK Then
            Me.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub

    ''' <summary>
    ''' Opens the tab designer for this panel as a modal dialog owned by the main screen.
    ''' </summary>
    Protected Sub TabPanelTabDesignerMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tbd As New TabPanelTabDesigner(Me)
        tbd.ShowDialog(frmMainScreen.getInstance())
    End Sub

End Class
