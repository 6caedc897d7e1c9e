' Handles moving between recipe records and saving them in a WPF recipe editor. UpdatePosition
' first deals with any unsaved or invalid edits to the current row by asking the user, and may
' save or cancel. It then loads the chosen row into every bound control, syncs the key components
' and test selector, and selects the matching list item. cmdSave_Click gathers revision comments
' when needed and checks multi-record edits for mismatched values. It then runs the single-row or
' many-row save on a background task while a loading overlay is shown.
Imports Microsoft.Xaml.Behaviors
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports AlveZa

Partial Public Class WPF_BeltadorRecipeControl
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector


#Region " Event Handling Methods "

#Region " Form Record Navigation "

#Region " Move Record "

    ''' <summary>
    ''' Moves the form to iNewPosition, resolving pending edits first. Passing Int32.MinValue runs
    ''' only the unsaved-changes prompts without loading a new row. bFormUpdating is raised for the
    ''' whole method and lowered at the end, so calls made while it runs return at once.
    ''' </summary>
    Public Async Sub UpdatePosition(ByVal iNewPosition As Integer, _
                             Optional ByVal bIgnoreValidation As Boolean = False)

        ' Skipped while another update or a multi-record edit is running, or when the position
        ' would not change.
        If bFormUpdating OrElse bMultiUpdateInProgress OrElse iNewPosition = iCurrentPosition Then
            Exit Sub
        End If

        bFormUpdating = True

        Dim bValuesInvalid As Boolean = False
        Dim bChangesExist As Boolean = False
        Dim bKeyComponentsDirty As Boolean = False
        Dim bMoveAllowed As Boolean = True

        Dim sInvalidFields As String = ""
        Dim bRowSaved As Boolean = False

#Region " First check if we need to save unsaved changes to another record "

        'Are there any changes to the current record we need to save?
        If bNewRow = False Then
            ' With bIgnoreValidation set, no validation runs, so bValuesInvalid and bChangesExist
            ' stay False and only dirty key components can trigger a prompt.
            If bIgnoreValidation = False Then
                ValidateCurrent(bValuesInvalid, bChangesExist, sInvalidFields)
            End If
            If cKeyComponents IsNot Nothing Then bKeyComponentsDirty = cKeyComponents.Dirty
            ' Valid pending changes lead to an offer to save. A No answer lets the move go ahead
            ' without saving.
            If (bChangesExist Or bKeyComponentsDirty) AndAlso bValuesInvalid = False Then
                'Changes exist in the current form record that haven't been saved yet, save them first?
                Dim bSaveResponse As MessageBoxResult

                Dim sBoxText As String = ""
                If bChangesExist AndAlso bKeyComponentsDirty Then
                    sBoxText = "Changes have been made to the highlighted fields and Key Components, would you like to save before you continue?"
                ElseIf bChangesExist Then
                    sBoxText = "Changes have been made to the highlighted fields, would you like to save before you continue?"
                ElseIf bKeyComponentsDirty Then
                    sBoxText = "Changes have been made to Key Components, would you like to save before you continue?"
                End If
                ' The wording chosen above names which of the two kinds of change are pending.
                bSaveResponse = Await ShowMessageBox(sBoxText, "YESNO", "Unsaved Changes Detected")
                If bSaveResponse = MessageBoxResult.Yes Then
                    If Me.myLoader IsNot Nothing Then
                        myLoaderContent.WaitingMessage = "Saving..."
                        myLoader.IsAdornerVisible = True
                    End If

                    ' bRowSaved is read after the call as the save result. A failed save keeps the
                    ' user on this record, and key components are only saved after the row itself
                    ' saved.
                    SaveThisRow(bRowSaved)
                    If bRowSaved = False Then
                        'The row was not saved for some odd reason, cancel the move
                        bMoveAllowed = False
                    Else
                        SaveKeyComponents()
                    End If

                    If Me.myLoader IsNot Nothing Then myLoader.IsAdornerVisible = False

                End If
            ElseIf bValuesInvalid Then

                Dim sBoxText As String = ""
                If bChangesExist Then
                    sBoxText = "There are unsaved changes, some of which contain errors.  Would you like to correct and save before continuing?" & vbNewLine & vbNewLine & _
                                "(Fields containing errors are: " & sInvalidFields
                Else
                    ' Invalid values can't be saved from here. A Yes answer only blocks the move
                    ' so the user can correct them, while No moves on.
                    sBoxText = "Some fields contain errors.  Would you like to correct and save before continuing?" & vbNewLine & vbNewLine & _
                                "(Fields containing errors are: " & sInvalidFields
                End If

                If bNewRow Then sBoxText &= vbNewLine & "This is a new row, if you choose 'No', any information you have entered will be lost."
                Dim bSaveResponse As MessageBoxResult = Await ShowMessageBox(sBoxText, "YESNO", "Invalid Changes Detected")
                ' Staying means setting bMoveAllowed False, which later restores the previous list
                ' selection.
                If bSaveResponse = MessageBoxResult.Yes Then
                    bMoveAllowed = False
                End If

            End If
        Else
            'It's a new row, ask if we want to save it before continuing.

            Dim bResponse As MessageBoxResult = Await ShowMessageBox("New Recipe is not saved, save now?", "YESNO", "Unsaved Changes")
            ' Same save flow as above for a new recipe: a failed save blocks the move, and a
            ' successful one saves key components afterwards.
            If bResponse = MessageBoxResult.Yes Then

                If Me.myLoader IsNot Nothing Then
                    myLoaderContent.WaitingMessage = "Saving..."
                    myLoader.IsAdornerVisible = True
                End If

                Dim bSaved As Boolean = False
                SaveThisRow(bSaved)
                If bSaved = False Then
                    bMoveAllowed = False
                Else
                    SaveKeyComponents()
                End If
                If Me.myLoader IsNot Nothing Then myLoader.IsAdornerVisible = False

            Else

                ' Declining abandons the new row: the form leaves new-row mode and key components
                ' become editable again.
                bNewRow = False
                If cKeyComponents IsNot Nothing Then cKeyComponents.IsEnabled = True
            End If

        End If

#End Region

        ' A blocked move, or the Int32.MinValue sentinel, falls to the Else branch, which puts the
        ' list selection back.
        If bMoveAllowed AndAlso iNewPosition <> Int32.MinValue Then

            ResetStyles()

            iCurrentPosition = iNewPosition
            ' Positions wrap around. With 5 rows, moving to 5 goes to 0 and moving to -1 goes to
            ' 4. The upper bound uses the list's item count, while the lower wrap uses the table's
            ' row count.
            If dtRecipe.Rows.Count > 0 AndAlso recipeList.Items.Count > 0 Then
                If iNewPosition > (recipeList.Items.Count - 1) Then
                    iCurrentPosition = 0
                ElseIf iNewPosition < 0 Then
                    iCurrentPosition = dtRecipe.Rows.Count - 1
                End If
                ' The display is 1-based: position 0 of 5 rows shows "1 of 5".
                txtCurrentDataPosition.Text = (iCurrentPosition + 1).ToString & " of " & CStr(dtRecipe.Rows.Count)
                ' Each list item carries its DataRow in Tag, so the row is taken from the list
                ' rather than from the table by index.
                drCurrent = DirectCast(recipeList.Items(iCurrentPosition), ListBoxItem).Tag

                ' Fills each bound control from the row. Select Case compares exact types, so
                ' subclasses of TextBox or ComboBox are not filled.
                For Each wpfElement In Me.myColumnResolver
                    Select Case wpfElement.Element.GetType
                        Case GetType(System.Windows.Controls.TextBox)
                            DirectCast(wpfElement.Element, TextBox).Text = drCurrent(wpfElement.Column.ColumnName).ToString
                        Case GetType(ComboBox)
                            Dim cboField As ComboBox = DirectCast(wpfElement.Element, ComboBox)
                            ' Lookup lists are keyed as "TABLE::<source table>::FIELD::<element
                            ' name>". When one exists, the combo's items are rebuilt from its
                            ' states, showing BaseText and holding Value.
                            If dlLookups.LookupListFor("TABLE::" & rcpRecipe.SourceTable & "::FIELD::" & wpfElement.Element.Name) IsNot Nothing Then
                                cboField.Items.Clear()
                                Dim LL As LookupList = dlLookups.LookupListFor("TABLE::" & rcpRecipe.SourceTable & "::FIELD::" & wpfElement.Element.Name)
                                cboField.DisplayMemberPath = "BaseText"
                                cboField.SelectedValuePath = "Value"

                                For Each lkState As LookupState In LL.LookupStates
                                    cboField.Items.Add(lkState)
                                    Dim zValue As String = lkState.Value
                                    ' A DBNull field leaves nothing selected. If several states
                                    ' match, the last matching item added stays selected.
                                    If drCurrent(wpfElement.Column.ColumnName) IsNot DBNull.Value AndAlso _
                                       lkState.Value = drCurrent(wpfElement.Column.ColumnName) Then
                                        cboField.SelectedIndex = cboField.Items.Count() - 1
                                    End If
                                Next
                            ElseIf cboField.Name.Equals("idWorkOrderDefinition", StringComparison.InvariantCultureIgnoreCase) Then
                                'it's the workorderId field, find the list of workorders and fill it
                                cboField.Items.Clear()
                                ' The work order combo is filled from lWorkOrderIds and selects
                                ' the id equal to the row's value. Other combos keep their
                                ' existing items.
                                For Each sWorkOrderId As String In lWorkOrderIds
                                    cboField.Items.Add(sWorkOrderId)
                                    If drCurrent(wpfElement.Column.ColumnName) IsNot DBNull.Value AndAlso
                                        sWorkOrderId.Equals(drCurrent(wpfElement.Column.ColumnName)) Then
                                        cboField.SelectedIndex = cboField.Items.Count() - 1
                                    End If
                                Next
                            End If

                    End Select
                Next

                If cKeyComponents IsNot Nothing Then
                    ' Key components follow the row's value in the recipe's lookup field.
                    cKeyComponents.SetComponentsByModel(drCurrent(rcpRecipe.LookupField).ToString)
                End If

                If snifferTestSelector IsNot Nothing Then
                    ' If setting the test fails, for example because the SnifferTest value does
                    ' not convert to Long, the selector falls back to no test (-1).
                    Try
                        Me.Dispatcher.Invoke(Sub()
                                                 SetSensorTestComboToLastTest()
                                             End Sub)

                    Catch ex As Exception
                        snifferTestSelector.SelectedTestId = -1
                    End Try
                End If


                ' Leaves exactly the current item selected, touching IsSelected only where it
                ' differs.
                For zCount As Integer = 0 To recipeList.Items.Count() - 1

                    If zCount = iCurrentPosition Then
                        If Not recipeList.Items(zCount).IsSelected Then recipeList.Items(zCount).IsSelected = True
                    ElseIf recipeList.Items(zCount).IsSelected Then
                        recipeList.Items(zCount).IsSelected = False
                    End If

                Next

                ' Scrolls only when the selection is a single item.
                If recipeList.SelectedItems.Count = 1 Then
                    recipeList.ScrollIntoView(recipeList.SelectedItems(0))
                End If

            End If

        Else
            Me.recipeList.SelectedIndex = previouseListIndex

        End If

        bFormUpdating = False

        ' Remembered so that a later cancelled move can restore this selection.
        previouseListIndex = recipeList.SelectedIndex
    End Sub

#End Region

#Region " Save "

    ''' <summary>
    ''' Saves either the current row or, during a multi-record edit, all selected rows. Revision
    ''' comments, when the recipe requires them, come first.
    ''' </summary>
    Private Async Sub cmdSave_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles cmdSave.Click
        Dim bSaveOK As Boolean = False
        ' Cleared so an earlier change's comments are not sent with this save.
        sTheseComments = ""
        Try

            If Me.rcpRecipe.RequiresRevisionLogs Then
                If Me.TextEntryArea Is Nothing Then
                    ' The save does not start before the comments are given; closing the window
                    ' without comments cancels it.
                    sTheseComments = New RecipeRevisionNotes().AskComments(sCurrentUser)
                    ' An empty reply cancels before the loading overlay is shown.
                    If sTheseComments = "" Then Exit Sub
                Else
                    ' When the control has a TextEntryArea, the user is only told to enter the
                    ' comments there, and the save then carries on.
                    Await ShowMessageBox("Please enter required Revision Comments for this recipe change. (500 character max)", "OK", "Revision Notes Required", 200, 300, 500)
                End If
            End If

            If myLoader IsNot Nothing Then
                myLoaderContent.WaitingMessage = "Saving..."
                myLoader.IsAdornerVisible = True
            End If

            Dim bSaveCancelled As Boolean = False
            If bMultiUpdateInProgress Then
                Dim bMultiFieldChange As Boolean = False
                Dim sFieldsConflictingMulti As New List(Of String)

                ' Every bound field except the lookup field is checked. A field counts as changed
                ' when its TextBox holds something other than "" or "[NULL]", or its ComboBox
                ' index is not 0. A changed field conflicts when HasEqualValues is False for that
                ' column.
                For Each mCol As WPFColumnResolver In myColumnResolver
                    Dim bFieldIsKeyComponent As Boolean = False
                    Dispatcher.Invoke(Sub()
                                          If mCol.Element.Name = rcpRecipe.LookupField Then bFieldIsKeyComponent = True
                                      End Sub)
                    If bFieldIsKeyComponent Then Continue For

                    Dim sCurrentFieldValue As String = ""

                    Dispatcher.Invoke(Sub()
                                          sCurrentFieldValue = Me.GetFormValueByColumnName(mCol.Column.ColumnName)
                                      End Sub)

                    Dim elementType = mCol.Element.GetType()
                    If elementType Is GetType(TextBox) Then
                        If sCurrentFieldValue <> "" AndAlso sCurrentFieldValue <> "[NULL]" And Not HasEqualValues(mCol.Column.ColumnName) Then
                            bMultiFieldChange = True
                            sFieldsConflictingMulti.Add(mCol.Column.ColumnName)
                        End If
                    ElseIf elementType Is GetType(ComboBox) Then
                        Dim bIsComboUnchanged As Boolean = False
                        Dispatcher.Invoke(Sub()
                                              bIsComboUnchanged = DirectCast(mCol.Element, ComboBox).SelectedIndex = 0
                                          End Sub)

                        If Not bIsComboUnchanged And Not HasEqualValues(mCol.Column.ColumnName) Then
                            bMultiFieldChange = True
                            sFieldsConflictingMulti.Add(mCol.Column.ColumnName)
                        End If
                    End If

                Next

                If bMultiFieldChange Then
                    ' One confirmation covers all conflicting fields. Answering No cancels the
                    ' save, but the overlay is still hidden below.
                    Dim bOverride As MessageBoxResult = Await Me.ShowMessageBox("Not all selected recipes currently have the same values for all changed fields, proceed with changes anyway?", "YESNO", "Disposable data mismatch")
                    If bOverride = MessageBoxResult.No Then
                        bSaveCancelled = True
                    End If
                End If

            End If

            If Not bSaveCancelled Then
                ' The save runs on a background task. For a single row, key components are saved
                ' before the row, unlike the move flow, which saves them only after the row saved.
                Await Task.Run(Sub()
                                   If bMultiUpdateInProgress Then
                                       SaveManyRows(bSaveOK)
                                   Else
                                       SaveKeyComponents()
                                       SaveThisRow(bSaveOK)
                                   End If
                               End Sub)
            End If

            If myLoader IsNot Nothing Then myLoader.IsAdornerVisible = False
        Catch ex As Exception
            ' The overlay is hidden on failure too, and the message and stack trace are shown to
            ' the user.
            If myLoader IsNot Nothing Then myLoader.IsAdornerVisible = False
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
        End Try
    End Sub

#End Region


#End Region

#End Region

    ''' <summary>
    ''' Shows the current recipe's SnifferTest in the selector; an empty value selects no test (-1).
    ''' </summary>
    Private Sub SetSensorTestComboToLastTest()
        snifferTestSelector.SelectedTestId = If(IsDBNull(drCurrent("SnifferTest")), -1, CLng(drCurrent("SnifferTest")))
    End Sub

End Class
