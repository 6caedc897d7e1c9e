' Proposes a source for each field of an output table and lets the user settle the ambiguous ones
' before handing new mapping rows back to the caller. DisplayDialog must run first: it stores the
' datasets and the circuit and cycle names in fields, builds the tag list, then fills lvField with
' one item per non-identity field through InferField and InferMapping before showing the form
' modally. Fields with several candidate sources are kept in multitag and shown in dark red as
' "update me", and a double-click opens a picker over those candidates. Accept turns every list
' item into a new Mapping row and raises MappingsSelected.
Imports BeltadorGlobal
Imports AlveZa.FenbeTro
Imports System.Windows.Forms

Public Class Tools_OutputGenerator
    ''' <summary>
    ''' Stays -1 until DisplayDialog finds the named table.
    ''' </summary>
    Private iTableID As Integer = -1
    Private sTable As String = ""
    Private dsTable As DataSet = Nothing
    Private dsTaglist As DataSet = Nothing
    Private dsMappings As DataSet = Nothing
    ''' <summary>
    ''' All TAG rows, passed to AppendSpecialTags with the data path; InferMapping scans this array
    ''' rather than the dataset.
    ''' </summary>
    Private drTags() As DataRow = Nothing
    ''' <summary>
    ''' Stamped into OUTPUTMAPPING_Id of every row built on Accept.
    ''' </summary>
    Private iSelectedOutputMapping As Integer
    Private sReleventCircuit As String = ""
    Private sReleventCycle As String = ""
    Private dsScanItems As DataSet = Nothing

    Public Event MappingsSelected(sender As Object, ByVal drMappings() As DataRow)
    ''' <summary>
    ''' Maps each list item whose inference gave more than one candidate to those candidates; the
    ''' local list of the same name in InferMapping is a separate variable.
    ''' </summary>
    Private multitag As New Dictionary(Of ListViewItem, List(Of String))

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Public Sub DisplayDialog(ByVal dsMappings As DataSet, ByVal dsTable As DataSet, ByVal dsTagList As DataSet, ByVal sTable As String, ByVal iMappingID As Integer, ByVal sDataPath As String, ByVal CircuitName As String, ByVal CycleName As String, ByVal dsScanItems As DataSet)
        ' A negative id means the mapping is unsaved, so the method returns before any state is
        ' stored or the form is shown.
        If iMappingID < 0 Then
            MsgBox("Please save this Mapping before using this tool.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Mapping Not Saved")
            Exit Sub
        End If
        Me.dsTable = dsTable
        Me.dsTaglist = dsTagList
        Me.dsMappings = dsMappings
        Me.sTable = sTable
        sReleventCircuit = CircuitName
        sReleventCycle = CycleName
        Me.dsScanItems = dsScanItems
        drTags = dsTagList.Tables("TAG").Select
        [Global].Functions.AppendSpecialTags(drTags, sDataPath)
        Dim drTable As DataRow() = dsTable.Tables("Table").Select("Name='" & sTable & "'")
        iSelectedOutputMapping = iMappingID
        If drTable.Length = 0 Then
            MsgBox("Invalid Table Name supplied by Calling Routine", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Interface Error")
            Me.Close()
            Exit Sub
        End If
        iTableID = drTable(0)("Table_Id")
        ' Excludes the identity column; quotes in its name are doubled so the filter stays valid,
        ' e.g. O'Key becomes O''Key.
        Dim drFields() As DataRow = dsTable.Tables("Field").Select("Table_Id = " & iTableID.ToString & " AND Name <> '" & Replace(drTable(0)("IdentityColumn").ToString, "'", "''") & "'")
        For i As Integer = 0 To drFields.Length - 1
            InferField(drFields(i))
        Next
        ' Blocks until the form closes.
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Column 0 holds the source, subitem 1 the field name, and Tag the field row. Zero candidates
    ''' give a blank source, one gives that source, more give the placeholder. Any exception is
    ''' swallowed, so the field is left out of the list.
    ''' </summary>
    Private Sub InferField(ByVal dr As DataRow)
        Try
            Dim items As List(Of String) = InferMapping(dr("Name"))
            Dim liField As New ListViewItem
            If items.Count = 0 Then
                liField.Text = ""
            ElseIf items.Count = 1 Then
                liField.Text = items(0)
            ElseIf items.Count > 1 Then
                liField.Text = "update me"
                multitag.Add(liField, items)
                liField.BackColor = Color.DarkRed
            End If
            liField.SubItems.Add(dr("Name"))
            liField.Tag = dr
            lvField.Items.Add(liField)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tries stages in order, each only while SourceTag is still empty: a single outgoing scan
    ''' item, fixed field names, then tag names or aliases with spaces removed, then LIKE filters.
    ''' For example, field "Temp" matches tag "Tank Temp" because "TANKTEMP" ends with "TEMP".
    ''' </summary>
    Private Function InferMapping(sName As String) As List(Of String)
        Dim SourceTag As String = ""
        Dim multitag As New List(Of String)
        ' Quotes are doubled for the row filters below.
        Dim sFilterName As String = Replace(sName, "'", "''")
        Try
            If String.IsNullOrEmpty(SourceTag) Then
                ' Needs exactly one match; zero or duplicate scan items fall through to the next
                ' stage.
                If dsScanItems IsNot Nothing AndAlso dsScanItems.Tables.Contains("ScanItem") AndAlso dsScanItems.Tables("ScanItem").Select(String.Format("Name = '{0}' AND Type = 'Outgoing'", sFilterName)).Count = 1 Then
                    If Not String.IsNullOrEmpty(sReleventCycle) Then
                        SourceTag = String.Format("RunningCycle::{0}::SCANITEM::{1}::SPECIAL::VALUE", sReleventCycle, sName)
                        multitag.Add(SourceTag)
                    End If
                End If
            End If
            If String.IsNullOrEmpty(SourceTag) Then
                ' Matching ignores case and surrounding spaces of the field name.
                Select Case sName.ToUpper.Trim()
                    Case "RunDate".ToUpper
                        If Not String.IsNullOrEmpty(sReleventCircuit) Then
                            SourceTag = String.Format("RUNNINGCIRCUIT::{0}::SPECIAL::CIRCUITSTARTTIME", sReleventCircuit)
                            multitag.Add(SourceTag)
                        End If
                    Case "Circuit_ID".ToUpper
                        If Not String.IsNullOrEmpty(sReleventCircuit) Then
                            SourceTag = String.Format("RUNNINGCIRCUIT::{0}::SPECIAL::CIRCUITID", sReleventCircuit)
                            multitag.Add(SourceTag)
                        End If
                    Case "StationName".ToUpper
                        SourceTag = "ENVIRONMENT::SIQSerial"
                        multitag.Add(SourceTag)
                    Case "CircuitNumber".ToUpper
                        ' CircuitNumber always maps to the literal 1.
                        SourceTag = "LITERAL::1"
                        multitag.Add(SourceTag)
                End Select

            End If

            If String.IsNullOrEmpty(SourceTag) Then
                For i As Integer = 0 To drTags.Length - 1
                    If drTags(i)("Name") IsNot System.DBNull.Value AndAlso Not drTags(i)("Name") = "" Then
                        ' Spaces are stripped only on the tag side, so a field name containing
                        ' spaces cannot match here.
                        If Replace(drTags(i)("Name").ToString, " ", "").ToUpper = sName.ToUpper OrElse Replace(drTags(i)("Name"), " ", "").ToString.ToUpper.EndsWith(sName.ToUpper()) Then
                            SourceTag = "TAGGROUP::" & drTags(i)("GroupName") & "::TAG::" & drTags(i)("Name")
                            multitag.Add(SourceTag)
                        End If
                    End If
                    ' Aliases of "N/A" are ignored. A tag matching by both name and alias is added
                    ' twice.
                    If drTags(i)("Alias") IsNot System.DBNull.Value AndAlso Not drTags(i)("Alias") = "" AndAlso Not drTags(i)("Alias") = "N/A" Then
                        If Replace(drTags(i)("Alias").ToString, " ", "").ToUpper = sName.ToUpper OrElse Replace(drTags(i)("Alias"), " ", "").ToString.ToUpper.EndsWith(sName.ToUpper()) Then
                            ' An alias match still records the tag's Name, not its alias.
                            SourceTag = "TAGGROUP::" & drTags(i)("GroupName") & "::TAG::" & drTags(i)("Name")
                            multitag.Add(SourceTag)
                        End If
                    End If
                Next
            End If

            ' Only gates the LIKE stage; the caller receives the whole list.
            If multitag.Count > 0 Then
                SourceTag = multitag(0)
            End If

            If String.IsNullOrEmpty(SourceTag) Then
                ' Each LIKE filter runs only if the one before found nothing: Name prefix, then
                ' Alias prefix, then Name suffix. All matches become candidates.
                Dim matches() = dsTaglist.Tables("TAG").Select(($"Name like '{sFilterName}%'"))
                If matches.Count = 0 Then
                    matches = dsTaglist.Tables("TAG").Select(($"Alias like '{sFilterName}%'"))
                End If

                If matches.Count = 0 Then
                    matches = dsTaglist.Tables("TAG").Select(($"Name like '%{sFilterName}'"))
                End If
                If matches.Count > 0 Then
                    SourceTag = "TAGGROUP::" & matches(0)("GroupName") & "::TAG::" & matches(0)("Name")
                    For Each t As DataRow In matches
                        multitag.Add($"TAGGROUP::{t("GroupName")}::TAG::{t("Name")}")
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
        ' After a swallowed error, returns whatever candidates were gathered before it.
        Return multitag
    End Function

    Private Sub cmdAccept_Click(sender As System.Object, e As System.EventArgs) Handles cmdAccept.Click
        ' One row per list item. NewRow creates rows that are not yet added to the table.
        Dim drMapping(lvField.Items.Count - 1) As DataRow
        For i As Integer = 0 To lvField.Items.Count - 1
            drMapping(i) = dsMappings.Tables("Mapping").NewRow
            drMapping(i)("OUTPUTMAPPING_Id") = iSelectedOutputMapping
            Dim sSource As String = lvField.Items(i).Text
            ' An unresolved placeholder is stored as an empty Source.
            If sSource.Equals("update me") Then
                drMapping(i)("Source") = ""
            Else
                drMapping(i)("Source") = sSource
            End If
            drMapping(i)("Destination") = lvField.Items(i).SubItems(1).Text
        Next
        ' The form stays open after raising the event.
        RaiseEvent MappingsSelected(Me, drMapping)
    End Sub

    Private Sub LvField_DoubleClick(sender As Object, e As EventArgs) Handles lvField.DoubleClick
        ' Only items with several candidates open the picker; double-clicks on other items do
        ' nothing.
        If lvField.SelectedItems.Count > 0 AndAlso multitag.ContainsKey(lvField.SelectedItems(0)) Then
            Using dlg As New Form With {.Width = 500, .Height = 125}
            Dim picker As New TableLayoutPanel With {.Dock = DockStyle.Fill}
            dlg.Controls.Add(picker)

            Dim label As New Label With {.Text = $"Field: '{lvField.SelectedItems(0).Tag.Item("Name")}'", .Dock = DockStyle.Fill}
            picker.Controls.Add(label)
            Dim cb As New ComboBox With {.Dock = DockStyle.Fill}
            ' The blank first entry is preselected, so pressing Done without choosing clears the
            ' source.
            cb.Items.Add("")
            For Each a As String In multitag(lvField.SelectedItems(0))
                cb.Items.Add(a)
            Next
            picker.Controls.Add(cb)
            Dim btn As New Button With {.DialogResult = Windows.Forms.DialogResult.OK, .Text = "Done", .Dock = DockStyle.Fill}
            picker.Controls.Add(btn)
            dlg.StartPosition = FormStartPosition.CenterParent
            cb.SelectedItem = cb.Items(0)
            cb.Select()
            dlg.AcceptButton = btn
            If dlg.ShowDialog() = DialogResult.OK Then
                lvField.SelectedItems(0).Text = cb.SelectedItem
                ' The item stays in multitag, so it can be reopened and changed.
                lvField.SelectedItems(0).BackColor = Color.White
            End If
            End Using
        End If
    End Sub
End Class
