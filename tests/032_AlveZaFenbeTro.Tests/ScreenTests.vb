' Drives the WinForms screens end to end: the system table list and the table display over the
' engine's data, the system viewer, the search form, the annotation form, XML discovery and the
' Serv_I_View item grid. Child forms and message boxes go through AnswerDialogs. Its optional
' callback returns False for a form it doesn't handle and True once it has acted on one. Clicks on
' those forms are queued with BeginInvoke so that they run once the form is handling messages.
' Saved results are checked by reading the XML files the screens write, not the screens' own
' state.
Imports System.IO
Imports AlveZa.FenbeTro.FenbeTroControls
Imports Xunit

Public Class ScreenTests
    ''' <summary>
    ''' Reads Part.xml straight from disk, so the assertions see what the screen saved, as
    ''' Serial=Model pairs in file order.
    ''' </summary>
    Private Shared Function StoredModels(dir As String) As String()
        Dim ds As New DataSet
        ds.ReadXml(dir & "Part.xml")
        Return ds.Tables("Part").AsEnumerable.Select(Function(r) CStr(r("Serial")) & "=" & CStr(r("Model"))).ToArray
    End Function

    <Fact>
    Public Sub TableDisplay_BrowsesEditsAndDeletesARemoteTable()
        Dim dir As String = EngineData()
        Dim list As New ListSystemTables
        list.DisplayForm(EngineSystem())
        Dim lvTables As ListView = Part(Of ListView)(list, "lvTables")
        Assert.Equal("Part", lvTables.Items(0).Text)
        lvTables.Items(0).Selected = True
        Part(Of Button)(list, "cmdOpen").PerformClick()
        ' cmdOpen opens the display as a separate form, so it is found among the open forms;
        ' Single fails if more than one is open.
        Dim display As DataServTableDisplay = Application.OpenForms.OfType(Of DataServTableDisplay).Single()

        Part(Of Button)(display, "cmdLoad").PerformClick()
        Dim lvData As ListView = Part(Of ListView)(display, "lvData")
        ' Sorted on the table's date field, newest first.
        Assert.Equal({"2", "1"}, lvData.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

        ' The first item is row 2, serial S2, so the save below changes S2's model.
        lvData.Items(0).Selected = True
        Part(Of ToolStripMenuItem)(display, "mnuListEdit").PerformClick()
        Dim siv As Serv_I_View = Part(Of Serv_I_View)(display, "sivData")
        Assert.True(siv.Visible)
        ' A cell's text is checked against its field's type.
        Dim weight As Serv_I_View_Subitem = siv.Items("Weight").SubItems(1)
        weight.Text = "heavy"
        Assert.True(weight.InError)
        weight.Text = "3"
        Assert.False(weight.InError)
        siv.Items("Model").SubItems(1).Text = "M9"
        ' The save raises a message; AnswerDialogs answers it so the click doesn't block, and
        ' collects its text.
        Dim shown As List(Of String) = AnswerDialogs(Sub() Part(Of Button)(display, "cmdSaveChanges").PerformClick())
        Assert.Contains(shown, Function(s) s.StartsWith("Database Update Complete"))
        ' S1 keeps M1, and the rows stay in their order in the file.
        Assert.Equal({"S1=M1", "S2=M9"}, StoredModels(dir))

        Part(Of Button)(display, "cmdBackToEdit").PerformClick()
        ' Item 1 is row 1, S1, so deleting it leaves only S2 with its edited model.
        lvData.Items(1).Selected = True
        ' Wrapped in AnswerDialogs so that any dialog the delete raises doesn't block the test.
        AnswerDialogs(Sub() Part(Of ToolStripMenuItem)(display, "mnuListDelete").PerformClick())
        Assert.Equal({"S2=M9"}, StoredModels(dir))
        display.Close()
        list.Close()
    End Sub

    <Fact>
    Public Sub Viewer_ListsSystemsAndSavesANewOne()
        Dim dir As String = NewFolder()
        ' A fresh folder holds a copy of System.xml, so the save below leaves the shared data
        ' folder unchanged.
        File.Copy(DataFolder & "System.xml", dir & "System.xml")
        Dim viewer As New FenbeTroViewer
        viewer.DisplayForm(dir)
        Dim systems As ToolStripMenuItem = Part(Of ToolStripMenuItem)(viewer, "mnuSystems")
        ' Add New... comes first, then the one system in the copied file.
        Assert.Equal({"Add New...", "Engine stand-in"}, systems.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))

        AnswerDialogs(
            Sub() Part(Of ToolStripMenuItem)(viewer, "mnuNewSystem").PerformClick(),
            Function(f)
                If TypeOf f IsNot SystemForm Then Return False
                Part(Of TextBox)(f, "txtDisplay").Text = "Line 2"
                Part(Of TextBox)(f, "txtHostName").Text = "line2"
                ' The click is queued so that it runs after this callback has returned and the
                ' form's loop is running.
                f.BeginInvoke(New Action(AddressOf Part(Of Button)(f, "cmdSave").PerformClick))
                Return True
            End Function)
        ' The new system is appended after the existing one, at index 2.
        Assert.Equal("Line 2", systems.DropDownItems(2).Text)
        Dim saved As New DataSet
        saved.ReadXml(dir & "System.xml")
        ' The file now holds both systems, in the order they were added.
        Assert.Equal({"Engine stand-in", "Line 2"}, saved.Tables("SYSTEM").AsEnumerable.Select(Function(r) CStr(r("Display"))))
        viewer.Close()
    End Sub

    ''' <summary>
    ''' Runs once with the criteria applied and once without; the same criterion is entered on the
    ''' search form both times.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub TableDisplay_LoadsAPageOfTheRowsTheSearchFormSelects(useCriteria As Boolean)
        EngineData()
        Dim ds As DataSet = TableSet()
        ' Part's row in the Table table; its Table_Field and Table_KeyField child rows give the
        ' display the fields and key fields.
        Dim dr As DataRow = ds.Tables("Table").Select("Name='Part'")(0)
        Dim lookups As New DataSet
        lookups.ReadXml(DataFolder & "IDLookups.xml")
        Dim display As New DataServTableDisplay
        ' The display is opened on the row directly, not through ListSystemTables, with the
        ' lookups read from IDLookups.xml.
        display.Show(EngineSystem(), dr, dr.GetChildRows("Table_Field"), dr.GetChildRows("Table_KeyField"), lookups)

        AnswerDialogs(Sub() Part(Of ToolStripMenuItem)(display, "mnuShowCriteria").PerformClick(),
                      Function(f)
                          If TypeOf f IsNot SearchForm Then Return False
                          ' The search form is driven in one queued call, ending with Close so
                          ' that control returns to the display.
                          f.BeginInvoke(Sub()
                                            Dim fields As ComboBox = Part(Of ComboBox)(f, "cboField")
                                            ' The combo holds ObjectComboItem entries, matched on
                                            ' the shown caption Serial Number, which is the Serial
                                            ' field.
                                            fields.SelectedItem = fields.Items.Cast(Of ObjectComboItem).Single(Function(i) i.Display = "Serial Number")
                                            Part(Of TextBox)(f, "txtSearch").Text = "S2"
                                            Part(Of Button)(f, "cmdAddText").PerformClick()
                                            Part(Of Button)(f, "cmdSearch").PerformClick()
                                            f.Close()
                                        End Sub)
                          Return True
                      End Function)
        ' Unless Use Criteria is checked, the criteria are kept but all rows load.
        If useCriteria Then Part(Of ToolStripMenuItem)(display, "mnuCriteria").PerformClick()
        ' Paging is turned on before the load, so the label reports pages; both rows fit on the
        ' one page.
        Part(Of ToolStripMenuItem)(display, "mnuPageData").PerformClick()
        Part(Of Button)(display, "cmdLoad").PerformClick()
        Assert.Equal(If(useCriteria, {"2"}, {"2", "1"}), Part(Of ListView)(display, "lvData").Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Assert.Equal("Page 1 of 1", Part(Of Label)(display, "lblDisplayPos").Text)
        display.Close()
    End Sub

    ''' <summary>
    ''' Opens the annotation form on the stand-in and runs a step on its thread every 20 ms, given the
    ''' form and its source rows, until the step returns True; then closes the form.
    ''' </summary>
    Private Shared Sub OnAnnotationForm(anno As TableAnnotation, stepDone As Func(Of Form, ListView, Boolean))
        AnswerDialogs(Sub() BeltadorTableAnnotationForm.ShowTableAnnotationForm("127.0.0.1", "19336", anno),
                      Function(f)
                          If TypeOf f IsNot BeltadorTableAnnotationForm Then Return False
                          Dim rows As ListView = Part(Of ListView)(f, "SourceListView")
                          Dim steps As Action = Nothing
                          ' Each poll queues the next with BeginInvoke instead of looping, so the
                          ' form keeps handling messages, and the loads it started can finish
                          ' between polls.
                          steps = Sub()
                                      Threading.Thread.Sleep(20)
                                      If stepDone(f, rows) Then
                                          f.Close()
                                      Else
                                          f.BeginInvoke(steps)
                                      End If
                                  End Sub
                          f.BeginInvoke(steps)
                          Return True
                      End Function)
    End Sub

    <Fact>
    Public Sub AnnotationForm_WritesANoteOnTheSelectedRow()
        Dim dir As String = EngineData()
        ' The SourceTable column checked below is the one named by AnnotationSourceTablefield.
        Dim anno As New TableAnnotation("PartNotes", "Model", "Part", "Serial", "Serial", New List(Of String) From {"Serial"}, "PartNote", "Note", "SourceIdentifier") With {.AnnotationSourceTablefield = "SourceTable"}
        Dim saved As Boolean = False
        ' Waits for the rows, notes the row S2 and saves, then waits for the saved note and the refreshed list.
        OnAnnotationForm(anno, Function(f, rows)
                                   If Not saved AndAlso rows.Items.Count > 0 Then
                                       ' S2 is found by its text, so the step doesn't depend on
                                       ' the order of the list.
                                       rows.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "S2").Selected = True
                                       Part(Of TextBox)(f, "NoteTB").Text = "checked twice"
                                       Part(Of TextBox)(f, "UserTB").Text = "op7"
                                       Part(Of Button)(f, "MetroButton1").PerformClick()
                                       ' Set once, so that later polls wait for the result instead
                                       ' of saving again.
                                       saved = True
                                       Return False
                                   End If
                                   Return saved AndAlso File.Exists(dir & "PartNote.xml") AndAlso rows.Items.Count > 0 AndAlso rows.SelectedItems.Count = 0
                               End Function)
        Dim notes As New DataSet
        notes.ReadXml(dir & "PartNote.xml")
        ' Single also checks that the save wrote exactly one note.
        Dim note As DataRow = notes.Tables("PartNote").Rows.Cast(Of DataRow).Single()
        ' Columns are compared as strings: TableAnnotationName is the annotation's name,
        ' PartNotes, and SourceIdentifier is the chosen row's serial, S2.
        Assert.Equal({"Part", "checked twice", "op7", "PartNotes", "S2"}, {"SourceTable", "Note", "User", "TableAnnotationName", "SourceIdentifier"}.Select(Function(c) CStr(note(c))))
    End Sub

    <Fact>
    Public Sub AnnotationForm_SearchesTheShownPage()
        Dim dir As String = EngineData()
        ' The file's text is kept so that the Finally block can restore the shared data even if
        ' the form fails.
        Dim parts As String = File.ReadAllText(dir & "Part.xml")
        Dim ds As New DataSet
        ds.ReadXml(dir & "Part.xml")
        ' Twelve rows, T03 to T14, match a search for T. At ten a page they fill page 1 and two
        ' rows of page 2.
        For i As Integer = 3 To 14
            ds.Tables("Part").Rows.Add(i, "T" & i.ToString("00"), "M1", 1, i, "2024-01-04T00:00:00")
        Next
        ds.WriteXml(dir & "Part.xml")
        Dim anno As New TableAnnotation("PartNotes", "Model", "Part", "Serial", "Serial", New List(Of String) From {"Serial"}, "PartNote", "Note", "SourceIdentifier")
        Dim shown As String() = Nothing
        Try
            Dim searched As Boolean = False
            ' Waits for the first page, searches "T" on page 2 and waits for its rows.
            OnAnnotationForm(anno, Function(f, rows)
                                       If rows.Items.Count = 0 Then Return False
                                       If Not searched Then
                                           ' Clearing the list means that the next poll returning
                                           ' true sees only rows put there by the paged search.
                                           rows.Items.Clear()
                                           Part(Of TextBox)(f, "SearchTextBox").Text = "T"
                                           Part(Of Button)(f, "PageUpButton").PerformClick()
                                           searched = True
                                           Return False
                                       End If
                                       shown = rows.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                                       Return True
                                   End Function)
        Finally
            File.WriteAllText(dir & "Part.xml", parts)
        End Try
        ' Ten a page, sorted on Serial descending: T14 … T05, then T04, T03.
        Assert.Equal({"T04", "T03"}, shown)
    End Sub

    <Fact>
    Public Sub AnnotationForm_ShowsOneLoadOfOverlappingSearches()
        EngineData()
        Dim anno As New TableAnnotation("PartNotes", "Model", "Part", "Serial", "Serial", New List(Of String) From {"Serial"}, "PartNote", "Note", "SourceIdentifier")
        ' Counts the polls after the searches; -1 marks that they haven't run yet.
        Dim waited As Integer = -1
        Dim shown As String() = Nothing
        ' Waits for the rows, searches twice while the form's thread is held so that both loads overlap, then waits.
        OnAnnotationForm(anno, Function(f, rows)
                                   If waited < 0 Then
                                       If rows.Items.Count = 0 Then Return False
                                       For i As Integer = 1 To 2
                                           Part(Of Button)(f, "SearchButton").PerformClick()
                                           Threading.Thread.Sleep(300)
                                       Next
                                   End If
                                   waited += 1
                                   ' Fifteen more polls of at least 20 ms each, about 300 ms, give
                                   ' both loads time to land.
                                   If waited < 15 Then Return False
                                   shown = rows.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                                   Return True
                               End Function)
        ' Two rows shown once; a second load added on top of the first would show four.
        Assert.Equal({"S2", "S1"}, shown)
    End Sub

    ''' <summary>
    ''' Runs with each of the combo's first two read modes; both must find the one Part table.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub XmlDiscovery_ScansAFileAndHandsOnTheChosenTable(readMode As Integer)
        Dim picked As DataTable = Nothing
        Dim pickedFile As String = Nothing
        Dim discovery As New XMLDiscovery
        AddHandler discovery.TableSelected, Sub(dt, file, schema)
                                                picked = dt
                                                pickedFile = file
                                            End Sub
        discovery.Show()
        Part(Of TextBox)(discovery, "txtDataFile").Text = DataFolder & "Part.xml"
        Part(Of ComboBox)(discovery, "ComboBox1").SelectedIndex = readMode
        Part(Of Button)(discovery, "cmdScan").PerformClick()
        Dim tables As ListView = Part(Of ListView)(discovery, "lvTable")
        Assert.Equal({"Part"}, tables.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        tables.Items(0).Selected = True
        Part(Of Button)(discovery, "cmdSelectTable").PerformClick()
        ' The data file holds two Part rows, and the handler receives the file path as typed.
        Assert.Equal(2, picked.Rows.Count)
        Assert.Equal(DataFolder & "Part.xml", pickedFile)
        discovery.Close()
    End Sub

    ''' <summary>An item view of two columns in a shown form.</summary>
    Private Shared Function ItemView(host As Form) As Serv_I_View
        Dim siv As New Serv_I_View With {.Size = New Size(500, 300)}
        host.Controls.Add(siv)
        host.Show()
        siv.Columns.Add(New Serv_I_View_Column With {.Width = 200, .Height = 20, .Text = "Description"})
        siv.Columns.Add(New Serv_I_View_Column With {.Width = 150, .Height = 20, .Text = "Value"})
        Return siv
    End Function

    Private Shared Function ItemCell(siv As Serv_I_View, row As Integer, col As Integer) As Control
        ' Cells are named Cell_row_col inside the view's pnlMe panel, so Cell_18_1 is row 18's
        ' second column.
        Return Part(Of Panel)(siv, "pnlMe").Controls("Cell_" & row & "_" & col)
    End Function

    ''' <summary>Raises a header's mouse event with the pointer placed at X on it.</summary>
    Private Shared Sub HeaderMouse(header As Control, handler As String, button As MouseButtons, x As Integer)
        ' The cursor and the event both carry the point, at Y 10, inside the header.
        Cursor.Position = header.PointToScreen(New Point(x, 10))
        ' The protected OnMouse method is called through reflection, so the event is raised
        ' without real input.
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(header, {New MouseEventArgs(button, 0, x, 10, 0)})
    End Sub

    <Fact>
    Public Sub ItemView_StopsSizingAColumnReleasedOutsideItsGrip()
        Using host As New Form With {.Size = New Size(600, 400)}
            Dim siv As Serv_I_View = ItemView(host)
            Dim header As Control = Part(Of Panel)(siv, "pnlMe").Controls("ColumnHeader_0")
            ' Pressed on the right grip of the 200 wide header, dragged in one move to X 100, out of the grip.
            HeaderMouse(header, "OnMouseMove", MouseButtons.None, 195)
            HeaderMouse(header, "OnMouseDown", MouseButtons.Left, 195)
            HeaderMouse(header, "OnMouseMove", MouseButtons.Left, 100)
            HeaderMouse(header, "OnMouseUp", MouseButtons.Left, 100)
            ' The width follows the drag: 200 - (195 - 100) = 105.
            Assert.Equal(105, header.Width)
            ' After the release a move with no button pressed leaves the width alone.
            HeaderMouse(header, "OnMouseMove", MouseButtons.None, 60)
            Assert.Equal(105, header.Width)
        End Using
    End Sub

    <Fact>
    Public Sub ItemView_KeepsTheEditsOfEveryRow()
        Using host As New Form With {.Size = New Size(600, 400)}
            Dim siv As Serv_I_View = ItemView(host)
            For i As Integer = 0 To 19
                Dim itm As Serv_I_View_Item = siv.Items.Add("Field " & i)
                ' Each value cell is made editable. Rows after 0 get a String validation type, so
                ' both kinds of row are covered.
                itm.SubItems.Add("v" & i, itm).ReadOnly = False
                If i > 0 Then itm.SubItems(1).ValidationType = GetType(String)
            Next
            ' Row 0 has no validation type; row 18 lies below the placeholder rows, so its cells are made new.
            ItemCell(siv, 0, 1).Text = "edited 0"
            ItemCell(siv, 18, 1).Text = "edited 18"
            Assert.Equal({"edited 0", "edited 18"}, {0, 18}.Select(Function(r) siv.Items(r).SubItems(1).Text))
        End Using
    End Sub

    <Fact>
    Public Sub ItemView_FindsAndRemovesRowsMadeFromText()
        Using host As New Form With {.Size = New Size(600, 400)}
            Dim siv As Serv_I_View = ItemView(host)
            ' An item made from text has one subitem and no tag.
            For i As Integer = 0 To 3
                siv.Items.Add("Field " & i)
            Next
            siv.Items(3).Tag = "Last"
            ' Indexing by a string finds the item whose Tag matches.
            Assert.Same(siv.Items(3), siv.Items("Last"))
            siv.Items.RemoveAt(0)
            siv.Items.RemoveAt(0)
            ' After Field 0 and Field 1 go, the remaining cells are renamed to rows 0 and 1, so
            ' lookups by name still work.
            Assert.Equal({"Field 2", "Field 3"}, {0, 1}.Select(Function(r) ItemCell(siv, r, 0).Text))
            ' Each row's second cell moves up with its first, so the two columns stay on the same
            ' line.
            Assert.Equal({0, 1}.Select(Function(r) ItemCell(siv, r, 0).Top), {0, 1}.Select(Function(r) ItemCell(siv, r, 1).Top))
        End Using
    End Sub
End Class
