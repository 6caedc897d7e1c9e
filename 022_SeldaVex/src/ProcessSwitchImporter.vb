' A form that turns pasted rows of on text, off text and tag, separated by tabs or commas, into a
' generated panel of two-state switch buttons. On load it fills the tag-group list from
' TAGGROUP.XML and sizes the layout boxes from the primary screen. While text is typed,
' TextEntered colours the header, malformed rows and unknown tags. Button1_Click parses the same
' rows and builds a main panel, one column panel per column group, a header label and one button
' per row through the Create helpers. ControlHandler's grid size is dropped to 1 during generation
' and put back on success or failure.
Imports System.IO
Imports BeltadorMessaging
Public Class ProcessSwitchImporter
    Private Const ON_TEXT As String = "ON TEXT"
    Private Const OFF_TEXT As String = "OFF TEXT"
    Private Const TAG As String = "TAG"
    Private Const COLUMN_BREAK As String = "COLUMN BREAK"
    Private COLUMNS_ALL As List(Of String) = New List(Of String)({ON_TEXT, OFF_TEXT, TAG})
    ''' <summary>
    ''' Subtracted from each button's width and height so neighbouring buttons in a column leave a
    ''' small gap.
    ''' </summary>
    Private Const PADDING As Integer = 5
    ''' <summary>
    ''' ARGB colours for the buttons' Off and On display states, passed to DisplayState in
    ''' CreateButton.
    ''' </summary>
    Private DefaultOffBackColor As String = Color.LightGray.ToArgb
    Private DefaultOffForeColor As String = Color.Black.ToArgb
    Private DefaultOnBackColor As String = Color.FromArgb(39, 174, 96).ToArgb
    Private DefaultOnForecolor As String = Color.WhiteSmoke.ToArgb
    ''' <summary>
    ''' Filled once in the Load handler from TAGGROUP.XML and bound to TagBox; the selected name
    ''' becomes the group part of every tag path.
    ''' </summary>
    Private TagGroupNames As New List(Of String)
    ''' <summary>
    ''' Rows are split on either separator with empty entries removed, so "A,,B,C" yields A, B, C
    ''' and an empty cell shifts the later fields left.
    ''' </summary>
    Private SplitChars = New String() {",", vbTab}

    ''' <summary>
    ''' One parsed row: the texts for the button's On and Off states, the tag name within the
    ''' selected group, and the zero-based column it was read under.
    ''' </summary>
    Public Class SwitchData
        Public Property OnText As String
        Public Property OffText As String
        Public Property Tag As String
        Public Property Column As Integer

        Public Sub New(onText As String, offText As String, tag As String, column As Integer)
            Me.OnText = onText
            Me.OffText = offText
            Me.Tag = tag
            Me.Column = column
        End Sub
    End Class


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Saved before the Try so both the success path and the Catch can restore it after the
        ' temporary value of 1.
        Dim previousGridSize As Integer = ControlHandler.GetInstance().GridSize
        Try
            ' Parse the pasted data
            Dim lines As String() = PasteBox.Text.Split(New String() {Environment.NewLine, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim parsedData As New List(Of SwitchData)
            Dim currentColumn As Integer = 0

            For i As Integer = 0 To lines.Length - 1
                Dim line As String = lines(i).Trim()
                If String.IsNullOrEmpty(line) Then Continue For

                ' Check if this is a column break line
                If line.ToUpper().Contains(COLUMN_BREAK) Then
                    ' Every COLUMN BREAK line moves later rows to the next column, even when no
                    ' data row came before it.
                    currentColumn += 1
                    Continue For
                End If

                ' Skip the header row
                If line.ToUpper().Contains(ON_TEXT) AndAlso line.ToUpper().Contains(OFF_TEXT) AndAlso line.ToUpper().Contains(TAG) Then
                    ' A row naming all three headings is skipped wherever it appears, not only on
                    ' the first line.
                    Continue For
                End If

                ' Parse data row
                Dim columns = line.Split(SplitChars, StringSplitOptions.RemoveEmptyEntries)
                ' Rows with fewer than three fields are dropped silently here; TextEntered marks
                ' them red instead. Fields after the third are ignored.
                If columns.Length >= 3 Then
                    Dim onTextValue As String = columns(0).Trim()
                    Dim offTextValue As String = columns(1).Trim()
                    Dim tagValue As String = columns(2).Trim()
                    parsedData.Add(New SwitchData(onTextValue, offTextValue, tagValue, currentColumn))
                End If
            Next

            ' Nothing has been created and the grid size is still untouched, so returning here
            ' needs no cleanup.
            If parsedData.Count = 0 Then
                MsgBox("No valid switch data found. Please check your input format.")
                Return
            End If

            ' Create layout
            ' Grid size 1 keeps the computed positions from snapping to the grid. It is set back
            ' after the switches are added.
            ControlHandler.GetInstance().GridSize = 1

            ' Group by columns
            Dim columnGroups = parsedData.GroupBy(Function(s) s.Column)

            ' Get layout parameters
            Dim panelWidth As Integer = Integer.Parse(WidthBox.Text)
            Dim panelHeight As Integer = Integer.Parse(HeightBox.Text)
            Dim itemsPerColumn As Integer = Integer.Parse(ItemCount.Text)
            Dim paddingBetweenPanels As Integer = 20

            ' When a tab panel exists the switches go on a new tab of it, otherwise straight onto
            ' the master form.
            Dim selectedTabControl As BeltadorTabPanel = FindExistingTabControl()

            Dim mainPanel As DisplayObject
            If selectedTabControl IsNot Nothing Then
                Dim importDo As String = "Process Switches"
                AddTabToExistingTabControl(selectedTabControl, importDo)
                ' The parent name joins the tab control's name with the index of its last tab, so
                ' the tab must be added first. Subtraction binds tighter than &, so TabCount - 1
                ' is computed before joining. The width covers every column plus the gaps between
                ' them: with 384 wide and 2 columns, 384*2 + 20*1 = 788.
                mainPanel = CreatePanel("ProcessSwitches", 0, 0, (panelWidth * columnGroups.Count) + (paddingBetweenPanels * (columnGroups.Count - 1)), panelHeight, selectedTabControl.Name & "_PROGRAMMED_DO_TAB" & selectedTabControl.DisplayTabControl.TabCount - 1)
            Else
                mainPanel = CreatePanel("ProcessSwitches", 0, 0, (panelWidth * columnGroups.Count) + (paddingBetweenPanels * (columnGroups.Count - 1)), panelHeight, ControlHandler.GetInstance().MasterForm.Name)
            End If

            ControlHandler.GetInstance().Add(mainPanel, True, True)

            ' Create columns
            For Each columnGroup In columnGroups
                Dim columnSwitches = columnGroup.ToList()
                Dim columnNumber = columnGroup.Key

                ' Each row is the panel height below the 40-pixel header shared over at most
                ' itemsPerColumn switches, capped at 100. With height 400 and 6 per column,
                ' 3 switches give 120, capped to 100, and 10 switches give 60. A column with more
                ' switches than itemsPerColumn still places every one of them at that row height.
                ' When itemsPerColumn is 0, the division gives Infinity and the cap yields 100.
                Dim maxItemHeight As Double = Math.Min(100, CDbl(panelHeight - 40) / CDbl(Math.Min(itemsPerColumn, columnSwitches.Count)))

                ' The x offset comes from the column number, not the group's position: column 1
                ' sits at 384 + 20 = 404. A column number with no switches, such as a leading
                ' COLUMN BREAK, leaves an empty slot.
                Dim columnPanel As DisplayObject = CreatePanel($"Column{columnNumber}", (columnNumber * (panelWidth + paddingBetweenPanels)), 0, panelWidth, panelHeight, mainPanel.Name)
                columnPanel.ParentDisplayObject = mainPanel
                ControlHandler.GetInstance().Add(columnPanel, True, True)

                ' Add column header
                Dim headerLabel As BeltadorLabel = CreateLabel($"Process Switches - Column {columnNumber + 1}", 0, 0, columnPanel.Width, 40, columnPanel.Name)
                headerLabel.ParentDisplayObject = columnPanel
                ControlHandler.GetInstance().Add(headerLabel, True, True)

                For i As Integer = 0 To columnSwitches.Count - 1
                    Dim switchData = columnSwitches(i)
                    ' Rows stack from the header's bottom edge at the shared row height: with a
                    ' height of 60 the third switch (i = 2) starts at 40 + 120 = 160.
                    Dim yPos As Double = 40 + (i * maxItemHeight)
                    ' The same path format TextEntered checks with TagHandler, so a tag marked red
                    ' there points at a path that does not exist.
                    Dim tagPath As String = $"TAGGROUP::{TagBox.Text}::TAG::{switchData.Tag}"

                    ' Create button
                    Dim button As BeltadorMultistateButton = CreateButton(switchData.OnText, switchData.OffText, tagPath, columnPanel.Name, 0, yPos, columnPanel.Width - PADDING, maxItemHeight - PADDING)
                    button.ParentDisplayObject = columnPanel

                    ControlHandler.GetInstance().Add(button, True, True)
                Next
            Next

            ControlHandler.GetInstance().ProcessMouseClick(ControlHandler.GetInstance().MasterForm, Nothing)
            ' Restored only after every control has been added at grid size 1.
            ControlHandler.GetInstance().GridSize = previousGridSize

            Dim message As MessageDisplay = New MessageDisplay("Success! Process switches have been generated.", Theme.Themes.Success, ButtonType.Okay, Nothing)

        Catch ex As Exception
            ' Restored here too, so a failure partway through generation does not leave the grid
            ' at 1.
            ControlHandler.GetInstance().GridSize = previousGridSize
            Dim result As Windows.Forms.DialogResult = New MessageDisplay("Encountered a parsing error", "Opening notepad to stackTrace", Theme.Themes.Question, ButtonType.Okay, Nothing).DialogResult

            ' The file name includes the current tick count, so each failure writes a new file
            ' instead of overwriting the last one.
            Dim errorFilePath As String = "C://siq/DSE 3.0/process_switch_error_" & DateTime.Now.Ticks & ".txt"
            System.IO.File.WriteAllText(errorFilePath, ex.Message & " - " & ex.StackTrace)
            ' Opens the written file with the shell's default handler for .txt.
            System.Diagnostics.Process.Start(errorFilePath)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the panel from the single-row template that CreationFields returns; a new GUID in the
    ''' name keeps every generated panel unique. The name argument is not written to the row.
    ''' </summary>
    Private Function CreatePanel(name As String, x As Integer, y As Integer, width As Integer, height As Integer, parent As String) As DisplayObject
        Dim dt As DataTable = DisplayObject.CreationFields
        dt.Rows(0)("name") = "BeltadorPanel" & "-" & System.Guid.NewGuid.ToString
        dt.Rows(0)("controltype") = "BeltadorPanel"
        dt.Rows(0)("parent") = parent
        dt.Rows(0)("x") = x
        dt.Rows(0)("y") = y
        dt.Rows(0)("zorder") = 0
        dt.Rows(0)("width") = width
        dt.Rows(0)("height") = height
        dt.Rows(0)("InFront") = False
        dt.Rows(0)("BorderStyle") = 0
        Return DisplayObject.Create(dt)
    End Function

    Private Function CreateLabel(text As String, x As Integer, y As Integer, width As Integer, height As Integer, parent As String) As BeltadorLabel
        Dim dt As DataTable = BeltadorLabel.CreationFields
        ' Each label also gets a GUID-based name; the text parameter goes into basetextstring.
        dt.Rows(0)("name") = "Label" & System.Guid.NewGuid.ToString
        dt.Rows(0)("controltype") = "BeltadorLabel"
        dt.Rows(0)("parent") = parent
        dt.Rows(0)("x") = x
        dt.Rows(0)("y") = y
        dt.Rows(0)("zorder") = 0
        dt.Rows(0)("width") = width
        dt.Rows(0)("height") = height
        dt.Rows(0)("InFront") = True
        dt.Rows(0)("basetextstring") = text
        ' A dark background with light text, bold 18-point Arial, set apart from the switches
        ' below.
        dt.Rows(0)("backgroundcolor") = Color.FromArgb(52, 73, 94).ToArgb
        dt.Rows(0)("foregroundcolor") = Color.WhiteSmoke.ToArgb
        dt.Rows(0)("BorderStyle") = 0
        dt.Rows(0)("font_family") = "Arial"
        dt.Rows(0)("font_style") = 1
        dt.Rows(0)("font_size") = "18"
        Return BeltadorLabel.Create(dt)
    End Function


    ''' <summary>
    ''' Builds a multistate button watching tagPath with an Off state for value "0" and an On state
    ''' for value "1".
    ''' </summary>
    Private Function CreateButton(onText As String, offText As String, tagPath As String, parent As String, x As Integer, y As Integer, width As Integer, height As Integer) As BeltadorMultistateButton
        Dim dt As DataTable = BeltadorMultistateButton.CreationFields
        dt.Rows(0)("name") = "BeltadorMultiStateButton" & "_" & System.Guid.NewGuid.ToString
        dt.Rows(0)("controltype") = "BeltadorMultiStateButton"
        dt.Rows(0)("parent") = parent
        dt.Rows(0)("x") = x
        dt.Rows(0)("y") = y
        dt.Rows(0)("zorder") = 0
        dt.Rows(0)("width") = width
        dt.Rows(0)("height") = height
        dt.Rows(0)("InFront") = True
        dt.Rows(0)("BorderStyle") = 0
        dt.Rows(0)("tagfor_WatchTag") = tagPath
        dt.Rows(0)("dangerous") = False
        dt.Rows(0)("font_family") = "Arial"
        dt.Rows(0)("font_style") = 1
        dt.Rows(0)("font_size") = "12"

        ' After Create, the button's saved fields are read back, the watch tag is set again and
        ' applied through UpdateTagFields before the states are added.
        Dim newControl As BeltadorMultistateButton = BeltadorMultistateButton.Create(dt)
        Dim bdt As DataTable = newControl.Save
        bdt.Rows(0).SetField(Of String)("tagfor_WatchTag", tagPath)
        newControl.UpdateTagFields(bdt)
        ' The Off state shows offText in light grey with black text; the On state shows onText in
        ' green with near-white text. The "True"/"False" arguments are passed through unchanged.
        newControl.DisplayStates.Add(New DisplayState("Off", tagPath, "0", offText, tagPath, "True", DefaultOffBackColor, DefaultOffForeColor, False))
        newControl.DisplayStates.Add(New DisplayState("On", tagPath, "1", onText, tagPath, "False", DefaultOnBackColor, DefaultOnForecolor, False))
        Return newControl
    End Function

    ''' <summary>
    ''' Defaults scale with the primary screen: 1920x1080 gives a width of 384 and a height of 756,
    ''' with 6 items per column.
    ''' </summary>
    Private Sub ProcessSwitchImporter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim screenResolution As Rectangle = Screen.PrimaryScreen.Bounds

        WidthBox.Text = CInt(screenResolution.Width * 0.2).ToString
        HeightBox.Text = CInt(screenResolution.Height * 0.7).ToString
        ItemCount.Text = "6"

        Dim ds As New DataSet
        ' The schema declares TAGGROUPS holding TAGGROUP rows with GroupName, GroupSource,
        ' PollFrequency and Designator, so the XML read next lands in a table named TAGGROUP.
        ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGGROUPS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAGGROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""GroupSource"" type=""xs:string"" />              <xs:element name=""PollFrequency"" type=""xs:long"" />              <xs:element name=""Designator"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        Dim taggroupFile As AlveZa.BeltaDorFile = FileHandler.getInstance.GetFile("TAGGROUP.XML")
        If taggroupFile IsNot Nothing Then
            ' The file's bytes are read as XML into the schema-defined tables; only GroupName is
            ' used.
            ds.ReadXml(New System.IO.MemoryStream(taggroupFile.FileBytes))
            For i As Integer = 0 To ds.Tables("TAGGROUP").Rows.Count - 1
                TagGroupNames.Add(ds.Tables("TAGGROUP").Rows(i).Item("GroupName"))
            Next

            Dim bindingSrc As BindingSource = New BindingSource
            bindingSrc.DataSource = TagGroupNames
            TagBox.DataSource = bindingSrc

            ' Preselects the first group whose name contains "Switch", matched case-sensitively;
            ' when none matches, TagBox keeps the selection the binding gives it.
            Dim index As Integer = TagGroupNames.FindIndex(Function(s) s.Contains("Switch"))
            If index >= 0 Then
                TagBox.SelectedIndex = index
            End If
        Else
            ' Without tag groups no tag path can be built, so the form closes before any input is
            ' taken.
            MsgBox("Unable to read TagGroups...form will close")
            Close()
            Exit Sub
        End If
    End Sub

    Private Sub TextEntered(sender As Object, e As EventArgs) Handles PasteBox.TextChanged
        Dim error_color = Color.IndianRed
        If String.IsNullOrEmpty(PasteBox.Text) Then
            Return
        End If
        PasteBox.SuspendLayout()

        Dim lines As String() = PasteBox.Lines
        If lines IsNot Nothing AndAlso lines.Length > 0 Then
            Dim foundHeader As Boolean = False
            For Each line As String In lines
                If line.ToUpper().Contains(ON_TEXT) AndAlso line.ToUpper().Contains(OFF_TEXT) AndAlso line.ToUpper().Contains(TAG) Then
                    foundHeader = True
                    ' The loop stops at the first matching line, so IndexOf returns that same
                    ' line's index even when the header is repeated.
                    BackgroundRtf(Color.SeaGreen, Array.IndexOf(lines, line))
                    Exit For
                End If
            Next

            If Not foundHeader Then
                BackgroundRtf(Color.IndianRed, 0)
            End If
        End If

        ' Uses the same skip rules and field split as Button1_Click, so a red row here is one the
        ' importer would skip or wire to a missing tag.
        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i)
            line = line.Trim()

            If line.ToUpper().Contains(ON_TEXT) AndAlso line.ToUpper().Contains(OFF_TEXT) AndAlso line.ToUpper().Contains(TAG) Then
                Continue For
            End If

            If line.ToUpper().Contains(COLUMN_BREAK) Then
                Continue For
            End If

            If String.IsNullOrEmpty(line) Then
                Continue For
            End If

            Dim columns = line.Split(SplitChars, StringSplitOptions.RemoveEmptyEntries)
            If columns.Length < 3 Then
                BackgroundRtf(Color.IndianRed, i)
                Continue For
            End If
            Dim tagColumn As String = columns(2).Trim

            Dim tagPath As String = $"TAGGROUP::{TagBox.Text}::TAG::{tagColumn}"
            If Not TagHandler.GetInstance.TagExists(tagPath) Then
                ' Only the tag text within the line is coloured, so the rest of the row stays
                ' readable.
                BackgroundRtf(Color.IndianRed, i, tagColumn)
                Continue For
            End If
        Next

        PasteBox.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Colours an entire line by its index; an index past the last line is ignored.
    ''' </summary>
    Private Sub BackgroundRtf(color As Color, line As Integer)
        If line >= PasteBox.Lines.Length Then
            Return
        End If
        BackgroundRtf(color, PasteBox.GetFirstCharIndexFromLine(line), PasteBox.Lines(line).Length)
    End Sub

    ''' <summary>
    ''' Colours the first ordinal, case-sensitive match of inText within the given line; when it is
    ''' not found nothing changes.
    ''' </summary>
    Private Sub BackgroundRtf(color As Color, line As Integer, inText As String)
        If line >= PasteBox.Lines.Length Then
            Return
        End If

        Dim index As Integer = PasteBox.Lines(line).IndexOf(inText, StringComparison.Ordinal)
        If index < 0 Then
            Return
        End If

        BackgroundRtf(color, PasteBox.GetFirstCharIndexFromLine(line) + index, inText.Length)
    End Sub

    ''' <summary>
    ''' Colours a character range by selecting it, then collapses the selection and puts the caret
    ''' back where the user left it.
    ''' </summary>
    Private Sub BackgroundRtf(color As Color, start As Integer, length As Integer)
        Dim originalSelectionStart = PasteBox.SelectionStart
        PasteBox.Select(start, length)
        PasteBox.SelectionBackColor = color
        PasteBox.SelectionLength = 0
        PasteBox.SelectionStart = originalSelectionStart
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' A sample of seven rows, a COLUMN BREAK and four more rows, which Button1_Click turns
        ' into two columns; setting the text also runs TextEntered.
        PasteBox.Text = $"ON Text{vbTab}OFF Text{vbTab}Tag{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"COLUMN BREAK{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep{vbCrLf}" & $"Test Step ON{vbTab}Test Step OFF{vbTab}DSSwitchTestStep"
    End Sub

    Private Function FindExistingTabControl() As BeltadorTabPanel
        ' Returns the first tab panel found in the managed controls, or Nothing when there is
        ' none.
        Return ControlHandler.GetInstance().ManagedControls.Values.FirstOrDefault(Function(d) TypeOf d Is BeltadorTabPanel)
    End Function

    Private Sub AddTabToExistingTabControl(tabControl As BeltadorTabPanel, tabName As String)
        ' The generated panel is later parented to the last tab of this control through its index,
        ' as built in Button1_Click.
        tabControl.AddTab(tabName, "", 0)
    End Sub
End Class
