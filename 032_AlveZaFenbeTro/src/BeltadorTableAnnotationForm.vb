' Shows a modal dialog that lists rows of a configured source table ten at a time from an HTTP
' data service, lets the user filter them by a lookup field, pick one row, edit its note and save
' that note as a new row in an annotation table. The constructor first reads table and field
' metadata and sets the host and port defaults, then builds the list columns and starts the first
' pull. Each pull runs on a background task and hands its rows to the UI thread through Invoke,
' with a shared pull counter deciding which pull may fill the list. Saving checks the note and the
' operator, sends an insert request, then pulls the current page again.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime
Imports AlveZa.Global.Functions
Imports AlveZa.BeltadorLookup
Imports BeltadorMessaging
Imports AlveZa.TorveTro
Imports AlveZa.BeltadorGlobal
Imports System.IO
Imports MetroFramework

Public Class BeltadorTableAnnotationForm

#Region "Class Fields"
    Public Enum InputType
        None = 0
        MouseKeyboard = 1
        Scanner = 2
        Touch = 3
    End Enum

    ''' <summary>
    ''' Annotation settings for this dialog: source table, lookup, sort and display fields, display
    ''' columns, and the annotation table and its fields.
    ''' </summary>
    Private oDataParameter As TableAnnotation
    Private Host As String = ""
    Private Port As String = ""
    ''' <summary>
    ''' Table and field metadata read in PullRequiredInfo. It stays Nothing if that read fails, and
    ''' searches then fetch unfiltered rows.
    ''' </summary>
    Private dsTable As DataSet = Nothing
    ''' <summary>
    ''' One-based page number sent to GetData. PageDownButton keeps it at 1 or above.
    ''' </summary>
    Private iCurrentPage As Integer = 1
    Private fParentForm As Form = Nothing
    Private Shared currentForm As BeltadorTableAnnotationForm = Nothing
    ''' <summary>
    ''' Mirrors SearchTextBox through TextChanged so the background pull can read the search text.
    ''' </summary>
    Private sSearchLookup As String = String.Empty
    ''' <summary>
    ''' Counter shared by all pulls. Each pull compares its own number with it before touching the
    ''' list.
    ''' </summary>
    Private iPullCount As Integer = 0

#End Region

#Region "Public Properties"

    Public ReadOnly Property DataParameter As TableAnnotation
        Get
            Return oDataParameter
        End Get
    End Property

    Public Shared ReadOnly Property FormShowing As Boolean
        Get
            Return Not currentForm Is Nothing
        End Get
    End Property

#End Region

#Region "Initalizer"
    ''' <summary>
    ''' Protected, so instances are created by ShowTableAnnotationForm. PullRequiredInfo must run
    ''' before LoadDataParameters because it writes the default host and port that the first pull's
    ''' URL uses.
    ''' </summary>
    Protected Sub New(shost As String, iport As String, data As TableAnnotation, Optional defaultOPID As String = "")

        ' This call is required by the designer.
        InitializeComponent()
        Host = shost
        Port = iport

        fParentForm = Parent

        ' Add any initialization after the InitializeComponent() call.
        oDataParameter = data
        PullRequiredInfo()
        LoadDataParameters()
        UserTB.Text = defaultOPID
    End Sub
#End Region

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The integer page number is converted to text for the label.
            PageNumberLabel.Text = iCurrentPage
        Catch ex As Exception
        End Try
    End Sub

#Region "Data Loadin"
    ''' <summary>
    ''' Builds one list column per entry of DisplayColumns, split on ';' with empty entries dropped,
    ''' so "Name;Note;;Date" gives three columns. It then starts the first pull. A failure while
    ''' building columns is swallowed so the pull still runs.
    ''' </summary>
    Private Sub LoadDataParameters()
        Dim bParameterError As Boolean = False
        UpdateNoticeText("")

        If bParameterError Then
            Dim md As New MessageDisplay("Could not start annotation form. Beltador Annotation is miss configured.", Theme.Themes.Error)
            Return
        End If

        Try
            FormLabel.Text = $"Annotation of `{oDataParameter.Display}`"
            SearchLabel.Text = $"Search{vbCrLf}{oDataParameter.SourceLookupField}"

            'Derive column headers and their display width
            Dim targetWidth As Double

            SourceListView.Columns.Clear()
            For Each source As String In oDataParameter.DisplayColumns.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
                SourceListView.Columns.Add(source)
            Next

            ' Columns share the list width equally, less a scrollbar width and one pixel. For
            ' example, a width of 600 with 3 columns and a 17-pixel scrollbar gives 600/3 - 17 - 1
            ' = 182.
            targetWidth = (SourceListView.Width / SourceListView.Columns.Count) - SystemInformation.VerticalScrollBarWidth - 1

            For Each col As ColumnHeader In SourceListView.Columns
                ' The Double width is rounded when it is assigned to the Integer Width.
                col.Width = targetWidth
            Next
        Catch ex As Exception
        End Try

        Try
            PullCurrentRecords()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Class Functions"
    ''' <summary>
    ''' A blank host or port is replaced by localhost or 19336 and written back to the fields, so
    ''' every later URL uses these defaults.
    ''' </summary>
    Private Sub PullRequiredInfo()
        If String.IsNullOrWhiteSpace(Host) Then Host = "localhost"
        If String.IsNullOrWhiteSpace(Port) Then Port = "19336"

        Dim sDataPath As String = $"http://{Host}:{Port}/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        Dim bDataSetReadSuccess As Boolean = True

        Try
            dsTable = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), sDataPath)
        Catch ex As Exception
            bDataSetReadSuccess = False
        End Try

        ' A failed metadata read is only logged remotely at level 3, and the form opens anyway
        ' without search support.
        If Not bDataSetReadSuccess Then
            Global.AlveZa.Global.Functions.SubmitRemoteLog(Host, Port, "Failed to pull required files for Leak Location form.", 3)
        End If

    End Sub

    Private Sub PullCurrentRecords()
        ' Each pull is numbered, and only the latest one clears and fills the list, so pulls that
        ' overlap (a quick second page or search) cannot mix their rows.
        Dim iPull As Integer = Threading.Interlocked.Increment(iPullCount)

        Dim task As New Task(
            Sub()
                Try
                    Dim sFailureMessage As String = ""
                    Dim sCriteria As String = ""

                    ' A search needs both text and metadata. The code finds the Table_ID of
                    ' SourceTable in the "Table" table, then the row in the "Field" table for
                    ' SourceLookupField. If either lookup finds nothing, sCriteria stays empty and
                    ' an unfiltered page is fetched.
                    If Not String.IsNullOrEmpty(sSearchLookup) AndAlso Not dsTable Is Nothing Then
                        Dim collection As New CriterionCollection
                        Dim fSearchField As Field = Nothing
                        Dim rTableRow() As DataRow = dsTable.Tables("Table").Select($"Name='{oDataParameter.SourceTable}'")
                        If rTableRow.Count > 0 AndAlso Not rTableRow(0)("Table_ID") Is Nothing Then
                            Dim rFieldRow() As DataRow = dsTable.Tables("Field").Select($"Table_ID={rTableRow(0)("Table_ID")} AND Name='{oDataParameter.SourceLookupField}'")
                            If rFieldRow.Count > 0 Then
                                fSearchField = New Field(rFieldRow(0))
                            End If
                        End If
                        If Not fSearchField Is Nothing Then
                            ' A single Contains criterion on the lookup field is serialized to
                            ' Base64 and sent as the Criteria query value.
                            collection.Add(New Criterion(fSearchField, Criterion.CompareType.Contains, sSearchLookup))
                            sCriteria = SerializeToBase64(collection)
                        End If
                    End If

                    Dim dtData As DataTable = Nothing
                    ' Both requests ask for 10 rows of page iCurrentPage, sorted descending on
                    ' SourceSortField. For page 2 that is RowsPerPage=10&PageNumber=2, plus
                    ' &Criteria=... when a search is active.
                    If String.IsNullOrEmpty(sCriteria) Then
                        dtData = GetTableDataFromDataservEngine($"http://{Host}:{Port}/GetData?Table={oDataParameter.SourceTable}&RowsPerPage={10}&PageNumber={iCurrentPage}&SortField={oDataParameter.SourceSortField}&SortDirection=DESC",
                                                                sFailureMessage).Tables(0)
                    Else
                        dtData = GetTableDataFromDataservEngine($"http://{Host}:{Port}/GetData?Table={oDataParameter.SourceTable}&RowsPerPage={10}&PageNumber={iCurrentPage}&SortField={oDataParameter.SourceSortField}&SortDirection=DESC&Criteria={sCriteria}",
                                                                sFailureMessage).Tables(0)
                    End If

                    SourceListView.SuspendLayout()
                    SourceListView.Invoke(Sub()
                                              ' A pull that a newer pull has overtaken returns
                                              ' before it clears anything. Clearing also resets
                                              ' the record label and note, since the selection
                                              ' disappears.
                                              If iPull <> iPullCount Then Return
                                              SourceListView.Items.Clear()
                                              RecordLabel.Text = "No Record Selected"
                                              NoteTB.Text = ""
                                          End Sub)

                    'Pull actual listviewitems from the calling thread to prevent cross contamination errors.
                    Dim listViewItems As New List(Of ListViewItem)
                    ' Each cell takes the value of the row column whose name matches the header
                    ' text. A missing column or a DBNull value is shown as "[NULL]".
                    For Each record As DataRow In dtData.Rows
                        Dim Data As New List(Of String)
                        For Each column As ColumnHeader In SourceListView.Columns
                            If record.Table.Columns.Contains(column.Text) AndAlso Not IsDBNull(record(column.Text)) Then
                                Data.Add(record(column.Text).ToString)
                            Else
                                Data.Add("[NULL]")
                            End If
                        Next

                        'Generate new items
                        Dim nextItem As New ListViewItem(Data(0))
                        nextItem.SubItems.AddRange(Data.Skip(1).ToArray)
                        ' The DataRow kept in Tag is what the selection handler and the save
                        ' handler read.
                        nextItem.Tag = record

                        listViewItems.Add(nextItem)
                    Next
                    SourceListView.Invoke(Sub()
                                              ' The counter is checked again, so a pull started
                                              ' after this one cleared the list cannot have this
                                              ' batch added to its rows.
                                              If iPull <> iPullCount Then Return
                                              SourceListView.Items.AddRange(listViewItems.ToArray)
                                          End Sub)
                    SourceListView.ResumeLayout()
                Catch ex As Exception
                    ' Any failure in the pull, including a reply with no tables, is reported in
                    ' the error theme. The list keeps whatever state it had reached.
                    Dim md As New MessageDisplay($"Error retrieving data from configured table '{oDataParameter.SourceTable}'.", BeltadorMessaging.Theme.Themes.Error)
                End Try

            End Sub)
        task.Start()
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it posts the change with BeginInvoke and
    ''' returns without waiting. Error notices are dark red and others black.
    ''' </summary>
    Private Sub UpdateNoticeText(sNotice As String, Optional isError As Boolean = False)
        If NoticeLabel.InvokeRequired Then
            NoticeLabel.BeginInvoke(Sub()
                                        NoticeLabel.Text = sNotice
                                        If isError Then
                                            NoticeLabel.ForeColor = Color.DarkRed
                                        Else
                                            NoticeLabel.ForeColor = Color.Black
                                        End If
                                    End Sub)
        Else
            NoticeLabel.Text = sNotice
            If isError Then
                NoticeLabel.ForeColor = Color.DarkRed
            Else
                NoticeLabel.ForeColor = Color.Black
            End If
        End If

    End Sub
#End Region

#Region "UI Events"
    Private Sub SourceListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SourceListView.SelectedIndexChanged
        Try
            ' With more than one row selected, the label and note keep their previous values. With
            ' none selected, both are cleared. With one, the label shows the lookup field and the
            ' note shows the Display column. Any failure here, such as a missing column, is
            ' swallowed.
            If SourceListView.SelectedItems.Count > 1 Then
                Return
            ElseIf SourceListView.SelectedItems.Count = 0 Then
                RecordLabel.Text = "No Record Selected"
                NoteTB.Text = ""
                Return
            Else
                Dim drSelected As DataRow = SourceListView.SelectedItems(0).Tag
                RecordLabel.Text = drSelected(oDataParameter.SourceLookupField)
                NoteTB.Text = drSelected(oDataParameter.Display)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PageUpButton_Click(sender As Object, e As EventArgs) Handles PageUpButton.Click
        ' There is no upper bound. A page past the end returns no rows, and the list becomes
        ' empty.
        iCurrentPage += 1
        PageNumberLabel.Text = iCurrentPage
        PullCurrentRecords()
    End Sub

    Private Sub PageDownButton_Click(sender As Object, e As EventArgs) Handles PageDownButton.Click
        If iCurrentPage = 1 Then
            Return
        End If
        iCurrentPage -= 1
        PageNumberLabel.Text = iCurrentPage
        PullCurrentRecords()
    End Sub

    ''' <summary>
    ''' Entry point for the dialog, shown TopMost and centered on its parent. Called off the
    ''' parent's thread, it posts the work to that thread and returns at once. Otherwise ShowDialog
    ''' blocks until the dialog closes.
    ''' </summary>
    Public Shared Sub ShowTableAnnotationForm(host As String, port As String, anno As TableAnnotation, Optional parent As Form = Nothing, Optional defaultOPID As String = "")
        If Not parent Is Nothing AndAlso parent.InvokeRequired Then
            parent.BeginInvoke(Sub()
                                   Dim form As New BeltadorTableAnnotationForm(host, port, anno, defaultOPID) With {
                                           .TopMost = True,
                                           .StartPosition = FormStartPosition.CenterParent
                                       }
                                   form.ShowDialog(parent)
                               End Sub)
        Else
            If Not parent Is Nothing Then
                Dim form As New BeltadorTableAnnotationForm(host, port, anno, defaultOPID) With {
                                           .TopMost = True,
                                           .StartPosition = FormStartPosition.CenterParent
                                       }
                form.ShowDialog(parent)
            Else
                Dim form As New BeltadorTableAnnotationForm(host, port, anno, defaultOPID) With {
                                           .TopMost = True,
                                           .StartPosition = FormStartPosition.CenterParent
                                       }
                form.ShowDialog()
            End If
        End If
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        ' The current page number is kept, so a search started on page 3 asks for page 3 of the
        ' filtered rows.
        PullCurrentRecords()
    End Sub

    Private Sub ClearSearchButton_Click(sender As Object, e As EventArgs) Handles ClearSearchButton.Click
        ' Emptying the text box fires TextChanged, which empties sSearchLookup before the pull
        ' runs.
        SearchTextBox.Text = String.Empty
        PullCurrentRecords()
    End Sub

    Private Sub SearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles SearchTextBox.TextChanged
        sSearchLookup = SearchTextBox.Text
    End Sub

#End Region

    ''' <summary>
    ''' An overlay label covers the list and the button is disabled while a save runs. Every early
    ''' Return still passes through Finally, which removes the overlay and enables the button again.
    ''' </summary>
    Private Async Sub MetroButton1_Click(sender As Object, e As EventArgs) Handles MetroButton1.Click
        Dim updatingLabel As New Label With {
            .AutoSize = False,
            .Font = New Font("Segoe UI", 24, FontStyle.Italic),
            .Text = "Updating...",
            .Location = SourceListView.Location,
            .Size = SourceListView.Size,
            .TextAlign = ContentAlignment.MiddleCenter
        }
        Controls.Add(updatingLabel)
        updatingLabel.BringToFront()
        Try
            MetroButton1.Enabled = False
            If SourceListView.SelectedItems.Count <> 1 Then
                UpdateNoticeText("No Record Selected To Update", True)
                Return
            End If

            ' The selected row and the operator text are read on the UI thread before the
            ' background task starts.
            Dim rTableRow As DataRow = SourceListView.SelectedItems(0).Tag
            Dim operatorID As String = UserTB.Text

            Dim task As New Task(
            Sub()
                ' A note equal to the row's current Display value is not saved.
                If NoteTB.Text.Equals(rTableRow(oDataParameter.Display)) Then
                    UpdateNoticeText("Note Text Has Not Changed.")
                    Return
                End If

                If String.IsNullOrEmpty(UserTB.Text) Then
                    UpdateNoticeText("No User Identifier Supplied.", True)
                    Return
                End If

                If Not OperatorIDValidationCheck(Host, Port, UserTB.Text, operatorID) Then
                    UpdateNoticeText($"User '{UserTB.Text}' Is Not Valid.", True)
                    Return
                End If

                UpdateNoticeText("")

                ' The insert request sets one new row through _NEW parameters. The run date uses
                ' the round-trip "o" format in the invariant culture. Only the note, the operator
                ' and the source identifier are escaped; table and field names go into the URL as
                ' they are.
                Dim url As String = $"http://{Host}:{Port}/SetData?Table={oDataParameter.AnnotationTable}&Insert=True"

                url &= $"&RunDate_NEW={DateTime.Now().ToString("o", CultureInfo.InvariantCulture)}"
                url &= $"&{oDataParameter.AnnotationSourceTablefield}_NEW={oDataParameter.SourceTable}"
                url &= $"&{oDataParameter.AnnotationField}_NEW={Uri.EscapeDataString(NoteTB.Text)}"
                url &= $"&User_NEW={Uri.EscapeDataString(operatorID)}"
                url &= $"&TableAnnotationName_NEW={oDataParameter.Name}"
                url &= $"&SourceIdentifier_NEW={Uri.EscapeDataString(rTableRow(oDataParameter.SourceLookupField).ToString())}"
                Dim ds As New DataSet
                ' The schema fixes the reply's shape, so row 0 of Tables(0) carries ResponseStatus
                ' and ObjectData once the reply is read.
                ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                ds.ReadBeltadorEngineXML(url)

                ' Only a status of 1 counts as success. Any other status shows ObjectData as the
                ' failure detail.
                If Not ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                    Dim md As New MessageDisplay("Failed to Write Data", ds.Tables(0).Rows(0)("ObjectData"), BeltadorMessaging.Theme.Themes.Error)
                    Return
                End If

                ' Pulling the current page again shows the saved note and clears the selection.
                PullCurrentRecords()
            End Sub)
            task.Start()
            ' Awaiting keeps the UI responsive. An exception from the task resurfaces here, is
            ' swallowed by the empty Catch, and Finally still runs.
            Await task
        Catch ex As Exception
        Finally
            Controls.Remove(updatingLabel)
            MetroButton1.Enabled = True
        End Try

    End Sub
End Class
