' Validates the recipe editor's form against its backing DataTable, runs an in-control message
' pane whose result is collected by polling, and handles the menu commands for new, copy, global
' preset and multi-model updates. ValidateCurrent compares each form field with drCurrent to mark
' dirty fields, and gathers required, range and type errors into one comma-separated list.
' ValidateAny only checks that non-blank values fit dtRecipe's column types. StartMultiUpdate and
' ExitMultiUpdate switch the form between one bound row and a multi-select list, disabling and
' then re-enabling navigation, search and key components as a pair. NewRecipe resets the copy
' flags and replaces drCurrent, so copy state must be set after it runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports AlveZa.Data
Imports AlveZa.Lookup
Imports AlveZa

Partial Public Class WPF_BeltadorRecipeControl
    Inherits UserControl

    'Begin region, method definitions.
#Region "Methods"

    ''' <summary>
    ''' The ByRef flags are only ever set to True here and never cleared, so the caller must
    ''' initialise them. Error names are appended to sErrorFields with ", " separators, so "Width"
    ''' followed by "Height" gives "Width, Height". If drCurrent is Nothing, as it is during a
    ''' multi-update, nothing is checked.
    ''' </summary>
    Private Sub ValidateCurrent(ByRef bError As Boolean, ByRef bDirty As Boolean, ByRef sErrorFields As String)

        If drCurrent Is Nothing = False Then
            ' The scratch row belongs to the same table and is never added to it. Assigning form
            ' text to it makes the DataColumn convert the value, so a type mismatch throws and is
            ' caught below.
            Dim drWork As DataRow = drCurrent.Table.NewRow
            Dim dcColumn As DataColumn

            For Each dcColumn In drCurrent.Table.Columns
                ' The identity column is skipped entirely, so it is never checked for changes,
                ' blanks or range.
                If dcColumn.ColumnName = dsTable.IdentityColumn = False Then

                    If FormContainsField(dcColumn.ColumnName) = True Then

                        ' Because the row value is compared through ToString, a DBNull cell and an
                        ' empty form value match as text. A new row marks every field on the form
                        ' as dirty, even if it is unchanged.
                        If drCurrent(dcColumn.ColumnName).ToString = GetFormValueByColumnName(dcColumn.ColumnName) = False OrElse
                            bNewRow = True Then

                            bDirty = True
                            SetDirtyByColumnName(dcColumn.ColumnName)
                        Else
                            ResetStyleByColumnName(dcColumn.ColumnName)
                        End If

                    End If

                    ' Both a blank value and the literal "[NULL]" count as missing data for the
                    ' required-field check.
                    If GetFormValueByColumnName(dcColumn.ColumnName) = "" OrElse
                            GetFormValueByColumnName(dcColumn.ColumnName) = "[NULL]" Then

                        ' Revision columns and ModelDesc are never required; the ModelDesc match
                        ' ignores case.
                        If dcColumn.ColumnName = dsTable.IdentityColumn = False AndAlso
                            dcColumn.ColumnName = "RevNum" = False AndAlso
                            dcColumn.ColumnName = "RevDate" = False AndAlso
                            dcColumn.ColumnName = "RevUser" = False AndAlso
                            dcColumn.ColumnName.Equals("ModelDesc", StringComparison.CurrentCultureIgnoreCase) = False Then       ' 3.8.1.0  ModelDesc does not need to have data specified as this field is internally/automatically calculated from 3.8.1.0 forward.

                            ' bColumnFound starts True, so a column with no matching resolver
                            ' element is treated as required.
                            Dim dcFoundColumn As WPFColumnResolver = Nothing
                            Dim bColumnFound As Boolean = True


                            For Each dcFoundColumn In myColumnResolver
                                Dim sElementName As String = ""
                                ' Each form element is read through the Dispatcher because it
                                ' belongs to the UI thread. The first resolver whose element name
                                ' equals the column name decides the result.
                                Dispatcher.Invoke(Sub() sElementName = dcFoundColumn.Element.Name)
                                If sElementName = dcColumn.ColumnName Then
                                    Dispatcher.Invoke(Sub() bColumnFound = dcFoundColumn.CheckDataRequirement())
                                    Exit For
                                End If
                            Next

                            If bColumnFound = True Then
                                '  ERROR CONDITION

                                Dim sField As String = ""

                                ' A column missing from dsTable.Fields is flagged and sets bError,
                                ' but sField stays empty, so no name is added to the error list.
                                If dsTable.Fields(dcColumn.ColumnName) Is Nothing Then
                                    SetErrorByColumnName(dcColumn.ColumnName)

                                    bError = True

                                    ' 3.0.1.9  If the column is not part of the collection of table fields
                                    '          then it cannot be verified if it is supposed to be
                                    '          required.

                                Else
                                    ' A field counts as required when its configured default is an
                                    ' empty string. A DBNull default makes it optional, so a blank
                                    ' value passes.
                                    If dsTable.Fields(dcColumn.ColumnName).DefaultValue.Equals(DBNull.Value) = False AndAlso
                                        dsTable.Fields(dcColumn.ColumnName).DefaultValue.Equals(String.Empty) = True Then

                                        sField = dsTable.Fields(dcColumn.ColumnName).Display

                                        bError = True

                                        SetErrorByColumnName(dcColumn.ColumnName)
                                    End If

                                    ' A blank SnifferTest is always an error while the selector
                                    ' exists, whatever its default. Its label replaces any display
                                    ' name set above, and its background turns red on the UI
                                    ' thread.
                                    If dcColumn.ColumnName = "SnifferTest" AndAlso Me.snifferTestSelector Is Nothing = False Then
                                        sField = "Sniffer Test"

                                        bError = True
                                        Me.Dispatcher.Invoke(Sub()
                                                                 Me.snifferTestSelector.Background = System.Windows.Media.Brushes.IndianRed

                                                             End Sub)

                                    End If
                                End If

                                If sField.Equals(String.Empty) = False Then
                                    If sErrorFields = "" Then
                                        sErrorFields &= sField
                                    Else
                                        sErrorFields &= ", " & sField
                                    End If
                                End If
                            End If

                        End If
                    Else

                        ' Ensure form field value doesn't fall outside any limit set for column data.
                        ' Note: this doesn't verify that any specific required data was provided.
                        ' i.e. the field may be empty but still return True.
                        Try
                            ' This branch runs only for non-blank values. A value that passes the
                            ' range check is then written into the scratch row to test type
                            ' conversion.
                            If FormContainsField(dcColumn.ColumnName) = True Then
                                Dim sInvalidValue As String = ""
                                If ValidateRangeByColumnName(dcColumn.ColumnName, sInvalidValue) = True Then
                                    drWork(dcColumn.ColumnName) = GetFormValueByColumnName(dcColumn.ColumnName)
                                Else
                                    SetErrorByColumnName(dcColumn.ColumnName)

                                    bError = True

                                    ' Range failures name both the field and the bad value, for
                                    ' example "Width - '12.5'".
                                    If sErrorFields = "" Then
                                        sErrorFields &= String.Format("{0} - '{1}'", dsTable.Fields(dcColumn.ColumnName).Display, sInvalidValue)
                                    Else
                                        sErrorFields &= String.Format(", {0} - '{1}'", dsTable.Fields(dcColumn.ColumnName).Display, sInvalidValue)
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                            ' Any exception here, such as a failed conversion into drWork, records
                            ' only the display name, without the value.
                            SetErrorByColumnName(dcColumn.ColumnName)

                            bError = True

                            If sErrorFields = "" Then
                                sErrorFields &= dsTable.Fields(dcColumn.ColumnName).Display
                            Else
                                sErrorFields &= ", " & dsTable.Fields(dcColumn.ColumnName).Display
                            End If
                        End Try
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Unlike ValidateCurrent, this uses no current row and sets no dirty state. It only tests that
    ''' each non-blank form value for a column listed in RecipeFields can be stored in a dtRecipe
    ''' row.
    ''' </summary>
    Private Sub ValidateAny(ByRef bError As Boolean, ByRef sFieldList As String)

        ' Sets a given amount of fields into a buffer row to verify the types
        ' and ensure that that data could be fit into the associated table

        Dim drWork As DataRow = dtRecipe.NewRow
        Dim dcColumn As DataColumn

        ' Columns absent from rcpRecipe.RecipeFields are ignored even if the form shows them.
        For Each dcColumn In dtRecipe.Columns
            If Me.rcpRecipe.RecipeFields(dcColumn.ColumnName) Is Nothing = False Then
                Dim sFormValue As String = GetFormValueByColumnName(dcColumn.ColumnName)

                ' Blank and "[NULL]" values are skipped on purpose, so this check never reports a
                ' missing value.
                If sFormValue = "" OrElse
                        sFormValue = "[NULL]" Then

                Else
                    Try
                        ' The assignment converts the text to the column's type. A failure marks
                        ' the control and appends its display name with the same ", " separator
                        ' rule.
                        drWork(dcColumn.ColumnName) = GetFormValueByColumnName(dcColumn.ColumnName)
                    Catch ex As Exception
                        SetErrorByColumnName(dcColumn.ColumnName)

                        If sFieldList = "" Then
                            sFieldList &= dsTable.Fields(dcColumn.ColumnName).Display
                        Else
                            sFieldList &= ", " & dsTable.Fields(dcColumn.ColumnName).Display
                        End If

                        bError = True
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Completes the wait started in ShowMessageBox. Setting MessageBoxPaneResult to a non-negative
    ''' result ends that polling loop. Only the OK, Yes and No buttons set a result.
    ''' </summary>
    Private Sub HideMessageBox(sender As Object, e As RoutedEventArgs)
        MessageBoxPane.IsAdornerVisible = False

        If sender Is OKButton Then
            ' Typed comments are captured only when the last ShowMessageBox call enabled text
            ' entry, and only on OK.
            If bTextEntryEnabled = True Then sTheseComments = Me.TextEntryArea.Text
            MessageBoxPaneResult = MessageBoxResult.OK
        ElseIf sender Is YesButton Then
            MessageBoxPaneResult = MessageBoxResult.Yes
        ElseIf sender Is NoButton Then
            MessageBoxPaneResult = MessageBoxResult.No
        End If
    End Sub

    ''' <summary>
    ''' A text box is shown only when both height and width are positive. For example, passing 0, 0,
    ''' 0 hides it. A MaxLength of 0 means the WPF TextBox has no length limit. The returned task
    ''' finishes once a button handler stores a result.
    ''' </summary>
    Private Function ShowMessageBox(sMessage As String, sType As String, sTitle As String, Optional iTextInputHeight As Integer = 0, Optional iTextInputWidth As Integer = 0, Optional iTextMaxLength As Integer = 0) As System.Threading.Tasks.Task(Of MessageBoxResult)
        Dim txtMessage As TextBlock = LogicalTreeHelper.FindLogicalNode(Me.MessageBoxPane.AdornerContent, "AlertMessage")

        If TextEntryArea Is Nothing = False Then
            If iTextInputHeight > 0 AndAlso iTextInputWidth > 0 Then
                bTextEntryEnabled = True

                TextEntryArea.Height = iTextInputHeight
                TextEntryArea.Width = iTextInputWidth
                TextEntryArea.MaxLength = iTextMaxLength
                TextEntryArea.Visibility = Windows.Visibility.Visible
            Else
                bTextEntryEnabled = False

                TextEntryArea.Visibility = Windows.Visibility.Hidden
            End If
        End If

        txtMessage.Text = sMessage

        Dim lblTitle As Label = LogicalTreeHelper.FindLogicalNode(Me.MessageBoxPane.AdornerContent, "MessagboxPaneTitle")
        lblTitle.Content = sTitle

        ' The type is matched without regard to case. Any value other than OK or YESNO leaves the
        ' buttons as the previous call set them.
        If sType.ToUpper = "OK" Then
            OKButton.Visibility = Windows.Visibility.Visible
            YesButton.Visibility = Windows.Visibility.Collapsed
            NoButton.Visibility = Windows.Visibility.Collapsed
        ElseIf sType.ToUpper = "YESNO" Then
            OKButton.Visibility = Windows.Visibility.Collapsed
            YesButton.Visibility = Windows.Visibility.Visible
            NoButton.Visibility = Windows.Visibility.Visible
        End If

        ' -1 is the "no answer yet" sentinel; every MessageBoxResult value a button assigns is
        ' non-negative.
        MessageBoxPaneResult = -1

        Me.MessageBoxPane.IsAdornerVisible = True

        ' The loop polls the shared field and calls DoEvents between checks until HideMessageBox
        ' sets a result.
        ShowMessageBox = System.Threading.Tasks.Task.Run(Of MessageBoxResult)(Function()
                                                                                  Do While MessageBoxPaneResult <= -1
                                                                                      Me.DoEvents()
                                                                                  Loop

                                                                                  Return MessageBoxPaneResult
                                                                              End Function)
    End Function

    ''' <summary>
    ''' Walks the visual tree depth-first and lists each child before its own descendants. A root
    ''' with children A (which contains A1) and B yields A, A1, B. The root itself is not included.
    ''' </summary>
    Private Function GetChildControls(ByVal v As Visual) As List(Of Visual)
        Dim children As New List(Of Visual)

        For c As Integer = 0 To VisualTreeHelper.GetChildrenCount(v) - 1
            Dim child As Visual = VisualTreeHelper.GetChild(v, c)
            children.Add(child)

            Dim otherChildren As List(Of Visual) = GetChildControls(child)
            For i As Integer = 0 To otherChildren.Count - 1
                children.Add(otherChildren(i))
            Next
        Next

        Return children
    End Function

    ''' <summary>
    ''' Shows the global preset dialog modally while the control asks to be hidden. It then reloads
    ''' the recipe table from the DSE service whether or not the dialog succeeded, and rebuilds the
    ''' list at position 0.
    ''' </summary>
    Private Sub MenuGlobalPreset(sender As Object, e As RoutedEventArgs)
        Try

            bMultiUpdateInProgress = True

            Dim globalPresetWindow As New GlobalPreset

            Dim bRevert As Boolean = False

            ' Reads the selection on the UI thread; bRevert is True only when a recipe is selected
            ' in the list.
            Me.Dispatcher.Invoke(Sub() bRevert = Me.recipeList.SelectedItem Is Nothing = False)


            globalPresetWindow.SetData(rcpRecipe, dsTable, dlLookups, sDSEHost, sDSEPort, sCurrentUser, colSystems, bRevert)

            RaiseEvent InvisibilityDesired(Me, Nothing)

            globalPresetWindow.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try


        ' bFormUpdating stays set from the reload until the control is visible again.
        bFormUpdating = True

        Dim dsRequest As DataSet = New DataSet
        Dim sSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"

        ' Loading the schema first gives the response columns their types, so ResponseStatus reads
        ' as an integer and ObjectCompressed as a Boolean.
        dsRequest.ReadXmlSchema(New System.IO.StringReader(sSchema))
        Dim bRefreshed As Boolean = False

        Try
            ' The request asks the DSE host and port for the full contents of the recipe's source
            ' table.
            dsRequest.ReadXml("http://" & sDSEHost & ":" & sDSEPort & "/GETDATA?Table=" & rcpRecipe.SourceTable)

            ' Status 1 is the only case treated as success. The payload is base64 text,
            ' decompressed first when flagged, and only the first table of the resulting DataSet
            ' replaces dtRecipe.
            If dsRequest.Tables("RESPONSE").Rows(0).Item("ResponseStatus") = 1 Then
                If dsRequest.Tables("RESPONSE").Rows(0).Item("ObjectCompressed") Then
                    dtRecipe = CType(AlveZa.Global.Functions.DeserializeCompressedObjectFromBase64(dsRequest.Tables("RESPONSE").Rows(0).Item("OBJECTDATA")), DataSet).Tables(0)
                Else
                    dtRecipe = CType(AlveZa.Global.Functions.DeserializeFromBase64(dsRequest.Tables("RESPONSE").Rows(0).Item("OBJECTDATA")), DataSet).Tables(0)
                End If

                recipeList.Items.Clear()

                ' The list is refilled with no filter and the form moves to the first row.
                FillListView("")
                UpdatePosition(0, True)

                bRefreshed = True
            End If

        Catch ex As Exception

        End Try

        ' Any exception during the fetch, or a status other than 1, leaves bRefreshed False. The
        ' message is informational, and its task is not awaited.
        If bRefreshed = False Then
            ShowMessageBox("Failed to retreive updated recipe list, close and re-open the recipe designer to refresh.", "OK", "DSE Read Failure", 0, 0, 0)
        End If

        RaiseEvent VisibilityDesired(Me, Nothing)

        bFormUpdating = False
    End Sub

    ''' <summary>
    ''' Clears the search first so recipeList holds every recipe, then starts a multi-update over
    ''' all listed model names.
    ''' </summary>
    Private Sub MenuGlobalPreset_AsMulti(sender As Object, e As RoutedEventArgs) Handles mnuGlobalPreset.Click, mnuGlobalPreset_Context.Click
        Me.Dispatcher.Invoke(Sub()
                                 bMultiUpdateInProgress = True
                                 ClearSearch(Nothing, Nothing)

                                 Dim lstModels As List(Of String) = New List(Of String)
                                 Dim lbiModelName As ListBoxItem

                                 For Each lbiModelName In recipeList.Items
                                     lstModels.Add(lbiModelName.Content.ToString)
                                 Next

                                 StartMultiUpdate(lstModels.ToArray)
                             End Sub)
    End Sub

    ''' <summary>
    ''' The picker gets the recipe definition and table. The control is hidden while it is modal and
    ''' shown again afterwards, whatever the outcome.
    ''' </summary>
    Private Sub MenuMultipleUpdate(sender As Object, e As RoutedEventArgs) Handles mnuUpdateMultiple.Click, mnuUpdateMultiple_Context.Click
        Dim rp As New RecipePicker
        rp.SetData(rcpRecipe, dtRecipe)

        RaiseEvent InvisibilityDesired(Me, Nothing)

        rp.ShowDialog()

        RaiseEvent VisibilityDesired(Me, Nothing)

        ' DialogResult is a nullable Boolean, so a closed or cancelled picker (False or Nothing)
        ' starts nothing.
        If rp.DialogResult Then
            Dim sModels As String() = rp.Models

            Me.Dispatcher.Invoke(Sub() StartMultiUpdate(sModels))
        End If
    End Sub

    ''' <summary>
    ''' Undoes the control changes StartMultiUpdate made, then refills the list with no filter and
    ''' goes to the first row. The form is left with a bound row instead of the multi-select state.
    ''' </summary>
    Private Sub ExitMultiUpdate(sender As Object, e As RoutedEventArgs) Handles cmdAbortMulti.Click
        bMultiUpdateInProgress = False

        If cKeyComponents Is Nothing = False Then
            cKeyComponents.IsEnabled = True
        End If

        cmdAbortMulti.Visibility = Windows.Visibility.Hidden

        cmdNext.IsEnabled = True
        cmdPrevious.IsEnabled = True

        ' The control named by the recipe's lookup field is found in grdLoaded and unlocked again.
        Dim lkLookupField As Control = LogicalTreeHelper.FindLogicalNode(grdLoaded, rcpRecipe.LookupField)
        lkLookupField.IsEnabled = True

        cmdSearch.IsEnabled = True
        cmdClearSearch.IsEnabled = True

        FillListView("")
        UpdatePosition(0, False)
    End Sub
    ''' <summary>
    ''' Puts the form into multi-select mode. The list shows only the given models, no row is bound,
    ''' and the fields are reset so that unchanged fields mean "keep each model's value".
    ''' </summary>
    Private Sub StartMultiUpdate(sModels As String())
        bFormUpdating = True

        bMultiUpdateInProgress = True

        If cKeyComponents Is Nothing = False Then
            cKeyComponents.IsEnabled = False
        End If

        Me.recipeList.Items.Clear()

        For iPosition As Integer = 0 To sModels.Length - 1
            Dim lbiModelName As New ListBoxItem

            lbiModelName.Content = sModels(iPosition)

            Me.recipeList.Items.Add(lbiModelName)
        Next

        txtCurrentDataPosition.Text = "(Multi-Select)"
        ' A position of -1 and a Nothing drCurrent mean no single row is current, which makes
        ' ValidateCurrent skip its checks.
        iCurrentPosition = -1
        drCurrent = Nothing

        For Each mCol As WPFColumnResolver In myColumnResolver
            Dim elementType As Type = mCol.Element.GetType

            If elementType = GetType(System.Windows.Controls.TextBox) Then
                Dim txt As TextBox = mCol.Element
                txt.Text = ""
            ElseIf elementType = GetType(System.Windows.Controls.ComboBox) Then
                Dim cb As ComboBox = mCol.Element

                ' Combos with a lookup list get a sentinel LookupState with value -1 at index 0,
                ' labelled "Keep Model Value", followed by the real states. Index 0 is
                ' preselected.
                Dim dlLookupList As LookupList = dlLookups.LookupListFor("TABLE::" & Me.rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name)

                If dlLookupList Is Nothing = False Then
                    cb.Items.Clear()

                    Dim lslLookupList As LookupList = Me.dlLookups.LookupListFor("TABLE::" & Me.rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name)

                    cb.DisplayMemberPath = "BaseText"
                    cb.SelectedValuePath = "Value"

                    Dim clkNew As LookupState = New LookupState(-1, "Keep Model Value", Nothing, Nothing)

                    cb.Items.Add(clkNew)

                    For Each clsState As LookupState In lslLookupList.LookupStates
                        cb.Items.Add(clsState)
                    Next

                    cb.SelectedIndex = 0
                    ' Special case to retreive value and present to user if sender is the workOrderDefinition lookup field
                ElseIf cb.Name.Equals("idWorkOrderDefinition", StringComparison.InvariantCultureIgnoreCase) = True Then

                    cb.Items.Clear()

                    cb.Items.Add("Keep Model Value")

                    For Each strWorkOrderId As String In lWorkOrderIds
                        cb.Items.Add(strWorkOrderId)
                    Next

                    cb.SelectedIndex = 0
                End If
            End If
        Next

        ' 3.0.0.73
        If Me.snifferTestSelector Is Nothing = False Then
            Me.Dispatcher.Invoke(Sub()
                                     Me.snifferTestSelector.Background = System.Windows.Media.Brushes.LightGray
                                 End Sub)

            ' -1 clears the sniffer test choice along with the grey background set on the UI
            ' thread.
            Me.snifferTestSelector.SelectedTestId = -1
        End If
        ' 3.0.0.73

        cmdAbortMulti.Visibility = Windows.Visibility.Visible

        ' Record navigation, the lookup field and search stay disabled until ExitMultiUpdate
        ' re-enables them.
        cmdNext.IsEnabled = False
        cmdPrevious.IsEnabled = False

        Dim lkLookupField As Control = LogicalTreeHelper.FindLogicalNode(grdLoaded, rcpRecipe.LookupField)
        lkLookupField.IsEnabled = False

        cmdSearch.IsEnabled = False
        cmdClearSearch.IsEnabled = False

        bFormUpdating = False
    End Sub

    ''' <summary>
    ''' Saves only when the key components report changes. The save runs on a thread-pool thread so
    ''' the caller is not blocked, and it is passed False.
    ''' </summary>
    Private Sub SaveKeyComponents()
        If Me.cKeyComponents Is Nothing = False Then
            If Me.cKeyComponents.Dirty Then
                System.Threading.ThreadPool.QueueUserWorkItem(Sub(o) Me.cKeyComponents.SaveKeyComponents(False))
            End If
        End If
    End Sub

    ' Lets the dispatcher process pending events (such as button clicks) while
    ' synchronous code waits, by pushing a frame that exits once the queued
    ' background-priority operations have run.

    Private Sub DoEvents()

        ' The frame keeps the nested dispatcher loop running until ExitFrame clears its Continue
        ' flag.
        Dim frame As New System.Windows.Threading.DispatcherFrame()

        System.Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background,
                                                                      New System.Windows.Threading.DispatcherOperationCallback(AddressOf ExitFrame),
                                                                      frame)

        System.Windows.Threading.Dispatcher.PushFrame(frame)

    End Sub

    ''' <summary>
    ''' Setting Continue to False makes the PushFrame call in DoEvents return. Because the callback
    ''' is queued at Background priority, higher-priority input such as clicks is handled first.
    ''' </summary>
    Private Function ExitFrame(ByVal f As Object) As Object

        CType(f, System.Windows.Threading.DispatcherFrame).Continue = False

        Return Nothing

    End Function

    ''' <summary>
    ''' Copying is refused for an unsaved new row and when no recipe is loaded. The original row is
    ''' kept because CopyRecipe replaces drCurrent.
    ''' </summary>
    Private Sub MenuCopyRecipe(sender As Object, e As RoutedEventArgs) Handles mnuCopyRecipe.Click, mnuCopyRecipe_Context.Click
        If bNewRow = False Then
            If drCurrent Is Nothing = False Then
                Dim drOriginal As DataRow = drCurrent

                ' CopyRecipe creates a new recipe row (well column data zeroed out) copying whats currently in the form
                ' This assumes the form has loaded the current, displayed recipe. Master or variant.
                '
                ' So:
                '   1.  NewRecipe() clears out all data, flags the current row as new row op and resets the key component
                '       field to the ground state. It assigns an empty (default values) recipe row to drCurrent
                '   2.  Saves the current drCurrent to the drOriginal row stash
                '   3.  Runs through the columns and copies data from the original row to the current row
                '       (Doesn't copy over the identity column)
                '   4.  Push column data into form from data row.

                CopyRecipe()

                ' Must follow CopyRecipe, since NewRecipe clears sRecipeCopiedFrom.
                sRecipeCopiedFrom = drOriginal.Item(Me.rcpRecipe.LookupField)

                Dim dcColumn As DataColumn

                For Each dcColumn In dtRecipe.Columns
                    If dcColumn.ColumnName = dsTable.IdentityColumn = False Then
                        If dcColumn.ColumnName = Me.rcpRecipe.LookupField = True Then
                            ' The lookup value is appended to whatever default the new row already
                            ' holds. For example, with an empty default, an original "ABC" becomes
                            ' "ABC_COPY".
                            drCurrent(dcColumn.ColumnName) &= drOriginal.Item(dcColumn.ColumnName) & "_COPY"
                        Else
                            drCurrent(dcColumn.ColumnName) = drOriginal.Item(dcColumn.ColumnName)
                        End If
                    End If
                Next

                Try
                    ' Initialize the Controls
                    For Each mCol As WPFColumnResolver In myColumnResolver
                        Dim elementType As Type = mCol.Element.GetType

                        If elementType = GetType(System.Windows.Controls.TextBox) Then
                            ' The copied row is pushed into the controls directly. Text boxes get
                            ' the cell's string form, so DBNull shows as an empty box.
                            CType(mCol.Element, System.Windows.Controls.TextBox).Text = drCurrent.Item(mCol.Column.ColumnName).ToString

                        ElseIf elementType = GetType(System.Windows.Controls.ComboBox) Then
                            Dim oControl As System.Windows.Controls.Control = CType(mCol.Element, System.Windows.Controls.ComboBox)

                            Dim lslLookupList As LookupList = dlLookups.LookupListFor("TABLE::" & Me.rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name)

                            ' 3.1.0.4
                            If lslLookupList Is Nothing = False Then
                                Dim oCombo As ComboBox = oControl

                                oCombo.Items.Clear()

                                oCombo.DisplayMemberPath = "BaseText"
                                oCombo.SelectedValuePath = "Value"

                                Dim lkState As LookupState
                                For Each lkState In lslLookupList.LookupStates
                                    oCombo.Items.Add(lkState)

                                    ' DBNull cells select nothing. If several states share the
                                    ' value, the last one added stays selected.
                                    If IsDBNull(drCurrent.Item(mCol.Column.ColumnName)) = False AndAlso lkState.Value = drCurrent.Item(mCol.Column.ColumnName) Then
                                        oCombo.SelectedIndex = oCombo.Items.Count - 1
                                    End If
                                Next

                                ' 3.1.0.4
                            ElseIf oControl.Name.Equals("idWorkOrderDefinition", StringComparison.InvariantCultureIgnoreCase) = True Then
                                Dim oCombo As ComboBox = oControl

                                oCombo.Items.Clear()

                                For Each sWorkOrderName In lWorkOrderIds
                                    oCombo.Items.Add(sWorkOrderName)

                                    ' The work-order combo is rebuilt without the keep sentinel,
                                    ' and the entry equal to the copied value is selected.
                                    If Me.drCurrent.Item(mCol.Column.ColumnName) IsNot DBNull.Value AndAlso sWorkOrderName.Equals(Me.drCurrent.Item(mCol.Column.ColumnName)) Then
                                        oCombo.SelectedIndex = oCombo.Items.Count - 1
                                    End If
                                Next

                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' If filling the controls fails, the user is told, and DeleteRecipe is called
                    ' to discard the partly built copy.
                    ShowMessageBox("Failed to copy recipe, please check table configuration for extranious identity column." & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, "OK", "Failed to Copy Recipe", 0, 0, 0)
                    DeleteRecipe()
                End Try


            Else
                ShowMessageBox("Please select a Recipe to copy.", "OK", "No Recipe Selected", 0, 0, 0)
                Exit Sub
            End If
        Else
            ShowMessageBox("Cannot copy a New Row", "OK", "Save or Abort First", 0, 0, 0)
        End If
    End Sub

    Private Sub MenuNewRecipe(sender As Object, e As RoutedEventArgs) Handles mnuNewRecipe.Click, mnuNewRecipe_Context.Click
        NewRecipe()
    End Sub

    ''' <summary>
    ''' bRecipeCopied must be set after NewRecipe, because NewRecipe resets it to False.
    ''' </summary>
    Private Sub CopyRecipe()
        NewRecipe()
        bRecipeCopied = True
    End Sub
    ''' <summary>
    ''' Starts a blank recipe. The new row comes from dtRecipe.NewRow and stays detached from the
    ''' table until it is saved elsewhere. The list selection and position are cleared.
    ''' </summary>
    Private Sub NewRecipe()

        bRecipeCopied = False
        sRecipeCopiedFrom = ""

        Me.myNoRecipeOverlay.IsAdornerVisible = False

        drCurrent = dtRecipe.NewRow

        bNewRow = True

        If Me.cKeyComponents Is Nothing = False Then
            ' Key components are locked while the row is new and unsaved.
            cKeyComponents.IsEnabled = False
        End If

        ' Values are cleared before defaults are filled in; the reverse order would wipe the
        ' defaults.
        ClearAllValues()

        Me.PopulateDefaultValues()

        txtCurrentDataPosition.Text = "(New Row)"

        iCurrentPosition = -1

        recipeList.SelectedItem = Nothing

    End Sub

    ''' <summary>
    ''' Returns True when every model in recipeList has the same value in the given column. For
    ''' example, values 5, 5, 5 give one distinct key and True, while 5, 7 give False. An empty list
    ''' gives zero keys and False.
    ''' </summary>
    Private Function HasEqualValues(columnName As String)
        Dim counts As Dictionary(Of Object, Integer) = New Dictionary(Of Object, Integer)

        For iPosition As Integer = 0 To Me.recipeList.Items.Count - 1
            ' Each model is found by its lookup field. Single quotes in the name are doubled so
            ' the filter string stays valid, and only the first matching row is used.
            Dim dr As DataRow = dtRecipe.Select(rcpRecipe.LookupField & "= '" & CType(recipeList.Items.Item(iPosition), ListBoxItem).Content.ToString.Replace("'", "''") & "'")(0)

            If dr Is Nothing = False Then

                Dim objValue As Object = dr.Item(columnName)

                ' DBNull counts as one distinct value, so a column that is null in every model
                ' also returns True.
                If counts.Keys.Contains(objValue) Then
                    counts(objValue) += 1
                Else
                    counts.Add(objValue, 1)
                End If
            End If
        Next

        Return counts.Keys.Count = 1

    End Function


#End Region

End Class
