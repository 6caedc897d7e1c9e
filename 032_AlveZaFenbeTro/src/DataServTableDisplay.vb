' A Windows Forms window that loads the rows of one configured table, lists them, pages through
' them, and lets the user edit, add, save or delete a single row. Rows come either from a database
' interface object attached to the Table in Show, or from HTTP requests to an engine on sHost
' whose XML responses carry a serialized DataTable, DataSet or XML text. Loaded rows live in the
' first table of dsWorking, which feeds both the list view lvData and the per-field editor
' sivData. Each list item keeps its source DataRow in Tag, so edits and deletes can find that row
' again. Show must run before any load, because it builds myTable, the lookup collection and the
' Database object. iViewMode, iCurrentRow, iPage and bNewRow are the shared state that the
' navigation buttons, ToggleEdit and SaveChanges read and change.
Imports System.IO
Imports System.Xml
Imports AlveZa.FenbeTro.FenbeTroControls
Imports AlveZa.Global


''' <summary>
''' Holds at most one table definition at a time; every load, save and delete works against myTable
''' and the first table of dsWorking.
''' </summary>
Public Class DataServTableDisplay

    ''' <summary>
    ''' Picks the route for loads, row-uniqueness checks and saves: ViaDSE builds HTTP requests to
    ''' the engine on sHost, and ViaDirectConection calls methods on myTable.Database.
    ''' </summary>
    Private Enum AccessMethods
        ViaDSE
        ViaDirectConection
    End Enum

    ''' <summary>
    ''' Edit shows one row at a time in sivData, with one editor line per field; List shows every
    ''' loaded row in lvData.
    ''' </summary>
    Private Enum ViewModes
        Edit
        List
    End Enum

    ''' <summary>
    ''' Built by Show from the table, field and key-field rows; it carries the field list, storage
    ''' type, schema style, connection string and the Database object used by the direct loads.
    ''' </summary>
    Private myTable As Table
    ''' <summary>
    ''' Replaced by ApplySearchCriteria when the search dialog completes; loads only use it when the
    ''' Use Criteria menu item was checked at the time cmdLoad ran.
    ''' </summary>
    Private myCriteria As New CriterionCollection
    ''' <summary>
    ''' Nothing until the first load, and each load replaces it entirely; Tables(0) is the working
    ''' table, and rows added for new records are appended to it.
    ''' </summary>
    Private dsWorking As DataSet
    ''' <summary>
    ''' The raw lookup DataSet; ColumnIsNotAParameter filters its "SOURCE" table to find fields that
    ''' act as lookup parameters.
    ''' </summary>
    Private dsLookups As DataSet
    ''' <summary>
    ''' Compiled from the same lookup DataSet in Show; it is queried by keys of the form
    ''' TABLE::&lt;table&gt;::FIELD::&lt;field&gt;.
    ''' </summary>
    Private colLookups As LookupListCollection
    ''' <summary>
    ''' Kept in step with the mnuDirectSQL check state by radDirect_CheckedChanged.
    ''' </summary>
    Private iAccessMethod As AccessMethods = AccessMethods.ViaDSE
    Private iViewMode As ViewModes = ViewModes.List
    ''' <summary>
    ''' Replaced in Show by the system row's IP, or its HostName when IP is empty; used in every
    ''' engine URL and swapped into SQL connection strings in place of localhost.
    ''' </summary>
    Private sHost As String = "localhost"
    Private sPort As String = "19336"
    ''' <summary>
    ''' One-based once a paged load starts, because cmdLoad sets it to 1; the Next and Previous
    ''' buttons move it by one and then reload.
    ''' </summary>
    Private iPage As Integer = 0
    ''' <summary>
    ''' Total page count, computed as the ceiling of total rows divided by iPerPage; for example 250
    ''' rows at 100 per page gives 3 pages.
    ''' </summary>
    Private iPages As Integer = 0
    ''' <summary>
    ''' Read from udResultsPerPage when a paged load starts; the up-down's minimum of 1 keeps it
    ''' above zero as a divisor.
    ''' </summary>
    Private iPerPage As Integer = 0
    ''' <summary>
    ''' Index into dsWorking.Tables(0).Rows of the row being edited; -1 means no row is chosen, and
    ''' ToggleEdit changes it to 0 when entering Edit mode.
    ''' </summary>
    Private iCurrentRow As Integer = -1
    ''' <summary>
    ''' Copied from mnuPageData.Checked by cmdLoad, so changing the menu has no effect on loading
    ''' until the next Load click.
    ''' </summary>
    Private bPagingNow As Boolean = False
    ''' <summary>
    ''' Copied from mnuCriteria.Checked by cmdLoad; the load methods clear it when the user agrees
    ''' to load without any criteria.
    ''' </summary>
    Private bUsingCriteria As Boolean = False
    Private bShowLookupParms As Boolean = False
    Private sSortField As String = ""
    Private sSortDirection As String = ""
    ''' <summary>
    ''' Lives inside the mnuPageData drop-down, placed there by the Load handler.
    ''' </summary>
    Private udResultsPerPage As New NumericUpDown
    ''' <summary>
    ''' True while a row exists only locally and has not been saved; SaveChanges then sends it as an
    ''' insert, and IsExisting removes the row if the user abandons it.
    ''' </summary>
    Private bNewRow As Boolean = False



    ''' <summary>
    ''' A ToolStrip drop-down can hold ordinary controls only through a ToolStripControlHost, so the
    ''' up-down and its label go into a borderless Panel that is then wrapped in a host. The label
    ''' sits to the right of the up-down, and the panel is sized to their combined width. The
    ''' up-down accepts 1 to 5000 rows per page in steps of 25 and starts at 100.
    ''' </summary>
    Private Sub DataServTableDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim lblRowsPerPage As New Label
        lblRowsPerPage.AutoSize = True
        lblRowsPerPage.Text = "rows/page"
        lblRowsPerPage.BackColor = mnuPageData.BackColor

        Dim pNumericHost As New Panel
        pNumericHost.BorderStyle = BorderStyle.None
        pNumericHost.Height = udResultsPerPage.Height
        udResultsPerPage.Width = 75
        udResultsPerPage.Minimum = 1
        udResultsPerPage.Maximum = 5000
        udResultsPerPage.Increment = 25
        udResultsPerPage.Value = 100
        udResultsPerPage.Location = New Point(0, 0)
        lblRowsPerPage.Location = New Drawing.Point(udResultsPerPage.Width, 0)
        pNumericHost.Width = udResultsPerPage.Width + lblRowsPerPage.PreferredWidth
        pNumericHost.Controls.Add(udResultsPerPage)
        pNumericHost.Controls.Add(lblRowsPerPage)
        pNumericHost.BackColor = mnuPageData.BackColor

        Dim tshNumeric As New ToolStripControlHost(pNumericHost)
        mnuPageData.DropDownItems.Add(tshNumeric)

    End Sub

    ''' <summary>
    ''' Shadows Form.Show with an overload that first configures the window from the system, table,
    ''' field, key-field and lookup rows, and only then shows the form. All loads depend on this
    ''' setup.
    ''' </summary>
    Public Overloads Sub Show(drSystem As DataRow, drTable As DataRow, drFields() As DataRow, drKeyFields() As DataRow, dsIdLookups As DataSet)


        ' IIf evaluates both branches, so both the IP and HostName columns must exist in the
        ' system row even when IP is non-empty.
        sHost = IIf(drSystem("IP") = "", drSystem("HostName"), drSystem("IP"))

        Me.Text = "Table '" & drTable("Name") & "' on " & drSystem("HostName")

        ' Fields and key fields describe the table; the Database object is attached further down,
        ' once the connection string has been adjusted.
        myTable = New Table(drTable, drFields, drKeyFields)

        dsLookups = dsIdLookups
        colLookups = Functions.CompileLookupListCollectionFromDataset(dsIdLookups, {""})


        ' For XML storage both access-method menu items are disabled, so the access method stays
        ' at its current value, which starts as ViaDSE.
        If myTable.StorageType = Table.DataStoreType.XML Then

            mnuDirectSQL.Enabled = False
            mnuFromDSE.Enabled = False

        End If

        ' Fills the sort combos; it needs only the field rows.
        SetComboBoxes(drFields)

        ' Adds the editor's two columns. Editor items themselves are created lazily in
        ' PopulateEditControls.
        SetServIView()

        'swap out sqlserver host up here so we don't have to keep changing it.
        If myTable.StorageType = Table.DataStoreType.SQL Then

            ' The search runs on an upper-cased copy so any casing of localhost is found. Mid is
            ' one-based, so the offset needs the +1, and it returns the 9 characters with their
            ' original casing so Replace matches them exactly. Replace is limited to the first
            ' occurrence. Example: "Server=LocalHost;..." gives offset 7, Mid returns "LocalHost",
            ' and that text becomes sHost.
            Dim iOffset As Integer = myTable.ConnectionString.ToUpper.IndexOf("LOCALHOST")
            If iOffset > -1 Then
                Dim sFound As String = Mid(myTable.ConnectionString, iOffset + 1, 9)
                myTable.ConnectionString = Replace(myTable.ConnectionString, sFound, sHost, 1)
            End If

        End If

        ' Creates the storage-specific database interface. Only the SQL case uses the rewritten
        ' myTable.ConnectionString; the other cases read the connection string straight from
        ' drTable, so the localhost swap has no effect on them.
        Select Case myTable.StorageType

            Case Table.DataStoreType.SQL
                myTable.Database = New BeltadorSQLInterface(myTable.ConnectionString)
                myTable.StorageType = Table.DataStoreType.SQL

            Case Table.DataStoreType.Oracle
                myTable.Database = New BeltadorOracleInterface(drTable("ConnectionString"))
                myTable.StorageType = Table.DataStoreType.Oracle

            Case Table.DataStoreType.XML
                myTable.Database = New BeltadorXMLInterface(drTable("ConnectionString"), drTable("SchemaLocation"), drTable("SchemaStyle"))
                myTable.StorageType = Table.DataStoreType.XML

            Case Table.DataStoreType.OracleManaged
                myTable.Database = New FenbeTrobase_OracleManaged(drTable("ConnectionString"))

            Case Table.DataStoreType.MySQL
                myTable.Database = New FenbeTrobase_MySQL(drTable("ConnectionString"))
                myTable.StorageType = Table.DataStoreType.MySQL

        End Select

        ' The list view is set up before Me.Show so the form appears with it already configured.
        Functions.SetDoubleBuffered(lvData)
        Me.Show()

    End Sub

    ''' <summary>
    ''' Engine path for loading. It requests either every row or one page through GetData, decodes
    ''' the payload into dsWorking, and then redraws through SetView. With paging on, a GetRowCount
    ''' request is sent first so the page label can show the page total.
    ''' </summary>
    Private Sub LoadAllRemoteData()

        Dim dsResponse As New DataSet
        Dim dtData As DataTable = Nothing

        ' Use Criteria is checked but no criteria exist. Answering No leaves dsWorking unchanged;
        ' otherwise bUsingCriteria is cleared, so this load and later ones run without criteria.
        If bUsingCriteria And myCriteria.Count = 0 Then

            If MsgBox("Search Criteria collection is empty, continue loading all records?", MsgBoxStyle.Question, "Option Mismatch, No Criteria Defined") = MsgBoxResult.No Then Exit Sub
            bUsingCriteria = False

        End If
        ' The criteria go to the engine only when Use Criteria is checked, as the direct loads use them.
        Dim sCriteria As String = Uri.EscapeDataString(Functions.SerializeToBase64(If(bUsingCriteria, myCriteria, New CriterionCollection)))

        ' The row count comes back as text in ObjectData of the first row of the first table.
        ' Example: 1234 rows at 100 per page gives Ceiling(12.34) = 13 pages.
        If bPagingNow Then

            Dim dsCount As New DataSet
            iPerPage = Integer.Parse(udResultsPerPage.Value.ToString)
            Dim totalPath As String = "http://" & sHost & ":19336/GetRowCount?Table=" & myTable.Name & "&Criteria=" & sCriteria & vbCrLf & vbCrLf
            dsCount.ReadBeltadorEngineXML(totalPath)
            Dim iTotalRows As Integer = Integer.Parse(dsCount.Tables(0).Rows(0).Item("ObjectData"))

            iPages = Math.Ceiling(iTotalRows / iPerPage)

            lblDisplayPos.Text = "Page " & iPage.ToString & " of " & iPages


        End If

        ' RowsPerPage is the up-down value when paging and -1 otherwise; PageNumber is always
        ' sent. An empty sort field is sent as an empty parameter.
        Dim sPath As String = "http://" & sHost & ":19336/GetData?Table=" & myTable.Name & _
                      "&SortField=" & sSortField & _
                      "&SortDirection=" & sSortDirection & _
                      "&Criteria=" & sCriteria & _
                      "&RowsPerPage=" & If(bPagingNow, udResultsPerPage.Value.ToString, "-1") & "&PageNumber=" & iPage.ToString & vbCrLf & vbCrLf

        dsResponse.ReadBeltadorEngineXML(sPath)

        ' The payload is decoded by ObjectClass when ResponseStatus is "1": a System.DataTable is
        ' plain Base64 and gets wrapped in a new DataSet, while a System.DataSet is compressed
        ' Base64. Every other response, including one with any other status, has ObjectData read
        ' as DataSet XML text.
        If dsResponse.Tables("Response").Rows(0).Item("ResponseStatus") = "1" And dsResponse.Tables("Response").Rows(0).Item("ObjectClass") = "System.DataTable" Then

            dtData = CType(Functions.DeserializeFromBase64(dsResponse.Tables("Response").Rows(0).Item("ObjectData")), DataTable)

            dsWorking = New DataSet
            dsWorking.Tables.Add(dtData)

        ElseIf dsResponse.Tables("Response").Rows(0).Item("ResponseStatus") = "1" And dsResponse.Tables("Response").Rows(0).Item("ObjectClass") = "System.DataSet" Then

            dsWorking = CType(Functions.DeserializeCompressedObjectFromBase64(dsResponse.Tables("Response").Rows(0).Item("ObjectData")), DataSet)

        Else

            Dim dsRead As New DataSet
            dsRead.ReadXml(New StringReader(dsResponse.Tables("Response").Rows(0).Item("ObjectData")))
            dtData = dsRead.Tables(0)

            ' A copy of the parsed DataSet becomes the working set.
            dsWorking = dsRead.Copy

        End If

        SetView()

    End Sub


    ''' <summary>
    ''' Direct path that loads every matching row through myTable.Database in one call, with no
    ''' paging, then redraws.
    ''' </summary>
    Private Sub LoadAllData()

        Dim dtData As DataTable = Nothing

        If bUsingCriteria And myCriteria.Count = 0 Then

            If MsgBox("Search Criteria collection is empty, continue loading all records?", MsgBoxStyle.Question, "Option Mismatch, No Criteria Defined") = MsgBoxResult.No Then Exit Sub
            bUsingCriteria = False

        End If

        If bUsingCriteria Then

            ' A sort direction of "ASC" maps to Ascending, and any other text, including empty,
            ' maps to Descending; the enum is passed as its integer value.
            dtData = myTable.Database.GetData(myTable, myCriteria, sSortField, CInt(If(sSortDirection = "ASC", ComponentModel.ListSortDirection.Ascending, ComponentModel.ListSortDirection.Descending)))

        Else

            dtData = myTable.Database.GetData(myTable, sSortField, CInt(If(sSortDirection = "ASC", ComponentModel.ListSortDirection.Ascending, ComponentModel.ListSortDirection.Descending)))

        End If

        ' Any unsaved local rows, including a pending new row, are discarded along with the old
        ' DataSet.
        dsWorking = New DataSet
        dsWorking.Tables.Add(dtData)

        SetView()

    End Sub

    ''' <summary>
    ''' Direct path for one page. It needs iPage and iPerPage set first: cmdLoad sets both, and the
    ''' Next and Previous buttons adjust iPage. The page total is recounted on every call, so rows
    ''' added or removed elsewhere change it.
    ''' </summary>
    Private Sub LoadPagedData()

        Dim dtData As DataTable = Nothing

        If bUsingCriteria And myCriteria.Count = 0 Then

            If MsgBox("Search Criteria collection is empty, continue loading all records?", MsgBoxStyle.Question, "Option Mismatch, No Criteria Defined") = MsgBoxResult.No Then Exit Sub
            bUsingCriteria = False

        End If

        If bUsingCriteria Then

            ' The count and the page request use the same criteria, so the page total matches the
            ' filtered rows; for example 501 matching rows at 100 per page gives 6 pages.
            iPages = Math.Ceiling(myTable.Database.RowsInTable(myTable.DatabaseName, myCriteria) / iPerPage)
            dtData = myTable.Database.GetData(myTable, myCriteria, iPerPage, iPage, sSortField, CInt(If(sSortDirection = "ASC", ComponentModel.ListSortDirection.Ascending, ComponentModel.ListSortDirection.Descending)))

        Else

            iPages = Math.Ceiling(myTable.Database.RowsInTable(myTable.DatabaseName) / iPerPage)
            dtData = myTable.Database.GetData(myTable, iPerPage, iPage, sSortField, CInt(If(sSortDirection = "ASC", ComponentModel.ListSortDirection.Ascending, ComponentModel.ListSortDirection.Descending)))

        End If

        ' Shows the one-based page number, for example "Page 2 of 6".
        lblDisplayPos.Text = "Page " & iPage.ToString & " of " & iPages

        dsWorking = New DataSet
        dsWorking.Tables.Add(dtData)

        SetView()

    End Sub


    ''' <summary>
    ''' Only the right button opens the context menu, placed at the mouse position relative to
    ''' lvData.
    ''' </summary>
    Private Sub lvData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvData.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            mnuListPopup.Show(lvData, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Because the two access-method menu items uncheck each other, watching mnuDirectSQL alone is
    ''' enough to keep iAccessMethod in step with the menu.
    ''' </summary>
    Private Sub radDirect_CheckedChanged(sender As Object, e As EventArgs) Handles mnuDirectSQL.CheckedChanged
        If mnuDirectSQL.Checked Then iAccessMethod = AccessMethods.ViaDirectConection Else iAccessMethod = AccessMethods.ViaDSE
    End Sub

    ''' <summary>
    ''' This button is visible only in Edit mode, so ToggleEdit here always heads back to List mode,
    ''' subject to the unsaved-change checks.
    ''' </summary>
    Private Sub cmdBackToEdit_Click(sender As Object, e As EventArgs) Handles cmdBackToEdit.Click
        ToggleEdit()
    End Sub

    ''' <summary>
    ''' Snapshots the sort and menu settings into fields, then starts the load that matches the
    ''' access method and paging choice.
    ''' </summary>
    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Try
            ' SelectedItem is Nothing when SetComboBoxes found no DateTime field and the user
            ' picked nothing; the resulting exception is caught, and the sort field falls back to
            ' empty.
            sSortField = DirectCast(cboSortField.SelectedItem, ObjectComboItem).Value
        Catch sfex As Exception
            sSortField = ""
        End Try
        sSortDirection = cboSortDirection.Text
        bPagingNow = mnuPageData.Checked
        bUsingCriteria = mnuCriteria.Checked

        If iAccessMethod = AccessMethods.ViaDirectConection Then

            If bPagingNow Then

                ' A new paged load always starts at page 1, so Previous has nothing to go back to.
                cmdPrevious.Enabled = False
                iPage = 1
                iPerPage = Integer.Parse(udResultsPerPage.Value.ToString)
                LoadPagedData()

            Else

                LoadAllData()

            End If

        Else

            ' The engine path always calls LoadAllRemoteData; paging is expressed only by the
            ' request parameters.
            If bPagingNow Then

                iPage = 1
                iPerPage = Integer.Parse(udResultsPerPage.Value.ToString)

            End If
            LoadAllRemoteData()

        End If

    End Sub


    ''' <summary>
    ''' In List mode it loads the next page. In Edit mode it moves to the next local row after the
    ''' unsaved-change checks pass.
    ''' </summary>
    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click

        If iViewMode = ViewModes.List Then

            'We are in listview mode, and the next button is moving to the next set of data...

            iPage += 1
            ' Reaching the last page disables Next, for example page 3 of 3.
            If iPage = iPages Then cmdNext.Enabled = False
            cmdPrevious.Enabled = True

            If iAccessMethod = AccessMethods.ViaDirectConection Then

                LoadPagedData()

            Else

                LoadAllRemoteData()

            End If


        Else

            'We are in editor mode, moving to the next local record (if any)

            If CheckRowConditions() Then

                ' Clears the green highlights IsClean left on the row being left.
                WipeDirty()

                ' With no row chosen, a blank row is appended and marked as new before the index
                ' advances.
                If iCurrentRow = -1 Then

                    Dim drNew As DataRow = dsWorking.Tables(0).NewRow
                    dsWorking.Tables(0).Rows.Add(drNew)
                    bNewRow = True

                End If

                iCurrentRow += 1

                ' PopulateEditControls sets both buttons' enabled state again from the new index.
                If iCurrentRow = dsWorking.Tables(0).Rows.Count Then cmdNext.Enabled = False
                cmdPrevious.Enabled = True

                PopulateEditControls()

            End If


        End If


    End Sub

    ''' <summary>
    ''' Mirror of cmdNext_Click: in List mode it loads the previous page; in Edit mode it steps back
    ''' one local row after the unsaved-change checks.
    ''' </summary>
    Private Sub cmdPrevious_Click(sender As Object, e As EventArgs) Handles cmdPrevious.Click

        If iViewMode = ViewModes.List Then

            'We are in listview mode, and the previous button is moving to the previous set of data...

            iPage -= 1
            ' Page numbers start at 1 here, so reaching page 1 disables Previous.
            If iPage = 1 Then cmdPrevious.Enabled = False
            cmdNext.Enabled = True

            If iAccessMethod = AccessMethods.ViaDirectConection Then

                LoadPagedData()

            Else

                LoadAllRemoteData()

            End If

        Else
            ' CheckRowConditions may prompt the user, and it can remove an unsaved new row before
            ' the index moves.
            If CheckRowConditions() Then

                'We are in editor mode, moving to the previous local record (if any)

                WipeDirty()

                iCurrentRow -= 1

                ' Row 0 is the first local row, so Previous is disabled there.
                If iCurrentRow = 0 Then cmdPrevious.Enabled = False
                cmdNext.Enabled = True

                PopulateEditControls()

            End If
        End If


    End Sub


    Private Sub cmdSaveChanges_Click(sender As Object, e As EventArgs) Handles cmdSaveChanges.Click

        SaveChanges()

    End Sub

    ''' <summary>
    ''' Edit mode reads dsWorking.Tables(0), so it is refused until something has been loaded.
    ''' </summary>
    Private Sub mnuViewEdit_Click(sender As Object, e As EventArgs) Handles mnuViewEdit.Click
        If iViewMode <> ViewModes.Edit Then
            If dsWorking Is Nothing Then
                MsgBox("Data has not been loaded.", MsgBoxStyle.Exclamation, "Nothing to Edit")
            Else
                ToggleEdit()
            End If
        End If
    End Sub

    Private Sub mnuViewList_Click(sender As Object, e As EventArgs) Handles mnuViewList.Click
        If iViewMode <> ViewModes.List Then
            ToggleEdit()
        End If
    End Sub

    ''' <summary>
    ''' The dialog receives the current criteria and reports its result through the SearchComplete
    ''' event, which ApplySearchCriteria handles.
    ''' </summary>
    Private Sub mnuShowCriteria_Click(sender As Object, e As EventArgs) Handles mnuShowCriteria.Click
        Dim searchDialog As New SearchForm
        AddHandler searchDialog.SearchComplete, AddressOf ApplySearchCriteria
        searchDialog.DisplayDialog(myTable, myCriteria)
    End Sub

    ''' <summary>
    ''' The check mark is only read when the next load starts, in cmdLoad.
    ''' </summary>
    Private Sub mnuCriteria_Click(sender As Object, e As EventArgs) Handles mnuCriteria.Click
        mnuCriteria.Checked = Not mnuCriteria.Checked
    End Sub

    Private Sub mnuShowParameters_Click(sender As Object, e As EventArgs) Handles mnuShowParameters.Click
        mnuShowParameters.Checked = Not mnuShowParameters.Checked
    End Sub

    ''' <summary>
    ''' Visibility of the paging controls follows bPagingNow, the value captured at the last load,
    ''' and only while in List mode.
    ''' </summary>
    Private Sub mnuPageData_Click(sender As Object, e As EventArgs) Handles mnuPageData.Click
        mnuPageData.Checked = Not mnuPageData.Checked
        If iViewMode = ViewModes.List Then

            cmdNext.Visible = bPagingNow
            cmdPrevious.Visible = bPagingNow
            lblDisplayPos.Visible = bPagingNow

        End If
    End Sub

    ''' <summary>
    ''' Together with mnuFromDSE_Click this makes the two items act like radio buttons. Clicking the
    ''' checked item does nothing, and clicking the other moves the check, which raises
    ''' mnuDirectSQL.CheckedChanged and updates iAccessMethod.
    ''' </summary>
    Private Sub mnuDirectSQL_Click(sender As Object, e As EventArgs) Handles mnuDirectSQL.Click
        If mnuDirectSQL.Checked = False Then
            mnuFromDSE.Checked = False
            mnuDirectSQL.Checked = True
        End If
    End Sub

    Private Sub mnuFromDSE_Click(sender As Object, e As EventArgs) Handles mnuFromDSE.Click
        If mnuFromDSE.Checked = False Then
            mnuDirectSQL.Checked = False
            mnuFromDSE.Checked = True
        End If
    End Sub

#Region "Checks"

#Region "DataRow Checks"

    ''' <summary>
    ''' Returns True only when the engine finds exactly one row matching the criteria built from dr
    ''' and the table. Zero matches and duplicates both return False; for example, two rows with
    ''' identical values give a count of 2 and False.
    ''' </summary>
    Private Function CheckRemoteUniqueRow(dr As DataRow) As Boolean

        Dim bReturnStatus As Boolean = False

        Dim dsResponse As New DataSet

        ' The request carries only Criteria and Table, with no sort or paging parameters.
        Dim sPath As String = "http://" & sHost & ":19336/GetData?"
        Dim sPathCriteria As String = Uri.EscapeDataString(Functions.SerializeToBase64(DataGlobals.BuildCriterionCollection(dr, myTable, Nothing)))
        sPath &= "Criteria=" & sPathCriteria
        sPath &= "&Table=" & myTable.Name & vbCrLf & vbCrLf

        Dim dsRowCount As New DataSet

        dsRowCount.ReadBeltadorEngineXML(sPath)


        ' This path always treats ObjectData as a compressed serialized DataSet and counts the
        ' rows of its first table.
        Dim iRowCount As Integer = Integer.Parse(DirectCast(Functions.DeserializeCompressedObjectFromBase64(dsRowCount.Tables("Response").Rows(0).Item("ObjectData")), DataSet).Tables(0).Rows.Count)

        If iRowCount = 1 Then bReturnStatus = True

        Return bReturnStatus

    End Function

#End Region

#End Region

#Region "CM Events"

    ''' <summary>
    ''' Enters Edit mode on the single selected list row. It first checks whether the database can
    ''' single out that row from its values; if not, the user decides whether to edit anyway.
    ''' </summary>
    Private Sub mnuListEdit_Click(sender As Object, e As EventArgs) Handles mnuListEdit.Click

        If lvData.SelectedItems.Count = 1 Then

            Dim bUseRow As Boolean = False


            'Check to see if we can isolate this row even given pagination... fun.
            Dim drToEditInDB As DataRow = lvData.SelectedItems(0).Tag
            ' Passed to CanFindUniqueRow on the direct path; it stays unused on the engine path.
            Dim criteriaParameters As String = ""

            'Uses the drToEditInDB row to create a custom criteria collection to only target this specific row. 
            '(keeping it as a datarow just to do the same thing in the same way for both as resources allow, alleviate need for custom row selection)

            Dim bCanFindUnique As Boolean = False

            If iAccessMethod = AccessMethods.ViaDirectConection Then

                bCanFindUnique = myTable.Database.CanFindUniqueRow(drToEditInDB, myTable, criteriaParameters)

            Else

                bCanFindUnique = CheckRemoteUniqueRow(drToEditInDB)

            End If

            If bCanFindUnique Then

                bUseRow = True

            Else

                If MsgBox("Cannot isolate individual row in Database, still view in Edit Mode?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Ambiguous Row Values") = MsgBoxResult.Yes Then bUseRow = True

            End If


            If bUseRow Then
                ' PopulateViewControls adds list items in the same order as the rows of
                ' dsWorking.Tables(0), so the item index doubles as the row index.
                iCurrentRow = lvData.SelectedItems(0).Index
                ToggleEdit()
            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' The editor has a wide read-only Description column and a narrower Value column; items are
    ''' cleared here and recreated on first display.
    ''' </summary>
    Private Sub SetServIView()

        Dim sivDescriptionColumn As New Serv_I_View_Column
        sivDescriptionColumn.Height = 20
        sivDescriptionColumn.Width = 350
        sivDescriptionColumn.Text = "Description"
        sivData.Columns.Add(sivDescriptionColumn)

        Dim sivValueColumn As New Serv_I_View_Column
        sivValueColumn.Height = 20
        sivValueColumn.Width = 150
        sivValueColumn.Text = "Value"
        sivData.Columns.Add(sivValueColumn)

        sivData.Items.Clear()

    End Sub

    ''' <summary>
    ''' "None" with an empty value goes first, so field i sits at combo index i + 1. The first
    ''' DateTime field becomes the default sort field, with the second direction entry selected.
    ''' Example: fields Name, Created and Modified, the last two DateTime, select Created at index
    ''' 2. With no DateTime field nothing is selected, and cmdLoad falls back to an empty sort
    ''' field.
    ''' </summary>
    Private Sub SetComboBoxes(drFields() As DataRow)

        cboSortDirection.SelectedIndex = 0

        cboSortField.DisplayMember = "Display"
        cboSortField.ValueMember = "Value"
        cboSortField.Items.Clear()
        cboSortField.Items.Add(New ObjectComboItem("None", ""))
        For intLoopFields As Integer = 0 To drFields.Length - 1
            cboSortField.Items.Add(New ObjectComboItem(drFields(intLoopFields)("Display"), drFields(intLoopFields)("Name")))
            If drFields(intLoopFields).Item("DataType") = "System.DateTime" Then
                ' SelectedIndex is -1 or 0 only until the first DateTime field is chosen, so later
                ' DateTime fields leave the choice alone.
                If cboSortField.SelectedIndex < 1 Then
                    cboSortField.SelectedIndex = intLoopFields + 1
                    cboSortDirection.SelectedIndex = 1
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shows the control for the current mode and fills it. Navigation controls are always shown in
    ''' Edit mode, and in List mode only when paging.
    ''' </summary>
    Private Sub SetView()

        sivData.Visible = (iViewMode = ViewModes.Edit)
        cmdNext.Visible = sivData.Visible Or bPagingNow
        cmdPrevious.Visible = sivData.Visible Or bPagingNow
        lblDisplayPos.Visible = sivData.Visible Or bPagingNow

        lvData.Visible = (iViewMode = ViewModes.List)

        Select Case iViewMode

            Case ViewModes.Edit

                PopulateEditControls()

            Case ViewModes.List


                PopulateViewControls()

        End Select

    End Sub

    ''' <summary>
    ''' Fills the editor with the values of row iCurrentRow, creating one editor item per field the
    ''' first time and reusing the items afterwards. Fields without a lookup and not Boolean get a
    ''' text cell. Boolean fields and lookup fields get combo cells, and lookup combos are filtered
    ''' by up to two parent values. Saving is disabled when any configured field is missing from the
    ''' loaded data.
    ''' </summary>
    Private Sub PopulateEditControls()

        Dim bWriteAllowed As Boolean = True

        ' When called outside Edit mode, ToggleEdit switches mode and fills the editor through
        ' SetView; this call then fills the controls a second time.
        If iViewMode <> ViewModes.Edit Then ToggleEdit()

        ' Shows the one-based position, for example index 4 of 10 rows shows "5 of 10"; an index
        ' of -1 shows "0 of n".
        lblDisplayPos.Text = CStr(iCurrentRow + 1) & " of " & dsWorking.Tables(0).Rows.Count
        lblDisplayPos.Visible = True

        If iCurrentRow <= 0 Then

            cmdPrevious.Enabled = False

        Else

            cmdPrevious.Enabled = True

        End If

        ' Next stays enabled at -1 even for the last row, so it can act as the "New..." button.
        If iCurrentRow = dsWorking.Tables(0).Rows.Count - 1 AndAlso iCurrentRow <> -1 Then

            cmdNext.Enabled = False

        Else

            cmdNext.Enabled = True

        End If

        If iCurrentRow = -1 Then

            cmdNext.Text = "New..."

        Else

            cmdNext.Text = "-->"


        End If

        'Bring lookup values during display... need to worry about bidirectionals... for now, just adding code for
        'OLD style unidirectional (and self-referencing)

        'pre-compute the link info since there's no point in doing it over and over again in a loop

        Dim drDisplay As DataRow = Nothing

        ' With no current row, every value shows blank and the value cells are read-only.
        If iCurrentRow >= 0 Then
            drDisplay = dsWorking.Tables(0).Rows(iCurrentRow)
        End If

        Dim sData As String = ""

        ' Incremented at the top of each pass, so it always equals intItemLoop.
        Dim iSubItem As Integer = -1
        For intItemLoop As Integer = 0 To myTable.Fields.Count - 1

            iSubItem += 1

            ' A field configured for the table but absent from the loaded columns shows "ERR" and
            ' blocks saving; the message is shown once, after the loop.
            If dsWorking.Tables(0).Columns.Contains(myTable.Fields(intItemLoop).Name) Then

                If drDisplay Is Nothing Then

                    sData = ""

                Else
                    If drDisplay(myTable.Fields(intItemLoop).Name) Is DBNull.Value Then

                        sData = "[NULL]"

                    Else

                        sData = drDisplay(myTable.Fields(intItemLoop).Name).ToString()

                    End If


                End If

            Else

                sData = "ERR"
                bWriteAllowed = False

            End If

            Dim sivItem As Serv_I_View_Item = Nothing
            ' Items are created only the first time this position is needed. The description cell
            ' is right-aligned, beige and read-only, and Tag holds the field name.
            If sivData.Items.Count < intItemLoop + 1 Then

                sivItem = sivData.Items.Add(myTable.Fields(intItemLoop).Display)
                sivItem.Tag = myTable.Fields(intItemLoop).Name


                sivItem.SubItems(0).HorizontalAligmnent = HorizontalAlignment.Right
                sivItem.SubItems(0).ForeColor = Drawing.Color.Black
                sivItem.SubItems(0).BackColor = Drawing.Color.Beige

                sivItem.SubItems(0).ReadOnly = True

            Else

                'the tag and subitem(0) should/did not change

                sivItem = sivData.Items(iSubItem)

                If drDisplay Is Nothing Then
                    sivItem.SubItems(1).ReadOnly = True
                Else
                    sivItem.SubItems(1).ReadOnly = False
                End If

            End If

            ' Same key format that PopulateViewControls and ColumnIsNotAParameter build, so all
            ' three look up the same lookup entries.
            Dim sControlKey As String = "TABLE::" & myTable.Name & "::FIELD::" & myTable.Fields(intItemLoop).Name

            ' Plain text cell: its validation type comes from the field's DataType, and on later
            ' rows only its text changes.
            If (colLookups.LookupSource(sControlKey) Is Nothing) AndAlso (myTable.Fields(intItemLoop).DataType IsNot GetType(Boolean)) Then

                If sivItem.SubItems.Count = 1 Then

                    sivItem.SubItems.Add(sData, sivItem)
                    sivItem.SubItems(1).ValidationType = CType(myTable.Fields(intItemLoop).DataType, Type)
                    sivItem.SubItems(1).ReadOnly = (drDisplay Is Nothing)

                Else

                    sivItem.SubItems(1).Text = sData

                End If

            Else

                ' Lookup or Boolean field. Each parent parameter is a "::"-separated key whose
                ' last segment names a column of the current row. Example:
                ' "TABLE::Orders::FIELD::CustomerId" reads drDisplay("CustomerId").
                Dim liWorking As LookupList = colLookups.LookupListFor(sControlKey)
                Dim lsSource As LookupSource = colLookups.LookupSource(sControlKey)
                Dim sParent1 As String = ""
                Dim sParent2 As String = ""


                If lsSource.Paramemter1 <> "" Then

                    Dim sAr() As String = Split(lsSource.Paramemter1, "::")
                    sParent1 = CStr(drDisplay(sAr(sAr.Length - 1)))

                End If

                If lsSource.Paramemter2 <> "" Then

                    Dim sAr() As String = Split(lsSource.Paramemter2, "::")
                    sParent2 = CStr(drDisplay(sAr(sAr.Length - 1)))

                End If

                If sivItem.SubItems.Count = 1 Then


                    ' Boolean combos map True to -1 and False to 0, matching CInt(True) in Visual
                    ' Basic. A numeric stored value is passed through CInt; any other value goes
                    ' through CBool and becomes -1 or 0, for example "True" becomes -1.
                    If myTable.Fields(intItemLoop).DataType Is GetType(Boolean) Then

                        Dim dtBoolean As New DataTable

                        dtBoolean.Columns.Add("Display")
                        Dim dcValue As System.Data.DataColumn
                        dcValue = dtBoolean.Columns.Add("Value")
                        dcValue.DataType = GetType(Integer)

                        Dim drTrue As DataRow
                        Dim drFalse As DataRow

                        drTrue = dtBoolean.NewRow
                        drTrue("Display") = "True"
                        drTrue("Value") = -1
                        dtBoolean.Rows.Add(drTrue)

                        drFalse = dtBoolean.NewRow
                        drFalse("Display") = "False"
                        drFalse("Value") = 0
                        dtBoolean.Rows.Add(drFalse)

                        If drDisplay IsNot Nothing Then

                            If IsNumeric(drDisplay(myTable.Fields(intItemLoop).Name)) Then

                                sivItem.SubItems.Add(dtBoolean.Select(), "Value", "Display", CInt(drDisplay(myTable.Fields(intItemLoop).Name)), sivItem)

                            Else

                                sivItem.SubItems.Add(dtBoolean.Select(), "Value", "Display", If(CBool(drDisplay(myTable.Fields(intItemLoop).Name)), -1, 0), sivItem)

                            End If

                        End If

                        sivItem.SubItems(1).ReadOnly = (drDisplay Is Nothing)

                    Else

                        ' The lookup combo gets the list, the current value as Decimal and the two
                        ' parent values, which it can use to filter its choices.
                        sivItem.SubItems.Add(liWorking, CDec(drDisplay(myTable.Fields(intItemLoop).Name)), sParent1, sParent2, sivItem)

                    End If

                Else
                    ' Reusing an existing combo. The data column is taken by the field's position,
                    ' so this relies on the loaded columns being in the same order as
                    ' myTable.Fields.
                    If drDisplay Is Nothing Then

                        If dsWorking.Tables(0).Columns.Item(intItemLoop).DataType Is GetType(Boolean) Then

                            sivItem.SubItems(1).Text = "1"

                        Else

                            sivItem.SubItems(1).Text = "0"

                        End If

                    Else
                        If drDisplay.Table.Columns.Item(intItemLoop).DataType Is GetType(Boolean) Then
                            sivItem.SubItems(1).Text = CStr(CInt(drDisplay(myTable.Fields(intItemLoop).Name)))

                        Else

                            ' The combo's items are rebuilt for the new row's parent values before
                            ' its text is set, so dependent lookups follow the row being shown.
                            sivItem.SubItems(1).RefreshComboItems(liWorking, sParent1, sParent2, CInt(drDisplay(myTable.Fields(intItemLoop).Name)))
                            sivItem.SubItems(1).Text = sData

                        End If


                    End If

                End If


            End If

        Next

        ' The flag is cleared only by the missing-column branch above.
        cmdSaveChanges.Enabled = bWriteAllowed

        If Not bWriteAllowed Then

            MsgBox("Saving changes has been disabled because fields are configured for this table do not exist in the data source", MsgBoxStyle.Exclamation, "Incorrect Field Mappings")

        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the list from dsWorking.Tables(0): columns are recreated, and then one item is
    ''' added per row with one cell per column. Lookup fields show their lookup text instead of the
    ''' stored number, and DBNull shows "[NULL]". Repainting is suspended while items are added.
    ''' </summary>
    Private Sub PopulateViewControls()

        lvData.Visible = True
        sivData.Visible = False

        Dim arFailedColumns As New List(Of String)


        Me.Cursor = Cursors.WaitCursor
        lvData.Items.Clear()
        AddColumns(lvData)
        lvData.SuspendLayout()
        lvData.BeginUpdate()

        Dim newRowView As ListViewItem = Nothing

        For intRowLoop As Integer = 0 To dsWorking.Tables(0).Rows.Count - 1

            For intFieldLoop As Integer = 0 To lvData.Columns.Count - 1

                'Get the data from the datatable
                'For direct SQL case, we can use the data we have.

                Dim sData As String = ""


                ' Columns are keyed by field Name in AddColumns, so the data column is found by
                ' that key.
                If dsWorking.Tables(0).Columns.Contains(lvData.Columns(intFieldLoop).Name) Then

                    If Not dsWorking.Tables(0).Rows(intRowLoop).Item(lvData.Columns(intFieldLoop).Name) Is DBNull.Value Then

                        'do string replacement of lookups if necessary

                        Dim lii As LookupState = Nothing
                        Dim sControlKey As String = "TABLE::" & myTable.Name & "::FIELD::" & lvData.Columns(intFieldLoop).Name

                        ' A lookup value is converted to Decimal to find its LookupState; BaseText
                        ' is then passed through Functions.ReplacePercent once for each parent
                        ' parameter, using the value of the parent column in the same row.
                        Dim liWorking As LookupList = colLookups.LookupListFor(sControlKey)

                        If liWorking Is Nothing Then

                            sData = dsWorking.Tables(0).Rows(intRowLoop).Item(lvData.Columns(intFieldLoop).Name).ToString

                        Else

                            lii = colLookups.LookupValue(sControlKey, CDec(dsWorking.Tables(0).Rows(intRowLoop).Item(lvData.Columns(intFieldLoop).Name)))
                            sData = lii.BaseText

                            Dim lsSource As LookupSource = colLookups.LookupSource(sControlKey)

                            If lsSource.Paramemter1 <> "" Then

                                Dim sAr() As String = Split(lsSource.Paramemter1, "::")
                                Dim sReal As String = CStr(dsWorking.Tables(0).Rows(intRowLoop).Item(sAr(sAr.Length - 1)))
                                sData = Functions.ReplacePercent(sData, sReal, 1)

                            End If

                            If lsSource.Paramemter2 <> "" Then

                                Dim sAr() As String = Split(lsSource.Paramemter2, "::")
                                Dim sReal As String = CStr(dsWorking.Tables(0).Rows(intRowLoop).Item(sAr(sAr.Length - 1)))
                                sData = Functions.ReplacePercent(sData, sReal, 1)

                            End If

                        End If

                    Else

                        sData = "[NULL]"

                    End If

                    ' The first column creates the item and stores the DataRow in Tag; that
                    ' reference is what edit, delete and RectifyLocalData use later.
                    If intFieldLoop = 0 Then

                        newRowView = lvData.Items.Add(sData)
                        newRowView.Tag = dsWorking.Tables(0).Rows(intRowLoop)

                    Else

                        newRowView.SubItems.Add(sData)

                    End If

                Else

                    'Column does not exist in the datatable
                    If myTable.SchemaType = Table.SchemaStyle.None OrElse myTable.SchemaType = Table.SchemaStyle.NotApplicable Then

                        ' A missing column is reported only for XML storage without a schema, once
                        ' per column per rebuild. "ERR" is still added so the later cells stay
                        ' under the right headers. The Me.Update calls repaint the form around the
                        ' modal message.
                        If myTable.StorageType = Table.DataStoreType.XML Then

                            'When using no schema, missing data in the DT is errorness.
                            If Not arFailedColumns.Contains(lvData.Columns(intFieldLoop).Name) Then

                                arFailedColumns.Add(lvData.Columns(intFieldLoop).Name)
                                Me.Update()
                                MsgBox("'" & lvData.Columns(intFieldLoop).Name & "' does not belong to this table.  Consider mapping a schema to this XML data source.", MsgBoxStyle.Exclamation, "Column Not Found")
                                Me.Update()

                            End If

                            'still need to add this data element
                            newRowView.SubItems.Add("ERR")

                        End If

                    End If

                End If

            Next

        Next
        ' Repainting, layout and the cursor are restored here; any exception these calls raise is
        ' caught and ignored.
        Try

            lvData.EndUpdate()
            lvData.ResumeLayout()
            Me.Cursor = Cursors.Default


        Catch mbex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' One column per field, keyed by the field Name with the Display text as its header. Fields
    ''' that act as lookup parameters are left out unless chkShowParameters is checked. Width is the
    ''' measured header text plus 10 pixels.
    ''' </summary>
    Private Sub AddColumns(lv As ListView)

        lv.Columns.Clear()

        For intLoopFields As Integer = 0 To myTable.Fields.Count - 1

            If chkShowParameters.Checked OrElse ColumnIsNotAParameter(myTable.Fields(intLoopFields).Name) Then

                Dim ch As ColumnHeader = lv.Columns.Add(myTable.Fields(intLoopFields).Name, myTable.Fields(intLoopFields).Display)
                ch.Width = TextRenderer.MeasureText(ch.Text, lv.Font).Width + 10

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns True when no row of the "SOURCE" lookup table names this field in parameter1 or
    ''' parameter2. Single quotes are doubled for the DataTable.Select literal; for example a table
    ''' named O'Brien becomes O''Brien inside the filter.
    ''' </summary>
    Private Function ColumnIsNotAParameter(sColumnName As String) As Boolean

        Dim sColumnKey As String = "TABLE::" & myTable.Name & "::FIELD::" & sColumnName
        Dim sFilterKey As String = sColumnKey.Replace("'", "''")
        Dim drParameters() As DataRow = dsLookups.Tables("SOURCE").Select("parameter1='" & sFilterKey & "' OR parameter2='" & sFilterKey & "'")
        Return (drParameters.Length = 0)

    End Function

    ''' <summary>
    ''' SearchComplete handler: the collection from the dialog replaces myCriteria, and the next
    ''' load sends it when Use Criteria is checked.
    ''' </summary>
    Private Sub ApplySearchCriteria(ByVal sender As Object, ByVal colCriteria As CriterionCollection)

        'apply the criteria
        myCriteria = colCriteria

        If MsgBox("Criteria Applied.  Reload Data Now?", MsgBoxStyle.Question, "Search Criteria Selection") = MsgBoxResult.Yes Then
            MsgBox("Yeah, you should do some work here...")
        End If

    End Sub

    ''' <summary>
    ''' Leaving Edit mode requires CheckRowConditions to pass, which may prompt about unsaved edits
    ''' or an unsaved new row. Entering Edit mode needs dsWorking loaded and starts at row 0 when no
    ''' row is chosen. Either way the mode's buttons are swapped and SetView redraws.
    ''' </summary>
    Private Sub ToggleEdit()

        If iViewMode = ViewModes.Edit Then

            If CheckRowConditions() Then

                iViewMode = ViewModes.List

                ' Restores the page label that the editor's "n of m" text replaced.
                If bPagingNow Then lblDisplayPos.Text = "Page " & iPage.ToString & " of " & iPages

                mnuViewList.Checked = True
                mnuViewEdit.Checked = False

                cmdSaveChanges.Visible = False
                cmdBackToEdit.Visible = False
                cmdLoad.Visible = True

                SetView()

            End If

        Else

            iViewMode = ViewModes.Edit

            If iCurrentRow = -1 Then

                iCurrentRow = 0

            End If

            lblDisplayPos.Text = CStr(iCurrentRow + 1) & " of " & dsWorking.Tables(0).Rows.Count

            mnuViewList.Checked = False
            mnuViewEdit.Checked = True

            cmdSaveChanges.Visible = True
            cmdBackToEdit.Visible = True
            cmdLoad.Visible = False

            SetView()

        End If

    End Sub

    ''' <summary>
    ''' Resets the LightGreen highlights that IsClean sets back to White. Colors are compared by
    ''' ToArgb because Color equality also compares the named-color state, so an equal value could
    ''' otherwise fail to match.
    ''' </summary>
    Private Sub WipeDirty()

        For intLoopFields As Integer = 0 To sivData.Items.Count - 1

            If sivData.Items(intLoopFields).SubItems(1).BackColor.ToArgb = Drawing.Color.LightGreen.ToArgb Then
                sivData.Items(intLoopFields).SubItems(1).BackColor = Drawing.Color.White
            End If

        Next

    End Sub

    ''' <summary>
    ''' The current row is copied into a clone of dsWorking, and the editor values are written onto
    ''' that copy. drOld stays unchanged until the write succeeds. The copy is then sent either
    ''' through myTable.Database.SetData or as an engine SetData request; on engine success the
    ''' local row and list item are brought up to date.
    ''' </summary>
    Private Sub SaveChanges()

        Dim drOld As DataRow = dsWorking.Tables(0).Rows(iCurrentRow)
        Dim dsNew As DataSet = dsWorking.Clone
        dsNew.Tables(0).ImportRow(drOld)

        For intLoopFields As Integer = 0 To myTable.Fields.Count - 1

            With dsNew.Tables(0).Rows(0)

                ' Combo cells store CBool of their text for Boolean fields and the raw text
                ' otherwise. Text cells turn "[NULL]" into DBNull. Cells of any other display type
                ' keep the imported old value.
                Select Case sivData.Items(myTable.Fields(intLoopFields).Name).SubItems(1).DisplayType

                    Case Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

                        If myTable.Fields(intLoopFields).DataType Is GetType(Boolean) Then

                            .Item(myTable.Fields(intLoopFields).Name) = CBool(sivData.Items(myTable.Fields(intLoopFields).Name).SubItems(1).Text)

                        Else

                            .Item(myTable.Fields(intLoopFields).Name) = sivData.Items(myTable.Fields(intLoopFields).Name).SubItems(1).Text

                        End If

                    Case Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText

                        If sivData.Items(myTable.Fields(intLoopFields).Name).SubItems(1).Text = "[NULL]" Then

                            .Item(myTable.Fields(intLoopFields).Name) = DBNull.Value

                        Else

                            .Item(myTable.Fields(intLoopFields).Name) = sivData.Items(myTable.Fields(intLoopFields).Name).SubItems(1).Text

                        End If


                End Select

            End With

        Next

        If iAccessMethod = AccessMethods.ViaDirectConection Then

            ' A new row passes Nothing as the old row; otherwise drOld lets the interface locate
            ' the row to change.
            If Not myTable.Database.SetData(myTable, IIf(bNewRow, Nothing, drOld), dsNew.Tables(0).Rows(0), Nothing) Then

                MsgBox("Failed to Write Data", MsgBoxStyle.Exclamation, "Database Failure")

            End If


        Else
            Dim sOld As String = ""
            Dim sNew As String = ""
            Dim sNewVal As String = ""
            Dim sOldVal As String = ""
            ' For each field, the request carries the new value as <field>_NEW and the old value
            ' as <field>_OLD, escaped, with DBNull sent as "[NULL]". Example: Qty changed from 3
            ' to 5 adds "&Qty_NEW=5&Qty_OLD=3".
            Dim sWritePath As String = "http://" & sHost & ":19336/SetData?Table=" & myTable.Name & "&Insert=" & If(bNewRow, "True", "False")

            For intLoopFields As Integer = 0 To myTable.Fields.Count - 1

                sNew = myTable.Fields(intLoopFields).Name & "_NEW"
                sOld = myTable.Fields(intLoopFields).Name & "_OLD"
                sNewVal = Uri.EscapeDataString(If(dsNew.Tables(0).Rows(0)(myTable.Fields(intLoopFields).Name) Is DBNull.Value, "[NULL]", dsNew.Tables(0).Rows(0)(myTable.Fields(intLoopFields).Name).ToString))
                sOldVal = Uri.EscapeDataString(If(drOld(myTable.Fields(intLoopFields).Name) Is DBNull.Value, "[NULL]", drOld(myTable.Fields(intLoopFields).Name).ToString))
                sWritePath &= "&" & sNew & "=" & sNewVal & "&" & sOld & "=" & sOldVal

            Next

            Dim dsResponse As New DataSet
            ' Loading the response schema first types ResponseStatus as int, so the status check
            ' below compares numbers. The schema describes one Response element holding the
            ' request echo, status, object class, version, data and compressed flag.
            dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
                                                      "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
                                                      "  <xs:element name=""DataServ_Response"">" & _
                                                      "    <xs:complexType>" & _
                                                      "      <xs:sequence>" & _
                                                      "        <xs:element name=""Response"">" & _
                                                      "          <xs:complexType>" & _
                                                      "            <xs:sequence>" & _
                                                      "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" & _
                                                      "              <xs:element name=""RequestGUID"" type=""xs:string"" />" & _
                                                      "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" & _
                                                      "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" & _
                                                      "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" & _
                                                      "              <xs:element name=""ObjectData"" type=""xs:string"" />" & _
                                                      "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" & _
                                                      "            </xs:sequence>" & _
                                                      "          </xs:complexType>" & _
                                                      "        </xs:element>" & _
                                                      "      </xs:sequence>" & _
                                                      "    </xs:complexType>" & _
                                                      "  </xs:element>" & _
                                                      "</xs:schema>"))
            dsResponse.ReadBeltadorEngineXML(sWritePath)

            If Not dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then

                MsgBox("Failed to Write Data: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Database Failure")

            Else

                ' A newly inserted row is added to the list only after the engine accepts it, and
                ' the pending-new flag is then cleared.
                If bNewRow Then

                    AddSingleRowToListView(drOld)
                    bNewRow = False

                End If

                ' Copies the saved values into drOld and into its list item, so both match what
                ' was written.
                RectifyLocalData(drOld, dsNew.Tables(0).Rows(0))
                MsgBox("Data Saved", MsgBoxStyle.Information, "Database Update Complete")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one list item for dr, with Tag set to the row. lvData.Columns is indexed by field
    ''' position, so it expects one column per field, as AddColumns makes when parameter columns are
    ''' shown. The first cell uses ToString directly, so a DBNull there shows as empty text rather
    ''' than "[NULL]".
    ''' </summary>
    Private Sub AddSingleRowToListView(dr As DataRow)

        Dim newRowView As ListViewItem = Nothing
        Dim arFailedColumns As New List(Of String)


        For intFieldLoop As Integer = 0 To myTable.Fields.Count - 1

            'Get the data from the datatable
            'For direct SQL case, we can use the data we have.

            If dsWorking.Tables(0).Columns.Contains(lvData.Columns(intFieldLoop).Name) Then

                If intFieldLoop = 0 Then

                    newRowView = lvData.Items.Add(dr(lvData.Columns(0).Name).ToString)
                    newRowView.Tag = dr

                Else

                    Dim sData As String = ""

                    If Not dr(lvData.Columns(intFieldLoop).Name) Is DBNull.Value Then

                        sData = dr(lvData.Columns(intFieldLoop).Name).ToString

                    Else

                        sData = "[NULL]"

                    End If

                    newRowView.SubItems.Add(sData)

                End If


            Else

                'Column does not exist in the datatable
                If myTable.SchemaType = Table.SchemaStyle.None OrElse myTable.SchemaType = Table.SchemaStyle.NotApplicable Then

                    ' Same missing-column handling as PopulateViewControls: XML storage without a
                    ' schema warns once per column and adds "ERR" to keep the columns aligned.
                    If myTable.StorageType = Table.DataStoreType.XML Then

                        'When using no schema, missing data in the DT is errorness.
                        If Not arFailedColumns.Contains(lvData.Columns(intFieldLoop).Name) Then

                            arFailedColumns.Add(lvData.Columns(intFieldLoop).Name)
                            MsgBox("'" & lvData.Columns(intFieldLoop).Name & "' does not belong to this table.  Consider mapping a schema to this XML data source.", MsgBoxStyle.Exclamation, "Column Not Found")

                        End If

                        'still need to add this data element
                        newRowView.SubItems.Add("ERR")

                    End If

                End If

            End If

        Next


    End Sub


    ''' <summary>
    ''' Finds the list item whose Tag is this exact DataRow instance. It copies each value from
    ''' drNew into drOld, refreshes that item's cell texts, and stops at the first match. If no item
    ''' matches, neither the row nor the list changes.
    ''' </summary>
    Private Sub RectifyLocalData(drOld As DataRow, drNew As DataRow)

        For intListLoop As Integer = 0 To lvData.Items.Count - 1

            If lvData.Items(intListLoop).Tag Is drOld Then

                For intFieldLoop As Integer = 0 To myTable.Fields.Count - 1

                    ' Columns are taken by field position, the same one-column-per-field layout
                    ' AddSingleRowToListView expects.
                    drOld.Item(lvData.Columns(intFieldLoop).Name) = drNew.Item(lvData.Columns(intFieldLoop).Name)

                    Dim sData As String = ""

                    If Not drNew(lvData.Columns(intFieldLoop).Name) Is DBNull.Value Then

                        sData = drNew(lvData.Columns(intFieldLoop).Name).ToString

                    Else

                        sData = "[NULL]"

                    End If

                    lvData.Items(intListLoop).SubItems(intFieldLoop).Text = sData

                Next

                Exit Sub

            End If

        Next

    End Sub


    ''' <summary>
    ''' Returns True when it is fine to leave the current row. IsExisting runs only after IsClean
    ''' passes, so the unsaved-new-row prompt comes after the unsaved-edits prompt.
    ''' </summary>
    Private Function CheckRowConditions() As Boolean
        CheckRowConditions = IsClean()
        If CheckRowConditions = True Then CheckRowConditions = IsExisting()
    End Function

    ''' <summary>
    ''' Answering No keeps the unsaved new row and returns False. Otherwise the row at iCurrentRow
    ''' is removed from dsWorking and the new-row flag is cleared.
    ''' </summary>
    Private Function IsExisting() As Boolean

        IsExisting = True

        If bNewRow Then

            If MsgBox("This row is new an has not yet been saved to the data store, continue without saving and delete this row?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Save Changes?") = MsgBoxResult.No Then

                IsExisting = False

            Else

                dsWorking.Tables(0).Rows.RemoveAt(iCurrentRow)

                bNewRow = False

            End If

        End If

    End Function
    ''' <summary>
    ''' Compares every column of the current row with its editor cell and highlights changed cells
    ''' in LightGreen. If any cell changed, one prompt asks whether to leave anyway, and answering
    ''' No returns False. Editor items are found by column name, so every compared column needs a
    ''' matching editor item.
    ''' </summary>
    Private Function IsClean() As Boolean

        IsClean = True

        Dim dr As DataRow = dsWorking.Tables(0).Rows(iCurrentRow)

        Dim bDirty As Boolean = False
        Dim bChanged As Boolean = False

        For intLoopFields As Integer = 0 To dr.Table.Columns.Count - 1

            'Do not compare the Dataserv-created fields RowNum_DataServDerived
            If dr.Table.Columns(intLoopFields).ColumnName = "RowNum_DataServDerived" Then Continue For


            ' Boolean combo cells are compared through CBool on both sides, other combos with a
            ' late-bound equality test, and text cells as strings.
            Select Case sivData.Items(dr.Table.Columns(intLoopFields).ColumnName).SubItems(1).DisplayType

                Case Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

                    If dr.Table.Columns(intLoopFields).DataType Is GetType(Boolean) Then

                        If CBool(dr.Item(dr.Table.Columns(intLoopFields).ColumnName)) <> CBool(sivData.Items(dr.Table.Columns(intLoopFields).ColumnName).SubItems(1).Text) Then

                            bChanged = True

                        End If

                    Else

                        If Not dr(dr.Table.Columns(intLoopFields).ColumnName) = sivData.Items(dr.Table.Columns(intLoopFields).ColumnName).SubItems(1).Text Then

                            bChanged = True

                        End If

                    End If

                Case Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText

                    ' A DBNull value shown as "[NULL]" counts as unchanged even though DBNull's
                    ' text is empty. Any other text difference marks the cell changed.
                    If (dr.Item(dr.Table.Columns(intLoopFields).ColumnName).ToString <> sivData.Items(dr.Table.Columns(intLoopFields).ColumnName).SubItems(1).Text.ToString) AndAlso Not (sivData.Items(dr.Table.Columns(intLoopFields).ColumnName).SubItems(1).Text = "[NULL]" And dr.Item(dr.Table.Columns(intLoopFields).ColumnName) Is DBNull.Value) Then

                        bChanged = True

                    End If


            End Select

            If bChanged Then

                bDirty = True
                sivData.Items(dr.Table.Columns(intLoopFields).ColumnName).SubItems(1).BackColor = Drawing.Color.LightGreen

            End If

            ' Reset for each column, so one changed cell marks only itself.
            bChanged = False

        Next


        If bDirty Then

            If MsgBox("Changes have been made to the highlighted fields in this row, continue without saving?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Save Changes?") = MsgBoxResult.No Then

                IsClean = False

            End If

        End If

    End Function


    ''' <summary>
    ''' Appends a blank row, marks it as new, selects it and switches to Edit mode; nothing reaches
    ''' the data store until SaveChanges.
    ''' </summary>
    Private Sub mnuListNew_Click(sender As Object, e As EventArgs) Handles mnuListNew.Click

        '   Create a new row in the dataset and in the listview behind the scenes.
        '   Set the row in edit mode
        '   When the user clicks the save button, perform the following
        '       check the row's uniqueness
        '       Write the row to the datasource
        '       If not writable, prompt the user to make corrections based on the returned exception
        '           request again if necessary
        '       If writable, mark the row as "saved" and wipe all the green off of them and resume as normal

        Dim drNew As DataRow = dsWorking.Tables(0).NewRow
        ' AcceptChanges marks the added row Unchanged, so bNewRow is what records that it still
        ' needs an insert.
        dsWorking.Tables(0).Rows.Add(drNew)
        dsWorking.AcceptChanges()
        bNewRow = True
        ' The row was just appended, so its index is the last one.
        iCurrentRow = dsWorking.Tables(0).Rows.IndexOf(drNew)
        ToggleEdit()


    End Sub

    ''' <summary>
    ''' Deletes the single selected row through the engine's DeleteData request, whatever the access
    ''' method. The request identifies the row by sending every field's current value as
    ''' &lt;field&gt;_OLD, with DBNull sent as "[NULL]". On success the list item is removed, and
    ''' the row is removed from the dsWorking table named by myTable.DatabaseName.
    ''' </summary>
    Private Sub mnuListDelete_Click(sender As Object, e As EventArgs) Handles mnuListDelete.Click

        If lvData.SelectedItems.Count = 1 Then

            Dim drDeleteThis As DataRow = lvData.SelectedItems(0).Tag

            Dim sOld As String = ""
            Dim sOldVal As String = ""
            Dim sWritePath As String = "http://" & sHost & ":19336/DeleteData?Table=" & myTable.Name

            For intLoopFields As Integer = 0 To myTable.Fields.Count - 1

                sOld = myTable.Fields(intLoopFields).Name & "_OLD"
                sOldVal = Uri.EscapeDataString(If(drDeleteThis(myTable.Fields(intLoopFields).Name) Is DBNull.Value, "[NULL]", drDeleteThis(myTable.Fields(intLoopFields).Name).ToString))
                sWritePath &= "&" & sOld & "=" & sOldVal

            Next

            Dim dsResponse As New DataSet
            ' Same response schema as SaveChanges, loaded first so ResponseStatus compares as a
            ' number.
            dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
                                                      "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
                                                      "  <xs:element name=""DataServ_Response"">" & _
                                                      "    <xs:complexType>" & _
                                                      "      <xs:sequence>" & _
                                                      "        <xs:element name=""Response"">" & _
                                                      "          <xs:complexType>" & _
                                                      "            <xs:sequence>" & _
                                                      "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" & _
                                                      "              <xs:element name=""RequestGUID"" type=""xs:string"" />" & _
                                                      "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" & _
                                                      "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" & _
                                                      "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" & _
                                                      "              <xs:element name=""ObjectData"" type=""xs:string"" />" & _
                                                      "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" & _
                                                      "            </xs:sequence>" & _
                                                      "          </xs:complexType>" & _
                                                      "        </xs:element>" & _
                                                      "      </xs:sequence>" & _
                                                      "    </xs:complexType>" & _
                                                      "  </xs:element>" & _
                                                      "</xs:schema>"))
            dsResponse.ReadBeltadorEngineXML(sWritePath)

            If Not dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then

                MsgBox("Failed to Delete Data: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Database Failure")

            Else

                If bNewRow Then

                    AddSingleRowToListView(drDeleteThis)
                    bNewRow = False

                End If

                lvData.SelectedItems(0).Remove()

                ' The row is looked up in the table whose name matches myTable.DatabaseName, not
                ' by position.
                dsWorking.Tables(myTable.DatabaseName).Rows.Remove(drDeleteThis)

                MsgBox("Data Deleted", MsgBoxStyle.Information, "Database Update Complete")

            End If

        End If

    End Sub


End Class
