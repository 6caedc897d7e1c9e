' Builds service-mode screens from a table of signals pasted into a rich text box, with one panel
' per grouping holding a grid of two-state labels or buttons bound to tags. On load the form reads
' the tag group names from TAGGROUP.XML into three combo boxes. Their selections become the
' "TAGGROUP::<group>::TAG::" prefixes put in front of bare tag names. While the text is edited,
' TextEntered re-colors the header line and any row or tag that fails the cell count or tag
' lookup, through the BackgroundRtf overloads. Button1_Click parses the text into ButtonData rows,
' groups them, and registers each control with ControlHandler through the Create helpers, which
' each fill a one-row creation DataTable.
Imports System.IO
Imports System.Text
Imports MeldeNor
Imports BeltadorData
Imports TorveTro
Imports BeltadorMessaging

''' <summary>
''' TagGroupNames is filled once at load and backs all three prefix combo boxes. The column
''' constants below are matched exactly, case and spacing included, against the pasted header cells.
''' </summary>
Public Class ServiceModeImporter
    ''' <summary>
    ''' These five header names must appear verbatim in the pasted header line. ButtonData looks
    ''' values up by these exact strings, so changing one here means pasted tables must use the same
    ''' text.
    ''' </summary>
    Private Const GROUPING As String = "Grouping"
    Private Const DESCRIPTION As String = "Service Mode Description"
    Private Const LOCAL_TAG As String = "Local Tag in PLC"
    Private Const FORCE_TAG As String = "Beltador Force Tag"
    Private Const DANGEROUS As String = "Dangerous?"
    ''' <summary>
    ''' Its Count of five is what marks a line as a header or data row. A line that splits into any
    ''' other number of non-empty cells is ignored by the generator and flagged red by the live
    ''' check.
    ''' </summary>
    Private COLUMNS_ALL As New List(Of String)(New String() {GROUPING, DESCRIPTION, LOCAL_TAG, FORCE_TAG, DANGEROUS})
    ''' <summary>
    ''' Pixels taken off each control's cell width and height so neighbouring controls keep a gap; a
    ''' 250 wide cell gives a 245 wide control.
    ''' </summary>
    Private Const PADDING As Integer = 5

    'default colors (if they change, we can change these)
    Private DefaultOffBackColor As String = Color.LightGray.ToArgb()
    ''' <summary>
    ''' Each color is held as the decimal text of its Color.ToArgb integer, which is the form handed
    ''' to DisplayState. The Off pair goes to every Off state and the On pair to every On state.
    ''' </summary>
    Private DefaultOffForeColor As String = Color.Black.ToArgb()
    Private DefaultOnBackColor As String = Color.FromArgb(39, 174, 96).ToArgb()
    Private DefaultOnForecolor As String = Color.WhiteSmoke.ToArgb()

    ''' <summary>
    ''' Filled from TAGGROUP.XML in the Load handler. The three combo boxes bind to this same list
    ''' through separate BindingSources.
    ''' </summary>
    Private TagGroupNames As New List(Of String)

    'NOTEPAD++ -> SELECT TEXT -> EDIT -> LINE OPS -> TRIM TRAILING SPACE
    Private SplitChars = {",", ControlChars.Tab}

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs the whole generation: find the header, collect the data rows, group them by the
    ''' Grouping cell, then create a panel, a title label and one control per row for each group.
    ''' Everything runs inside Try, so a parse or conversion failure, such as a non-numeric
    ''' ItemCount, lands in the Catch.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The grid size is read before the Try so that both the success path and the Finally can
        ' put it back.
        Dim gs As Integer = ControlHandler.GetInstance().GridSize
        Try

            ' Splitting on both CRLF and bare LF with RemoveEmptyEntries drops blank lines, so the
            ' indexes here do not match the text box line numbers used by TextEntered.
            Dim lines = PasteBox.Text.Split({Environment.NewLine, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)

            Dim headerIndex As Integer = -1
            Dim headers As String = Nothing
            ' The header is the first line that splits into exactly five non-empty cells. A title
            ' line holding a single cell, such as "SLOT1 INPUTS", is passed over.
            For index As Integer = 0 To lines.Length - 1
                Dim line = lines(index)
                If Not String.IsNullOrEmpty(line) AndAlso CType(line.Split(SplitChars, StringSplitOptions.RemoveEmptyEntries), String()).Length = COLUMNS_ALL.Count Then
                    headerIndex = index
                    Exit For
                End If
            Next
            ' Leaving here changes nothing: no control has been added and the grid size has not
            ' been touched yet.
            If headerIndex = -1 Then
                MsgBox("No headers were detected")
                Exit Sub
            End If
            headers = lines(headerIndex)

            ' Splitting the header with the same rules as the data rows keeps cell positions
            ' aligned, which ButtonData relies on to map a column name to a value.
            Dim headerCells As String() = headers.Split(SplitChars, StringSplitOptions.RemoveEmptyEntries)

            ' Five cells is not enough on its own; each of the five names must be present, in any
            ' order, because values are later looked up by name.
            If Not COLUMNS_ALL.All(Function(c) headerCells.Contains(c)) Then
                MsgBox("A Required Column is missing. Must have (5) columns: " & String.Join(",", COLUMNS_ALL))
                Exit Sub
            End If

            ' The grid size is set to 1 while the controls are generated, and the saved value is
            ' put back when generation ends.
            ControlHandler.GetInstance().GridSize = 1

            'create our button data
            Dim buttons As New List(Of ButtonData)

            'DATA read
            For index As Integer = headerIndex + 1 To lines.Length - 1
                ' Lines equal to the header text are skipped. A second table with a repeated
                ' header row, like the outputs section of the template, therefore does not turn
                ' its header into a control.
                If Not String.IsNullOrEmpty(lines(index)) AndAlso lines(index) <> headers Then

                    Dim parsedLine = lines(index).Split(SplitChars, StringSplitOptions.RemoveEmptyEntries)
                    ' Rows with any other cell count are dropped without notice. A comma inside a
                    ' description, for example, adds a sixth cell and the row disappears.
                    If parsedLine IsNot Nothing AndAlso parsedLine.Length = COLUMNS_ALL.Count Then
                        'If we are here, then we should be generating a button
                        buttons.Add(New ButtonData(headerCells, parsedLine))
                    End If
                End If
            Next


            'groups
            Dim groupedButtons = buttons.GroupBy(Function(d) d(GROUPING))

            ' The width and height stay strings and are converted where they meet arithmetic.
            ' ItemCount must parse as an integer or the Catch takes over, and a value of zero
            ' makes the Mod in the divisibility check throw.
            Dim useTab As Boolean = TabBox.Checked
            Dim width As String = WidthBox.Text
            Dim height As String = HeightBox.Text
            'ITEM PER GROUP
            Dim itemsPerGroup As Integer = Integer.Parse(ItemCount.Text)

            ' panelWidth and panelHeight are the size of one grid cell, and hPadding is the panel
            ' height left under the title label. All three are recomputed for every cell inside
            ' the loops.
            Dim panelWidth As Double
            Dim panelHeight As Single

            Dim hPadding As Integer

            ' With tabs, a single tab panel gets one tab per group key, in GroupBy order, which is
            ' the order in which each grouping first appears in the pasted rows. It is made 30
            ' taller than the entered height.
            Dim tp As BeltadorTabPanel = Nothing
            If useTab Then
                tp = CreateTabPanel(groupedButtons.Select(Function(g) g.Key).ToArray(), 0, 0, width, height + 30)
                ControlHandler.GetInstance().Add(tp, True, True)
            End If

            ' groupedButtons(index) picks the group at that position, and groupedButtons(index)(0)
            ' is its first row, whose Grouping cell names the group.
            For index As Integer = 0 To groupedButtons.Count - 1


                ' Without tabs, every group panel is a direct child of the master form. With tabs,
                ' the parent name is the tab panel's name plus "_PROGRAMMED_DO_TAB" and the group
                ' index, so the group at position index goes with the tab key at the same
                ' position.
                Dim parent As String = ControlHandler.GetInstance().MasterForm.Name
                If useTab And tp IsNot Nothing Then
                    parent = tp.Name & "_PROGRAMMED_DO_TAB" & index
                End If

                ' With tabs, each panel starts at 0,0. Without tabs, the panels sit side by side
                ' 200 down and one width apart, so with width 1344 the group at index 2 starts at
                ' x 2688.
                Dim groupPanel As DisplayObject = CreatePanel(group:=groupedButtons(index)(0)(GROUPING), x:=If(useTab, 0, (index * width)), y:=If(useTab, 0, 200), width:=width, height:=height, parent:=parent)

                ' The panel is registered before its children because the label and controls name
                ' it as their parent.
                ControlHandler.GetInstance().Add(groupPanel, True, True)

                ' The title label spans the panel's width and is 40 high, the same 40 as
                ' labelHeight below, so the control grid starts just under it.
                Dim groupLabel As BeltadorLabel = CreateLabel(group:=groupedButtons(index)(0)(GROUPING), x:=0, y:=0, width:=groupPanel.Width, height:=40, parent:=groupPanel.Name)
                groupLabel.ParentDisplayObject = groupPanel
                ControlHandler.GetInstance().Add(groupLabel, True, True)

                Dim labelHeight As Integer = 40
                Dim itemCountPerGroup As Integer = groupedButtons(index).Count

                ' This only checks that the rows fill the columns evenly. Answering No leaves
                ' through Exit Sub, which keeps any panels already added and relies on the Finally
                ' to restore the grid size.
                If itemCountPerGroup Mod itemsPerGroup > 0 Then
                    If MsgBox(String.Format("{0} does not divide into {1} evenly, proceed anyway?", itemsPerGroup, itemCountPerGroup), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                ' itemsPerGroup acts as the column count, so rows = ceiling(count / columns); 10
                ' items in 4 columns give 3 rows.
                Dim numberOfRows As Single = Math.Ceiling(itemCountPerGroup / itemsPerGroup)
                ' OutputPrefix goes on the local tags of controls built as buttons, localPrefix on
                ' the local tags of controls built as labels, and forcepre on every force tag.
                Dim OutputPrefix = $"TAGGROUP::{LocalOutBox.Text}::TAG::"
                Dim localPrefix = $"TAGGROUP::{LocalBox.Text}::TAG::"
                Dim forcepre = $"TAGGROUP::{ForceBox.Text}::TAG::"
                ' Fills the grid column by column: i is the column, j is the row and the item
                ' index is j + i * rows. With 10 items, 4 columns and 3 rows, column 0 takes items
                ' 0-2, column 1 takes 3-5, column 2 takes 6-8, and column 3 takes only item 9
                ' before index 10 ends it.
                For i = 0 To itemsPerGroup - 1
                    For j = 0 To numberOfRows - 1
                        ' For a 1000 by 600 panel with 4 columns and 3 rows, hPadding is 560,
                        ' panelWidth is 250 and panelHeight is about 186.67.
                        hPadding = (groupPanel.Height - labelHeight)
                        panelWidth = groupPanel.Width / itemsPerGroup
                        panelHeight = hPadding / numberOfRows
                        ' Ends a short last column when the grid has more cells than items; Exit
                        ' For leaves only the inner row loop.
                        If CInt(j + (i * numberOfRows)) >= itemCountPerGroup Then Exit For
                        Dim buttonRow As ButtonData = groupedButtons(index)(CInt(j + (i * numberOfRows)))

                        Dim LocalTag As String = buttonRow(LOCAL_TAG)
                        Dim forceTag As String = buttonRow(FORCE_TAG)

                        Dim dataButton As ReadDisplayObject
                        ' A row with no usable force tag (blank, or three characters or fewer such
                        ' as "N/A") and a Dangerous cell not starting with "y" becomes a
                        ' multi-state label; every other row becomes a multi-state button. The
                        ' template's input rows (force "N/A", dangerous "N/A") become labels, and
                        ' its output rows (force "BeltadorForce0100", dangerous "No") become
                        ' buttons that are not dangerous.
                        If (String.IsNullOrWhiteSpace(buttonRow(FORCE_TAG)) OrElse buttonRow(FORCE_TAG).Length <= 3) AndAlso buttonRow(DANGEROUS).ToLower.Substring(0, 1) <> "y" Then
                            ' A tag that already contains "::" is taken as a full tag path and
                            ' left alone. A bare "Local:1:I.Data.0" has no "::" and so becomes
                            ' localPrefix followed by that text.
                            LocalTag = If(Not LocalTag.Contains("::"), localPrefix + LocalTag, LocalTag)
                            forceTag = If(Not forceTag.Contains("::"), forcepre + forceTag, forceTag)
                            ' In a 1000 by 600 panel with 4 columns and 3 rows, column 1, row 2
                            ' lands at x 250 and y CInt(2 * 186.67 + 40) = 413, with a size of 245
                            ' by 182.
                            dataButton = CreateMultiStateLabel(group:=buttonRow(GROUPING), text:=buttonRow(DESCRIPTION), readTag:=LocalTag, writeTag:=forceTag, dangerous:=False, parent:=groupPanel.Name,
                                                               x:=CInt(i * (groupPanel.Width / itemsPerGroup)), y:=CInt((j * panelHeight) + labelHeight), width:=CInt(panelWidth - PADDING), height:=CInt(panelHeight - PADDING))
                        Else
                            ' Button rows take the local output group prefix instead, so the same
                            ' bare local tag resolves under a different tag group than it would
                            ' for a label.
                            LocalTag = If(Not LocalTag.Contains("::"), OutputPrefix + LocalTag, LocalTag)
                            forceTag = If(Not forceTag.Contains("::"), forcepre + forceTag, forceTag)
                            ' Dangerous is True only when the lowercased Dangerous cell begins
                            ' with "y".
                            dataButton = CreateButton(group:=buttonRow(GROUPING), text:=buttonRow(DESCRIPTION), readTag:=LocalTag, writeTag:=forceTag, dangerous:=buttonRow(DANGEROUS).ToLower.Substring(0, 1) = "y", parent:=groupPanel.Name,
                                                          x:=CInt(i * (groupPanel.Width / itemsPerGroup)), y:=CInt((j * panelHeight) + labelHeight), width:=CInt(panelWidth - PADDING), height:=CInt(panelHeight - PADDING))
                        End If
                        ' The control is linked both ways, as ParentDisplayObject and in the
                        ' panel's child list, and is then registered with ControlHandler like the
                        ' panel and label.
                        dataButton.ParentDisplayObject = groupPanel
                        groupPanel.Add(dataButton)

                        ControlHandler.GetInstance().Add(dataButton, True, True)

                    Next
                Next

                groupPanel.Height = groupPanel.Height
            Next

            ControlHandler.GetInstance().ProcessMouseClick(ControlHandler.GetInstance().MasterForm, Nothing)

            ControlHandler.GetInstance().GridSize = gs


            ' This is reached only when every group finished; a No answer to the divisibility
            ' question skips it.
            Dim success = New MessageDisplay("Success! Service Mode has been generated.", Theme.Themes.Success, ButtonType.Okay, Nothing)

        Catch ex As Exception
            ' The message and stack trace are written to a text file named with the current tick
            ' count, so each failure gets its own file. That file is then opened with the shell's
            ' default program for .txt files.
            Dim ex_answer = New MessageDisplay("Encountered a parsing error", "Opening notepad to stackTrace", Theme.Themes.Question, ButtonType.Okay, Nothing).DialogResult

            Dim errorPath As String
            errorPath = "C://rensanor/DSE 3.0/service_mode_error_" & DateTime.Now.Ticks & ".txt"
            File.WriteAllText(errorPath, ex.Message & " - " & ex.StackTrace)
            Process.Start(errorPath)
        Finally
            ' Runs on every way out of the Try, including the Exit Sub after a missing column or a
            ' No answer, so the grid size of 1 never outlasts the click.
            ControlHandler.GetInstance().GridSize = gs
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tab panel from a one-row creation table, always placed on the master form. The
    ''' tabs field holds each name followed by "||;", so keys "SLOT1 INPUTS" and "SLOT1 OUTPUTS"
    ''' give "SLOT1 INPUTS||;SLOT1 OUTPUTS||;".
    ''' </summary>
    Private Function CreateTabPanel(tabs As String(), x As Integer, y As Integer, width As Integer, height As Integer) As BeltadorTabPanel

        Dim tabTable = BeltadorTabPanel.CreationFields()
        Dim tabList As New StringBuilder
        For Each t In tabs
            tabList.Append(String.Format("{0}||;", t))
        Next
        tabTable.Rows(0).SetField("tabs", tabList.ToString)
        tabTable.Rows(0).SetField(Of Integer)("TabAlignment", TabAlignment.Top)
        ' A GUID suffix makes every generated name unique, which matters because children find
        ' their parent by name. Every Create helper uses the same pattern.
        tabTable.Rows(0)("name") = "BeltadorTabPanel-" + Guid.NewGuid.ToString
        tabTable.Rows(0)("controltype") = "BeltadorTabPanel"
        tabTable.Rows(0)("parent") = ControlHandler.GetInstance().MasterForm.Name
        tabTable.Rows(0)("x") = x
        tabTable.Rows(0)("y") = y
        tabTable.Rows(0)("zorder") = 0
        tabTable.Rows(0)("width") = width
        tabTable.Rows(0)("height") = height
        tabTable.Rows(0)("InFront") = False
        tabTable.Rows(0)("font_family") = "Arial"
        tabTable.Rows(0)("font_style") = CInt(FontStyle.Bold)
        tabTable.Rows(0)("font_size") = "14"
        Return BeltadorTabPanel.Create(tabTable)

    End Function

    ''' <summary>
    ''' A plain borderless panel at the given position under the given parent name; the group title
    ''' is a separate label placed inside it.
    ''' </summary>
    Private Function CreatePanel(group As String, x As Integer, y As Integer, width As Integer, height As Integer, parent As String) As DisplayObject

        Dim dpPanel = DisplayObject.CreationFields
        dpPanel.Rows(0)("name") = "BeltadorPanel-" + Guid.NewGuid.ToString
        dpPanel.Rows(0)("controltype") = "BeltadorPanel"
        dpPanel.Rows(0)("parent") = parent
        dpPanel.Rows(0)("x") = x
        dpPanel.Rows(0)("y") = y
        dpPanel.Rows(0)("zorder") = 0
        dpPanel.Rows(0)("width") = width
        dpPanel.Rows(0)("height") = height
        dpPanel.Rows(0)("InFront") = False


        dpPanel.Rows(0)("BorderStyle") = CInt(BorderStyle.None)
        Dim newControl = DisplayObject.Create(dpPanel)

        Return newControl
    End Function

    ''' <summary>
    ''' Title label showing the group name in bold 18 point Arial, with WhiteSmoke text on an RGB
    ''' 52, 73, 94 background, drawn in front.
    ''' </summary>
    Private Function CreateLabel(group As String, x As Integer, y As Integer, width As Integer, height As Integer, parent As String) As BeltadorLabel

        Dim label = BeltadorLabel.CreationFields
        label.Rows(0)("name") = "Label" + Guid.NewGuid.ToString
        label.Rows(0)("controltype") = "BeltadorLabel"
        label.Rows(0)("parent") = parent
        label.Rows(0)("x") = x
        label.Rows(0)("y") = y
        label.Rows(0)("zorder") = 0
        label.Rows(0)("width") = width
        label.Rows(0)("height") = height
        label.Rows(0)("InFront") = True

        label.Rows(0)("basetextstring") = group
        label.Rows(0)("backgroundcolor") = Color.FromArgb(52, 73, 94).ToArgb()
        label.Rows(0)("foregroundcolor") = Color.WhiteSmoke.ToArgb()
        label.Rows(0)("BorderStyle") = CInt(BorderStyle.None)
        label.Rows(0)("font_family") = "Arial"
        label.Rows(0)("font_style") = CInt(FontStyle.Bold)
        label.Rows(0)("font_size") = "18"
        Dim newControl As BeltadorLabel = BeltadorLabel.Create(label)
        Return newControl
    End Function

    ''' <summary>
    ''' Sets the read tag as the watch tag, then writes the control's saved table back through
    ''' UpdateTagFields with the watch tag set again. It then adds two display states that share the
    ''' description text and write tag and differ only in the "0"/"1" value, the "True"/"False"
    ''' argument and the Off/On colors.
    ''' </summary>
    Private Function CreateMultiStateLabel(group As String, text As String, readTag As String, writeTag As String, dangerous As Boolean, parent As String, Optional x As Integer = 0, Optional y As Integer = 0, Optional width As Integer = 0, Optional height As Integer = 0) As BeltadorMultistateLabel

        Dim dt = BeltadorMultistateLabel.CreationFields
        dt.Rows(0)("name") = "BeltadorMultiStateLabel_" + Guid.NewGuid.ToString
        dt.Rows(0)("controltype") = "BeltadorMultiStateLabel"
        dt.Rows(0)("parent") = parent
        dt.Rows(0)("x") = x
        dt.Rows(0)("y") = y
        dt.Rows(0)("zorder") = 0
        dt.Rows(0)("width") = width
        dt.Rows(0)("height") = height
        dt.Rows(0)("InFront") = True

        dt.Rows(0)("BorderStyle") = CInt(BorderStyle.None)


        dt.Rows(0)("tagfor_WatchTag") = readTag

        dt.Rows(0)("font_family") = "Arial"
        dt.Rows(0)("font_style") = CInt(FontStyle.Bold)
        dt.Rows(0)("font_size") = "12"

        Dim newControl As BeltadorMultistateLabel = BeltadorMultistateLabel.Create(dt)

        ' Done after Create and before the display states are added; the states take readTag
        ' directly, not from this table.
        Dim dtb As DataTable = newControl.Save
        dtb.Rows(0).SetField("tagfor_WatchTag", readTag)
        newControl.UpdateTagFields(dtb)

        'ADD DISPLAY STATES

        'OFF
        Dim off As New DisplayState("Off", readTag, "0", text, writeTag, "True", DefaultOffBackColor, DefaultOffForeColor, False)
        newControl.DisplayStates.Add(off)

        'ON
        Dim _on As New DisplayState("On", readTag, "1", text, writeTag, "False", DefaultOnBackColor, DefaultOnForecolor, False)
        newControl.DisplayStates.Add(_on)
        Return newControl

    End Function

    ''' <summary>
    ''' Same construction as CreateMultiStateLabel, except for the BeltadorMultiStateButton control
    ''' type and an extra "dangerous" field taken from the Dangerous cell.
    ''' </summary>
    Private Function CreateButton(group As String, text As String, readTag As String, writeTag As String, dangerous As Boolean, parent As String, Optional x As Integer = 0, Optional y As Integer = 0, Optional width As Integer = 0, Optional height As Integer = 0) As BeltadorMultistateButton

        Dim btn = BeltadorMultistateButton.CreationFields
        btn.Rows(0)("name") = "BeltadorMultiStateButton_" + Guid.NewGuid.ToString
        btn.Rows(0)("controltype") = "BeltadorMultiStateButton"
        btn.Rows(0)("parent") = parent
        btn.Rows(0)("x") = x
        btn.Rows(0)("y") = y
        btn.Rows(0)("zorder") = 0
        btn.Rows(0)("width") = width
        btn.Rows(0)("height") = height
        btn.Rows(0)("InFront") = True
        btn.Rows(0)("BorderStyle") = CInt(BorderStyle.None)


        btn.Rows(0)("tagfor_WatchTag") = readTag
        ' This is the only place where the dangerous flag reaches a control.
        btn.Rows(0)("dangerous") = dangerous
        btn.Rows(0)("font_family") = "Arial"
        btn.Rows(0)("font_style") = CInt(FontStyle.Bold)
        btn.Rows(0)("font_size") = "12"

        Dim newControl As BeltadorMultistateButton = BeltadorMultistateButton.Create(btn)

        Dim dtb As DataTable = newControl.Save
        dtb.Rows(0).SetField("tagfor_WatchTag", readTag)
        newControl.UpdateTagFields(dtb)

        'ADD DISPLAY STATES

        'OFF
        Dim off As New DisplayState("Off", readTag, "0", text, writeTag, "True", DefaultOffBackColor, DefaultOffForeColor, False)
        newControl.DisplayStates.Add(off)

        'ON
        Dim _on As New DisplayState("On", readTag, "1", text, writeTag, "False", DefaultOnBackColor, DefaultOnForecolor, False)
        newControl.DisplayStates.Add(_on)
        Return newControl

    End Function


    ''' <summary>
    ''' Prepares the form before first use by setting the default size and filling the tag group
    ''' lists.
    ''' </summary>
    Private Sub ServiceModeImporter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'set the size

        Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
        ' Defaults to 70% of the primary screen, e.g. 1344 by 756 on a 1920 by 1080 screen.
        WidthBox.Text = CInt(screenBounds.Width * 0.7).ToString()
        HeightBox.Text = CInt(screenBounds.Height * 0.7).ToString()


        'GET the AVAILABLE TAG GROUPS
        Dim ds As New DataSet()
        ' The schema is read first so that the TAGGROUP table and its GroupName, GroupSource,
        ' PollFrequency and Designator columns exist with their types when the file's XML is
        ' loaded.
        Dim xmlSchema = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGGROUPS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAGGROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""GroupSource"" type=""xs:string"" />              <xs:element name=""PollFrequency"" type=""xs:long"" />              <xs:element name=""Designator"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
        ds.ReadXmlSchema(New StringReader(xmlSchema))

        ' A Nothing result leads to the message and the form closing, with none of the combo boxes
        ' filled.
        Dim tagGroupXml As AlveZa.BeltaDorFile = FileHandler.getInstance().GetFile("TAGGROUP.XML")
        If tagGroupXml IsNot Nothing Then

            ds.ReadXml(New IO.MemoryStream(tagGroupXml.FileBytes))


            ' Each TAGGROUP row adds its GroupName in file order, duplicates included.
            For i = 0 To ds.Tables("TAGGROUP").Rows.Count - 1
                TagGroupNames.Add(ds.Tables("TAGGROUP").Rows(i).Item("GroupName"))
            Next

            ' Separate BindingSources over the one list give each combo box its own current item.
            ' Sharing a single source would make all three selections move together.
            Dim byGroup As New BindingSource() With {.DataSource = TagGroupNames}
            Dim localout As New BindingSource() With {.DataSource = TagGroupNames}
            Dim byForce As New BindingSource() With {.DataSource = TagGroupNames}
            LocalBox.DataSource = byGroup
            LocalOutBox.DataSource = localout
            ForceBox.DataSource = byForce

            'select a local
            Dim indexLocal As Integer = TagGroupNames.FindIndex(Function(s) s.Contains("Local"))
            ' These find the first names containing "Local" and "Force", case-sensitive. The local
            ' match is preselected in both local boxes, and a box with no match keeps whatever
            ' item binding selected.
            Dim indexForce As Integer = TagGroupNames.FindIndex(Function(s) s.Contains("Force"))
            If indexLocal >= 0 Then
                LocalBox.SelectedIndex = indexLocal
                LocalOutBox.SelectedIndex = indexLocal
            End If
            If indexForce >= 0 Then
                ForceBox.SelectedIndex = indexForce
            End If

        Else
            ' Without the tag groups none of the prefixes can be built, so the form closes.
            MsgBox("Unable to read TagGroups...form will close")
            Close()
        End If

    End Sub

    ''' <summary>
    ''' A live check that runs on every text change. It colors the first line green if all its cells
    ''' are known column names and red otherwise. For each later non-blank line, it colors the whole
    ''' line red on a wrong cell count, or only the local or force tag text when TagHandler does not
    ''' know the fully prefixed tag.
    ''' </summary>
    Private Sub TextEntered(sender As Object, e As EventArgs) Handles PasteBox.TextChanged
        Dim colorDefault As Color = Color.IndianRed
        ' Built exactly as in Button1_Click, so the check looks up the same full tag names the
        ' generator will bind.
        Dim OutputPrefix = $"TAGGROUP::{LocalOutBox.Text}::TAG::"
        Dim localPrefix = $"TAGGROUP::{LocalBox.Text}::TAG::"
        Dim forcepre = $"TAGGROUP::{ForceBox.Text}::TAG::"


        If Not String.IsNullOrEmpty(PasteBox.Text) Then


            Helpers.Suspend(PasteBox)
            ' Uses the box's own Lines, blank lines included, so indexes match what
            ' GetFirstCharIndexFromLine expects. Unlike Button1_Click, this check treats only the
            ' first line as the header.
            Dim lines = PasteBox.Lines

            Dim headers As String() = Nothing
            If lines IsNot Nothing AndAlso lines.Length > 0 Then
                headers = lines(0).Split(SplitChars, StringSplitOptions.RemoveEmptyEntries)
                ' This only checks that every cell is a known name, not that all five are present.
                ' A header with fewer names still shows green here but fails the missing-column
                ' check during generation.
                If headers IsNot Nothing AndAlso headers.All(Function(col) COLUMNS_ALL.Contains(col)) Then
                    colorDefault = Color.SeaGreen
                End If
            End If

            BackgroundRtf(colorDefault, 0)

            For index As Integer = 1 To lines.Length - 1
                'if the line is not whitespace
                If Not String.IsNullOrWhiteSpace(lines(index)) Then

                    Dim parts As String() = lines(index).Split(SplitChars, StringSplitOptions.RemoveEmptyEntries)
                    ' A row with the wrong number of cells is colored red as a whole and not
                    ' checked further.
                    If parts.Length <> COLUMNS_ALL.Count Then
                        BackgroundRtf(Color.IndianRed, index)
                        Continue For
                    End If

                    Dim multiState = True

                    ' Positions 2, 3 and 4 assume the cells come in COLUMNS_ALL order, whereas the
                    ' generator looks them up by header name.
                    Dim LocalTag = parts(2)
                    Dim forceTag = parts(3)
                    ' Same test as the generator: multiState False matches a row that becomes a
                    ' label and so gets localPrefix, while button rows get OutputPrefix. Only
                    ' button rows have their force tag checked.
                    If (String.IsNullOrWhiteSpace(forceTag) OrElse forceTag.Length <= 3) AndAlso parts(4).ToLower.Substring(0, 1) <> "y" Then
                        multiState = False
                    End If

                    Dim localTagFull = If(LocalTag.Contains("::"), LocalTag, String.Format("{0}{1}", If(multiState, OutputPrefix, localPrefix), LocalTag))
                    Dim forceTagFull = If(forceTag.Contains("::"), forceTag, forcepre + forceTag)

                    'checkTAGS
                    If TagHandler.GetInstance().TagExists(localTagFull) = False Then
                        ' Only the first occurrence of the tag text in that line is colored.
                        BackgroundRtf(Color.IndianRed, index, LocalTag)
                    End If
                    If multiState Then
                        If TagHandler.GetInstance().TagExists(forceTagFull) = False Then
                            BackgroundRtf(Color.IndianRed, index, forceTag)
                        End If
                    End If
                End If


            Next
            Helpers.Resume(PasteBox)
        End If
    End Sub

    ''' <summary>
    ''' Colors a whole line, from its first character for the line's full length.
    ''' </summary>
    Private Sub BackgroundRtf(color As Color, line As Integer)
        BackgroundRtf(color, PasteBox.GetFirstCharIndexFromLine(line), PasteBox.Lines(line).Length)
    End Sub

    ''' <summary>
    ''' Colors only the first ordinal occurrence of text within the given line.
    ''' </summary>
    Private Sub BackgroundRtf(color As Color, line As Integer, text As String)
        Dim start As Integer = PasteBox.Lines(line).IndexOf(text, StringComparison.Ordinal)
        BackgroundRtf(color, PasteBox.GetFirstCharIndexFromLine(line) + start, text.Length)
    End Sub

    ''' <summary>
    ''' Coloring works through the selection, so the caret position is saved first. After the
    ''' background is set, the selection is collapsed and the caret moved back, leaving the user's
    ''' typing position unchanged.
    ''' </summary>
    Private Sub BackgroundRtf(color As Color, start As Integer, length As Integer)
        Dim vscrollos As Integer = PasteBox.SelectionStart
        PasteBox.Select(start, length)
        PasteBox.SelectionBackColor = color
        PasteBox.SelectionLength = 0
        PasteBox.SelectionStart = vscrollos
    End Sub

    ''' <summary>
    ''' Replaces the box with a sample RTF table: an inputs section and an outputs section, each
    ''' with a title row, the five-column header row and sixteen data rows. Input rows carry "N/A"
    ''' in the force and Dangerous cells, while output rows carry force tags and "No".
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        'LOAD "TEMPLATE"
        PasteBox.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1033{\fonttbl{\f0\fnil Calibri;}{\f1\fnil\fcharset0 Calibri;}}
{\colortbl ;\red0\green0\blue0;\red255\green255\blue255;\red255\green0\blue0;\red192\green192\blue192;}
{\*\generator Riched20 10.0.18362}\viewkind4\uc1\trowd\trgaph30\trleft-30\trrh362\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx2759\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx6788\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx9577\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx12654\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx15443 
\pard\intbl\qc\cf1\f0\fs28\lang9 SLOT1 INPUTS\cell\cell\cell\cell\cell\row\trowd\trgaph30\trleft-30\trrh362\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\clbrdrt\brdrw15\brdrs\brdrcf2\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx2759\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx6788\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx9577\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx12654\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx15443 
\pard\intbl\qc\b Grouping\cell Service Mode Description\cell Local Tag in PLC\cell Beltador Force Tag\cell Dangerous?\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\clbrdrt\brdrw15\brdrs\brdrcf2 \cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc\b0\fs22 SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN0 - Spare\cell Local:1:I.Data.0\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN1 - Spare\cell Local:1:I.Data.1\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN2 - Spare\cell Local:1:I.Data.2\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\clbrdrl\brdrw15\brdrs\brdrcf3\clbrdrt\brdrw15\brdrs\brdrcf3 \cellx6788\clbrdrt\brdrw15\brdrs\brdrcf3 \cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN3 - Spare\cell Local:1:I.Data.3\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\clbrdrl\brdrw15\brdrs\brdrcf3\clbrdrb\brdrw15\brdrs\brdrcf3 \cellx6788\clbrdrb\brdrw15\brdrs\brdrcf3 \cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN4 - Spare\cell Local:1:I.Data.4\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN5 - Spare\cell Local:1:I.Data.5\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN6 - Spare\cell Local:1:I.Data.6\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN7 - Spare\cell Local:1:I.Data.7\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN8 - Spare\cell Local:1:I.Data.8\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN9 - Spare\cell Local:1:I.Data.9\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN10 -Spare\cell Local:1:I.Data.10\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN11 - Spare\cell Local:1:I.Data.11\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN12 - Spare\cell Local:1:I.Data.12\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN13 - Spare\cell Local:1:I.Data.13\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN14 - Spare\cell Local:1:I.Data.14\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 INPUTS\cell 
\pard\intbl SLOT1 IN15 -Spare\cell Local:1:I.Data.15\cell N/A\cell N/A\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\clcfpat4\clcbpat2\clshdng10000\cellx2759\clcfpat4\clcbpat2\clshdng10000\cellx6788\clcfpat4\clcbpat2\clshdng10000\cellx9577\clcfpat4\clcbpat2\clshdng10000\cellx12654\clcfpat4\clcbpat2\clshdng10000\cellx15443 
\pard\intbl\qr\cell\cell\cell\cell\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\clcfpat4\clcbpat2\clshdng10000\cellx2759\clcfpat4\clcbpat2\clshdng10000\cellx6788\clcfpat4\clcbpat2\clshdng10000\cellx9577\clcfpat4\clcbpat2\clshdng10000\cellx12654\clcfpat4\clcbpat2\clshdng10000\cellx15443 
\pard\intbl\qr\cell\cell\cell\cell\cell\row\trowd\trgaph30\trleft-30\trrh362\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx2759\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx6788\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx9577\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx12654\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx15443 
\pard\intbl\qc\fs28 SLOT1 OUTPUTS\cell\cell\cell\cell\cell\row\trowd\trgaph30\trleft-30\trrh362\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\clbrdrt\brdrw15\brdrs\brdrcf2\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx2759\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx6788\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx9577\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx12654\clbrdrb\brdrw15\brdrs\brdrcf2 \cellx15443 
\pard\intbl\qc\b Grouping\cell Service Mode Description\cell Local Tag in PLC\cell Beltador Force Tag\cell Dangerous?\cell\row\trowd\trgaph30\trleft-30\trrh362\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\clbrdrt\brdrw15\brdrs\brdrcf2 \cellx6788\cellx9577\clbrdrt\brdrw15\brdrs\brdrcf2 \cellx12654\cellx15443 
\pard\intbl\qc\b0\fs22 SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT0 - Spare\cell Local:1:O.Data.0\cell BeltadorForce0100\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT1 - Spare\cell Local:1:O.Data.1\cell BeltadorForce0101\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT2 - Spare\cell Local:1:O.Data.2\cell BeltadorForce0102\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT3 - Spare\cell Local:1:O.Data.3\cell BeltadorForce0103\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT4 - Spare\cell Local:1:O.Data.4\cell BeltadorForce0104\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT5 - Spare\cell Local:1:O.Data.5\cell BeltadorForce0105\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT6 - Spare\cell Local:1:O.Data.6\cell BeltadorForce0106\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT7 - Spare\cell Local:1:O.Data.7\cell BeltadorForce0107\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT8 -  Spare\cell Local:1:O.Data.8\cell BeltadorForce0108\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT9 -  Spare\cell Local:1:O.Data.9\cell BeltadorForce0109\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT10 -  Spare\cell Local:1:O.Data.10\cell BeltadorForce0110\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT11 -  Spare\cell Local:1:O.Data.11\cell BeltadorForce0111\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT12 - Spare\cell Local:1:O.Data.12\cell BeltadorForce0112\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT13 - Spare\cell Local:1:O.Data.13\cell BeltadorForce0113\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT14 - Spare\cell Local:1:O.Data.14\cell BeltadorForce0114\cell No\cell\row\trowd\trgaph30\trleft-30\trrh290\trpaddl30\trpaddr30\trpaddfl3\trpaddfr3
\cellx2759\cellx6788\cellx9577\cellx12654\cellx15443 
\pard\intbl\qc SLOT1 OUTPUTS\cell 
\pard\intbl SLOT1 OUT15 - Spare\cell Local:1:O.Data.15\cell BeltadorForce0115\cell No\cell\row 
\pard\sa200\sl276\slmult1\cf0\f1\par
}
"

    End Sub

    ''' <summary>
    ''' One parsed data row, read by column name through the default property, as in
    ''' row("Dangerous?"). A value is found at the same position as its name in the header array
    ''' passed in.
    ''' </summary>
    Public Class ButtonData

        Private columns As String()
        Private values As String()

        Public Sub New(columns As String(), values As String())
            Me.columns = columns
            Me.values = values
        End Sub

        ''' <summary>
        ''' Array.IndexOf matches exactly and case-sensitively, and a name missing from the header
        ''' gives Nothing rather than an exception. Values and header always have five entries each,
        ''' because only five-cell rows are built.
        ''' </summary>
        Default Public ReadOnly Property Item(column As String) As String

            Get
                Dim index As Integer = Array.IndexOf(columns, column)
                If index < 0 Then
                    Return Nothing
                End If
                Return values(index)
            End Get
        End Property
    End Class
End Class
