' Saves recipe edits from the WPF form to the data engine through HTTP query-string requests, and
' copies single-row saves to sister systems. SaveManyRows validates the form and sends one
' UPDATEMULTIPLEMODELS request that applies the filled-in fields to every model listed in
' recipeList. SaveThisRow checks uniqueness and validates the form, then sends a SetData request
' of _NEW and _OLD value pairs for one row and updates the local DataTable and list box to match.
' When the sister checkbox is ticked, SaveThisRow first calls CheckSisterSystemStatus to refresh
' each sister's WorkingOffline flag, then calls UpdateSingleSisterRow, which reads the matching
' row from each online sister and writes the source values over it. Controls are touched only
' inside Dispatcher.Invoke, and because Invoke waits for its delegate, values captured in those
' lambdas are ready on the following line.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports BeltadorCommunications
Imports MeldeNor
Imports MeldeNor.SnifferTests
Imports MeldeNor.SnifferTests.Recipe
Imports LanvoVo
Imports BeltadorData
Imports AlveZa
Imports AlveZa.FenbeTro
Imports CalveVel
Imports BeltadorGlobal
Imports TorveTro
Imports ValleTro
Imports ValleTro.BeltadorInterface
Imports ValleTro.BeltadorInterface.HoneywellPPA
Imports BeltadorLookup
Imports DorsaTia
Imports MelmeRel
Imports MelmeRel.SAMStrategy
Imports BeltadorScanning
Imports Newtonsoft.Json.Linq
Imports System.Linq
Imports System.Globalization
Imports WelriVio.WPF_BeltadorRecipeControl
Imports System.Windows.Interop
Imports System.ComponentModel
Imports System.Windows.Ink
Partial Public Class WPF_BeltadorRecipeControl
    Inherits UserControl

    ''' <summary>
    ''' Sends one request that writes the filled-in form fields to all models in recipeList.
    ''' bSuccess is False after a validation error and otherwise comes from the engine's
    ''' ResponseStatus. No Try block surrounds the request, so a connection or parsing exception
    ''' reaches the caller.
    ''' </summary>
    Private Sub SaveManyRows(ByRef bSuccess As Boolean)

        Dim bValueError As Boolean = False
        Dim AllColumnValueErrors As String = ""
        Dim bHasSisterSystem As Boolean = False
        '** Need to validate the form first
        Dispatcher.Invoke(Sub()
                              ' Raised on the UI thread before ValidateAny runs; nothing in this
                              ' method clears it again.
                              bBypassValidationInBuildX = True
                          End Sub)

        ' ValidateAny fills bValueError and the list of failing columns through its ByRef
        ' arguments, and a single error blocks the save for every model.
        ValidateAny(bValueError, AllColumnValueErrors)

        If bValueError Then
            bSuccess = False
            ShowMessageBox("The highlighted fields:" & vbCrLf & vbCrLf & AllColumnValueErrors & vbCrLf & vbCrLf & "contain value errors.  Cannot save recipe data.",
                           "OK",
                           "Invalid Data",
                           vbOKOnly, 0, 0)
            Exit Sub
        End If

        'Scene is set.  Now go get the egg

        'Build the URL
        Dim sSelectedCSV As String = ""
        Dim sFieldsAndValues As String = ""
        Dim lModelsSelected As New List(Of String)

        ' Joins the list box captions into the MODELLIST value, with a comma after every item but
        ' the last: items A1 and B2 give A1,B2. The captions are not URL-escaped.
        For counter = 0 To recipeList.Items.Count - 1
            Dispatcher.Invoke(Sub()
                                  Dim lbi As ListBoxItem = recipeList.Items(counter)
                                  sSelectedCSV &= CStr(lbi.Content)
                              End Sub)
            If counter <> recipeList.Items.Count - 1 Then sSelectedCSV &= ","
        Next

        ' Only TextBox and ComboBox editors add fields, and elements of any other type are passed
        ' over. Each pair ends with &, so the MODELLIST pair can be appended directly after the
        ' last one.
        For Each res As WPFColumnResolver In myColumnResolver
            Dim bIsIdentityColumn As Boolean = False
            Dispatcher.Invoke(Sub()

                                  'if this is the indentiy column then we are in trouble
                                  If Not String.IsNullOrEmpty(dsTable.IdentityColumn) AndAlso res.Column.ColumnName = dsTable.IdentityColumn Then
                                      bIsIdentityColumn = True
                                  End If


                              End Sub)
            ' The identity column is never put into the field list.
            If bIsIdentityColumn Then Continue For

            Dim sValue As String = ""

            Dim elementType As Type

            Dispatcher.Invoke(Sub()

                                  elementType = res.Element.GetType

                              End Sub)

            ' The element belongs to the UI thread, so its type is read inside Invoke and compared
            ' here.
            If elementType = GetType(TextBox) Then
                Dispatcher.Invoke(Sub()

                                      sValue = GetFormValueByColumnName(res.Column.ColumnName)

                                  End Sub)
                ' An empty text box, or one holding [NULL], is left out, so that column stays
                ' untouched on every model. A value of 10 in column Speed adds Speed=10&.
                If sValue <> "" AndAlso sValue <> "[NULL]" Then sFieldsAndValues &= res.Column.ColumnName & "=" & Uri.EscapeDataString(sValue) & "&"
            ElseIf elementType = GetType(ComboBox) Then

                Dim bHasControlError As Boolean = False

                Dispatcher.Invoke(Sub()

                                      ' A combo whose attached Description is True is left out.
                                      ' Any other combo is sent, even when its value is empty.
                                      bHasControlError = CBool(res.Element.GetValue(DescriptionProperty))

                                      sValue = GetFormValueByColumnName(res.Column.ColumnName)

                                  End Sub)
                If Not bHasControlError Then sFieldsAndValues &= res.Column.ColumnName & "=" & Uri.EscapeDataString(sValue) & "&"

            End If

        Next

        ' A selected sniffer test is sent as SnifferTest. An id of -1 means nothing is selected,
        ' and no pair is added.
        If snifferTestSelector IsNot Nothing AndAlso snifferTestSelector.SelectedTestId <> -1 Then
            sFieldsAndValues &= "SnifferTest=" & snifferTestSelector.SelectedTestId.ToString & "&"
        End If

        Dim sNow As DateTime = Now

        ' Relative path only, because host and port go to ReadBeltadorEngineXML separately. With
        ' Speed=10 and models A1,B2 the path is
        ' /UPDATEMULTIPLEMODELS?Speed=10&MODELLIST=A1,B2&RECIPENAME= followed by the escaped
        ' recipe name.
        Dim sURL As String = "/UPDATEMULTIPLEMODELS?" & sFieldsAndValues & "MODELLIST=" & sSelectedCSV & "&RECIPENAME=" & Uri.EscapeUriString(rcpRecipe.Name)
        If rcpRecipe.RequiresRevisionLogs Then
            ' One timestamp is taken for the whole batch, and the literal text ++ is passed as the
            ' revision number rather than a number for each model.
            sURL &= RevisionLogParameters(sNow.ToString("yyy-MM-ddTHH:mm:ss.ffffffzzz"), "++")
        End If


        'Send the request to DSE

        Dim dsRsp As New DataSet
        ' CInt throws on a non-numeric port setting.
        dsRsp.ReadBeltadorEngineXML(sDSEHost, CInt(sDSEPort), sURL, 0)

        ' Reads the first row of the first table of the reply, so an empty reply throws here
        ' instead of yielding False.
        bSuccess = CBool(dsRsp.Tables(0).Rows(0).Item("ResponseStatus") = ResponseStatus.Success)    '0=Fail, 1=Success

        If Not bSuccess Then
            Dispatcher.Invoke(Sub()

                                  ShowMessageBox("Failed to update selected recipe fields for " & sSelectedCSV & " models.",
                                                 "OK",
                                                 "Update Failure",
                                                 vbExclamation)

                              End Sub)
            Exit Sub
        Else
            Dispatcher.Invoke(Sub()

                                  ' The count comes from recipeList, and IIf adds an s when there
                                  ' is more than one model.
                                  ShowMessageBox("Updated fields for " & recipeList.Items.Count & " model" & IIf(recipeList.Items.Count > 1, "s", "") & ".",
                                                 "OK",
                                                 "Update Success",
                                                 vbOKOnly, 0, 0)

                              End Sub)
        End If
        '** then do the SISTER system, IF a revision copy will succeed

        If bHasSisterSystem Then
            CheckSisterSystemStatus()
            For counter = 0 To lModelsSelected.Count - 1
                Dim dr As DataRow = Nothing
                If ModelRowDic IsNot Nothing AndAlso ModelRowDic.ContainsKey(lModelsSelected(counter)) Then
                    dr = ModelRowDic(lModelsSelected(counter))
                Else
                    Dim drResult() As DataRow = Nothing
                    drResult = dtRecipe.Select(rcpRecipe.LookupField & "= '" & Replace(lModelsSelected(counter), "'", "''") & "'")
                    If drResult.Count > 0 Then dr = drResult(0)
                End If
                If dr IsNot Nothing Then
                    System.Threading.Tasks.Task.Run(Sub()
                                                        UpdateSingleSisterRow(dr)
                                                    End Sub)
                End If
            Next
        End If
    End Sub



    ''' <summary>
    ''' Saves the form's current row. It inserts when bNewRow is set and updates drCurrent
    ''' otherwise, then on success brings the local DataTable and list box in line with what was
    ''' sent. Every step runs inside one Try, and any exception is shown in a message box instead of
    ''' reaching the caller.
    ''' </summary>
    Private Sub SaveThisRow(ByRef bSuccess As Boolean)

        ' XSD for the engine's single Response element. Loading it before the reply gives
        ' ResponseStatus a typed integer column and fixes the layout of Tables(0).
        Const sResponseSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""BeltaDor_Response"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""Response"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
            "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
            "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
            "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
            "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
            "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
            "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element></xs:schema>"

        ' Taken once, so the revision-log date and the RevDate in a new row's local copy come from
        ' the same instant.
        Dim sNow As String = Now.ToString("yyy-MM-ddTHH:mm:ss.ffffffzzz")

        Try
            ' Without a current row, only an insert can go ahead.
            If drCurrent Is Nothing AndAlso Not bNewRow Then
                Dispatcher.Invoke(Sub()
                                      ShowMessageBox("There is no row to save.",
                                                     "OK",
                                                     "Creat a Recipe First",
                                                     vbOKOnly, 0, 0)
                                  End Sub)


                Exit Sub

            End If

            If bNewRow Then
                ' An insert checks the lookup value typed on the form, while an update passes the
                ' row itself to IsUnique.
                If Not IsUnique(GetFormValueByColumnName(rcpRecipe.LookupField)) Then
                    Dispatcher.Invoke(Sub()

                                          ShowMessageBox("Only one recipe can be assigned to Model '" & GetFormValueByColumnName(rcpRecipe.LookupField) & "'",
                                                         "OK",
                                                         "Duplicate Model Number",
                                                         vbOKOnly, 0, 0)
                                      End Sub)

                    Exit Sub

                End If
            Else
                If Not IsUnique(drCurrent) Then
                    Dispatcher.Invoke(Sub()

                                          ShowMessageBox("Only one recipe can be assigned to Model '" & GetFormValueByColumnName(rcpRecipe.LookupField) & "'",
                                                         "OK",
                                                         "Duplicate Model Number",
                                                         vbOKOnly, 0, 0)

                                      End Sub)

                    Exit Sub

                End If
            End If

            Dim bValueError As Boolean = False
            Dim AllColumnValueErrors As String = ""
            Dim bHasSisterSystem As Boolean = False

            '** Need to validate the form first
            ValidateCurrent(bValueError, bHasSisterSystem, AllColumnValueErrors)

            ' Any failing field stops the save before a request is built, and the message names
            ' the highlighted columns.
            If bValueError Then
                bSuccess = False
                Dispatcher.Invoke(Sub()
                                      ShowMessageBox("The highlighted fields:" & vbCrLf & vbCrLf & AllColumnValueErrors & vbCrLf & vbCrLf & "contain value errors.  Cannot save recipe data.",
                                                     "OK",
                                                     "Invalid Data",
                                                     vbExclamation)


                                  End Sub)
                Exit Sub
            End If

            Dim sReqColumn As String = ""
            Dim sReqNEW As String = ""
            Dim sReqOLD As String = ""
            Dim sReqValue As String = ""


            ' Absolute SetData URL, where Insert carries bNewRow as True or False. Column values
            ' are appended after it as ColumnName_NEW and ColumnName_OLD pairs.
            Dim sUpdateURL As String = "http://" & sDSEHost & ":" & sDSEPort & "/" &
          "SetData?" &
          "Table=" & rcpRecipe.SourceTable & "&" &
          "Insert=" & If(bNewRow, "True", "False")

            SetRevisionFields(drCurrent, sUpdateURL)

            If rcpRecipe.RequiresRevisionLogs Then
                ' A new row logs the save time with revision 1. An update logs the row's stored
                ' RevDate and RevNum unchanged.
                sUpdateURL &= RevisionLogParameters(CStr(If(bNewRow, sNow, drCurrent.Item("RevDate"))), If(bNewRow, "1", drCurrent.Item("RevNum")))

                ' A row created by copying another recipe also carries the source name in
                ' RecipeCopiedFrom, appended without escaping.
                If bNewRow And bRecipeCopied Then
                    sUpdateURL &= "&RecipeCopied=True&RecipeCopiedFrom=" & sRecipeCopiedFrom
                End If

            End If

            ' Detached row from the recipe table that collects an insert's values, so the row can
            ' be added locally once the engine accepts it.
            Dim drUpdateStub As DataRow = dtRecipe.NewRow

            For Each DC As DataColumn In drCurrent.Table.Columns
                ' The identity column is never sent as a new value. An update sends its current
                ' value as ColumnName_OLD only, and an insert leaves it out.
                If Not String.IsNullOrEmpty(dsTable.IdentityColumn) AndAlso DC.ColumnName = dsTable.IdentityColumn Then
                    If Not bNewRow AndAlso drCurrent.Item(dsTable.IdentityColumn) IsNot DBNull.Value Then
                        sReqOLD = CStr(drCurrent.Item(dsTable.IdentityColumn))
                        sReqColumn = DC.ColumnName & "_OLD"
                        sUpdateURL &= "&" & sReqColumn & "=" & sReqOLD
                    End If
                    Continue For
                End If
                ' Form columns send the edited value as _NEW and the stored value as _OLD, with
                ' [NULL] for a database null or for any insert. Stored dates are written through
                ' GetDateString. For example, editing Speed from 10 to 12 adds
                ' &Speed_NEW=12&Speed_OLD=10.
                If FormContainsField(DC.ColumnName) Then
                    sReqNEW = DC.ColumnName & "_NEW"
                    sReqColumn = DC.ColumnName & "_OLD"
                    sReqValue = Uri.EscapeDataString(GetFormValueByColumnName(DC.ColumnName))
                    sReqOLD = If(bNewRow,
                                 "[NULL]",
                                 Uri.EscapeDataString(If(drCurrent.Item(DC.ColumnName) Is DBNull.Value,
                                                        "[NULL]",
                                                        If(drCurrent.Table.Columns(DC.ColumnName).DataType Is GetType(Date),
                                                           GetDateString(CType(drCurrent.Item(DC.ColumnName), Date)),
                                                           drCurrent.Item(DC.ColumnName).ToString))))
                    If DC.ColumnName.ToUpper = "INSERTDATE" Then Console.WriteLine(sReqOLD)
                    ' A Date column sends only its new value, with no _OLD counterpart.
                    If DC.DataType = GetType(Date) Then 'byPass test bug 28723
                        sUpdateURL &= "&" & sReqNEW & "=" & sReqValue
                    Else
                        sUpdateURL &= "&" & sReqNEW & "=" & sReqValue & "&" & sReqColumn & "=" & sReqOLD
                    End If
                    'for new row set update stub
                    If bNewRow AndAlso DC.ColumnName <> dsTable.IdentityColumn Then drUpdateStub.Item(DC.ColumnName) = GetFormValueByColumnName(DC.ColumnName)
                Else
                    ' For columns the form does not show, a new row's local copy gets the current
                    ' user, the save time and revision 1 in the three revision columns.
                    If bNewRow Then
                        If DC.ColumnName = "RevUser" Then
                            drUpdateStub.Item(DC.ColumnName) = sCurrentUser
                        ElseIf DC.ColumnName = "RevDate" Then
                            drUpdateStub.Item(DC.ColumnName) = Date.Parse(sNow)
                        ElseIf DC.ColumnName = "RevNum" Then
                            drUpdateStub.Item(DC.ColumnName) = 1
                        End If
                    End If
                    ' A hidden column with a default in its field definition is still sent: the
                    ' stored value if there is one, otherwise the default. With default 1 and a
                    ' null stored value it sends _NEW=1 and _OLD=[NULL]. Hidden columns without a
                    ' default are not sent at all.
                    Dim fField As Field = dsTable.Fields.Item(DC.ColumnName)
                    If fField IsNot Nothing AndAlso Not String.IsNullOrEmpty(fField.DefaultValue) Then
                        sReqValue = fField.DefaultValue
                        If Not IsDBNull(drCurrent.Item(DC.ColumnName)) Then sReqValue = CStr(drCurrent.Item(DC.ColumnName))
                        drUpdateStub.Item(DC.ColumnName) = sReqValue
                        sReqValue = Uri.EscapeDataString(sReqValue)
                        sReqNEW = DC.ColumnName & "_NEW"
                        sReqColumn = DC.ColumnName & "_OLD"
                        sReqOLD = If(bNewRow,
                                     "[NULL]",
                                     Uri.EscapeDataString(If(drCurrent.Item(DC.ColumnName) Is DBNull.Value,
                                                        "[NULL]",
                                                        drCurrent.Item(DC.ColumnName).ToString)))
                        If DC.DataType = GetType(Date) Then 'byPass test bug 28723
                            sUpdateURL &= "&" & sReqNEW & "=" & sReqValue
                        Else
                            sUpdateURL &= "&" & sReqNEW & "=" & sReqValue & "&" & sReqColumn & "=" & sReqOLD
                        End If
                    End If
                End If

            Next

            Dim dsUpdateResponse As New DataSet
            ' The schema is loaded before the reply, so the status column is typed when it is
            ' compared below.
            dsUpdateResponse.ReadXmlSchema(New IO.StringReader(sResponseSchema))
            dsUpdateResponse.ReadBeltadorEngineXML(sUpdateURL)
            ' Only Success counts; any other status shows the failure message and ends the save.
            bSuccess = CBool(dsUpdateResponse.Tables(0).Rows(0).Item("ResponseStatus") = ResponseStatus.Success)    '0=Fail, 1=Success

            If Not bSuccess Then
                Dispatcher.Invoke(Sub()

                                      ShowMessageBox("Failed to update selected recipe.",
                                                     "OK",
                                                     "Update Failure",
                                                     vbExclamation)

                                  End Sub)
                Exit Sub
            End If

            If bNewRow Then

                ' Adding and accepting the stub leaves it Unchanged in the local table.
                ' RecipeSelectionChanged is then raised by hand, with the new lookup value as the
                ' added item.
                dtRecipe.Rows.Add(drUpdateStub)
                dtRecipe.AcceptChanges()
                Dispatcher.Invoke(Sub()

                                      RecipeSelectionChanged(Me, New SelectionChangedEventArgs(Selector.SelectionChangedEvent, New List(Of Object), New List(Of Object) From {drUpdateStub.Item(rcpRecipe.LookupField)}))

                                  End Sub)
            Else 'Not a new record, however form still has tha table copy data so update it 
                ' Copies the saved form values back into drCurrent. [NULL], or an empty string in
                ' a non-string column, becomes DBNull, and anything else goes through
                ' Convert.ChangeType with the current culture. An empty box therefore stores "" in
                ' a String column but DBNull in an Integer column.
                For Each DC As DataColumn In drCurrent.Table.Columns
                    If FormContainsField(DC.ColumnName) Then
                        Dim sFormValue As String = GetFormValueByColumnName(DC.ColumnName)
                        If sFormValue = "[NULL]" OrElse (sFormValue = "" AndAlso DC.DataType IsNot GetType(String)) Then
                            drCurrent.Item(DC.ColumnName) = DBNull.Value
                        Else
                            drCurrent.Item(DC.ColumnName) = Convert.ChangeType(sFormValue, DC.DataType)
                        End If
                    End If
                Next
                Dispatcher.Invoke(Sub()

                                      For Each lbi As ListBoxItem In recipeList.Items

                                          ' Matched by reference through Tag, so only the list
                                          ' item bound to this DataRow is renamed to its possibly
                                          ' changed lookup value.
                                          If lbi.Tag Is drCurrent Then
                                              lbi.Content = drCurrent.Item(rcpRecipe.LookupField)
                                              Exit For
                                          End If

                                      Next

                                  End Sub)

            End If

            '** then do the SISTER system, IF a revision copy will succeed
            Dim bSISOK As Boolean = False
            Dispatcher.Invoke(Sub()

                                  ' IsChecked is nullable, so an unchecked or indeterminate box
                                  ' leaves bSISOK False.
                                  bSISOK = chkApplySister IsNot Nothing AndAlso chkApplySister.IsChecked = True
                              End Sub)

            If bSISOK Then
                ' Refreshing status first lets UpdateSingleSisterRow skip sisters that do not
                ' answer.
                CheckSisterSystemStatus()
                UpdateSingleSisterRow(drCurrent)
            End If

        Catch ex As Exception
            ' Any failure in the steps above ends up here and is shown over the main window.
            ' bSuccess is not assigned on this path.
            Dispatcher.Invoke(Sub()

                                  MessageBox.Show(Application.Current.MainWindow, ex.Message, "Failure Updating Filter", MessageBoxButton.OK, MessageBoxImage.Error)

                              End Sub)
        End Try

    End Sub

    ''' <summary>
    ''' The revision-log parameters of a save or delete request: the current user, sDate, the
    ''' recipe name and this change's comments escaped, and the revision number as given.
    ''' </summary>
    Private Function RevisionLogParameters(sDate As String, oRevisionNumber As Object) As String
        ' A Nothing user or comment becomes an empty value. oRevisionNumber is appended unescaped,
        ' so a stored RevNum of 3 adds RecipeRevisionNumber=3.
        Return "&RecipeRevisionUser=" & Uri.EscapeDataString(If(sCurrentUser, "")) &
            "&RecipeRevisionDate=" & Uri.EscapeDataString(sDate) &
            "&RecipeRevisionRecipeName=" & Uri.EscapeDataString(rcpRecipe.Name) &
            "&RecipeRevisionNumber=" & oRevisionNumber &
            "&RecipeRevisionComment=" & Uri.EscapeDataString(If(sTheseComments, ""))
    End Function

    ''' <summary>
    ''' Round-trip "o" pattern with the invariant culture, so a date's _OLD text carries fractional
    ''' seconds and does not depend on the machine locale.
    ''' </summary>
    Private Function GetDateString(dt As Date) As String
        Return dt.ToString("o", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Copies drSource to each online sister system. It reads the sister's row with the same lookup
    ''' value, then sends SetData with the source values as _NEW and the sister's values as _OLD,
    ''' inserting when the sister has no such row. Failures are reported per sister in message boxes
    ''' and do not stop the loop.
    ''' </summary>
    Private Sub UpdateSingleSisterRow(drSource As DataRow)

        Const sResponseSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""BeltaDor_Response"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""Response"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
            "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
            "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
            "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
            "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
            "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
            "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element></xs:schema>"

        ' Criteria list holding one equality test on the lookup field, serialized to Base64 for
        ' the query string. It is built once and reused for every sister.
        Dim sCriteria As String = AlveZa.[Global].Functions.SerializeToBase64(New CriterionCollection From {
                                                                     New Criterion(dsTable.Fields(rcpRecipe.LookupField),
                                                                                    Criterion.CompareType.Equal,
                                                                                    drSource.Item(rcpRecipe.LookupField),
                                                                                    Nothing)
                                                                    })

        ' Declared outside the loop and reassigned by each sister's read. It is only used when
        ' that read succeeded.
        Dim dt As DataTable = Nothing

        For Each sis As DataservSystem In colSystems
            ' Sisters marked offline by CheckSisterSystemStatus are skipped without a message.
            If sis.WorkingOffline Then Continue For

            'first read the current sister recipe
            Dim sSISUpdateURL As String = "http://" & sis.HostToRead & ":" & sis.ListenPort & "/" &
            "GetData?" &
            "Table=" & rcpRecipe.SourceTable & "&" &
            "Criteria=" & sCriteria & "&" &
            "SortField=" & rcpRecipe.LookupField & "&SortDirection=ASC"

            Dim dsGetResponse As New DataSet
            dsGetResponse.ReadXmlSchema(New IO.StringReader(sResponseSchema))
            Dim bSuccess As Boolean = True
            Dim sFailure As String = ""
            Try

                ' DataSet.ReadXml accepts a URL and fetches it directly, rather than going through
                ' the engine helper used by the other requests.
                dsGetResponse.ReadXml(sSISUpdateURL)

                If CBool(dsGetResponse.Tables(0).Rows(0).Item("ResponseStatus") = ResponseStatus.Success) Then    '0=Fail, 1=Success

                    Try
                        ' ObjectData holds a compressed Base64 DataSet whose first table holds the
                        ' matching rows; only its first row is used below.
                        dt = CType(AlveZa.[Global].Functions.DeserializeCompressedObjectFromBase64(dsGetResponse.Tables(0).Rows(0).Item("ObjectData")), DataSet).Tables(0)

                    Catch ex As Exception
                        bSuccess = False
                        sFailure = "Failed to load data from Sister System '" & sis.Display & "'" & vbCrLf & ex.Message

                    End Try

                Else
                    bSuccess = False
                    sFailure = "Failed to load data from Sister System '" & sis.Display & "'"
                End If


            Catch ex As Exception
                bSuccess = False
                sFailure = "Failed to load data from Sister System '" & sis.Display & "'"


            End Try

            ' When the sister has no matching row, Insert=True is sent and every _OLD value is
            ' [NULL].
            If bSuccess Then

                'do the update

                sSISUpdateURL = "http://" & sis.HostToRead & ":" & sis.ListenPort & "/" &
                "SetData?" &
                "Table=" & rcpRecipe.SourceTable & "&" &
                "Insert=" & If(dt.Rows.Count = 0, "True", "False")

                Dim sReqNEW As String = ""
                Dim sReqOLD As String = ""
                Dim sReqValue As String = ""
                Dim sReqCompare As String = ""

                For Each dc As DataColumn In drSource.Table.Columns
                    sReqNEW = dc.ColumnName & "_NEW"
                    sReqOLD = dc.ColumnName & "_OLD"

                    ' sReqCompare is the sister's current value, escaped, or [NULL]. It is always
                    ' the _OLD value. For columns not handled below it is also the _NEW value, so
                    ' those columns keep the sister's own data.
                    sReqCompare = If(dt.Rows.Count = 0,
                             "[NULL]",
                            Uri.EscapeDataString(If(dt.Rows(0).Item(dc.ColumnName) Is DBNull.Value,
                                                    "[NULL]",
                                                    dt.Rows(0).Item(dc.ColumnName).ToString)))
                    ' Form columns take the source value, with [NULL] for a database null.
                    If FormContainsField(dc.ColumnName) Then
                        sReqValue = Uri.EscapeDataString(If(drSource.Item(dc.ColumnName) Is DBNull.Value,
                                                    "[NULL]",
                                                    drSource.Item(dc.ColumnName).ToString))
                    ElseIf dc.ColumnName = "RevUser" Then
                        ' RevUser and RevDate are stamped with this user and the current time
                        ' rather than copied from the source row.
                        sReqValue = Uri.EscapeDataString(If(sCurrentUser, ""))
                    ElseIf dc.ColumnName = "RevDate" Then
                        sReqValue = Uri.EscapeDataString(Now.ToString("yyy-MM-ddTHH:mm:ss.ffffffzzz"))
                    ElseIf dc.ColumnName = "RevNum" Then
                        Dim iRevNum As Integer = 0
                        ' Raises the sister's revision number by one, so 4 gives 5. A missing row,
                        ' a null, or a non-numeric value gives 1.
                        sReqValue = Uri.EscapeDataString(If(dt.Rows.Count = 0 OrElse Not Int32.TryParse(sReqCompare, iRevNum), "1", (iRevNum + 1).ToString))
                    Else
                        sReqValue = sReqCompare
                    End If
                    ' As in SaveThisRow, Date columns send only the _NEW value.
                    If dc.DataType = GetType(Date) Then 'byPass test bug 28723
                        sSISUpdateURL &= "&" & sReqNEW & "=" & sReqValue
                    Else
                        sSISUpdateURL &= "&" & sReqNEW & "=" & sReqValue & "&" & sReqOLD & "=" & sReqCompare
                    End If

                Next

                Dim dsSetResponse As New DataSet
                dsSetResponse.ReadXmlSchema(New IO.StringReader(sResponseSchema))

                Try

                    dsSetResponse.ReadXml(sSISUpdateURL)

                    ' A reply other than Success is reported as a partial failure and the loop
                    ' goes on. A thrown exception instead sets bSuccess False and is reported with
                    ' its stack trace.
                    If CBool(dsSetResponse.Tables(0).Rows(0).Item("ResponseStatus") <> ResponseStatus.Success) Then
                        Dispatcher.Invoke(Sub()

                                              MessageBox.Show("Update of data to Sister System '" & sis.Display & "' failed", "Partial Failure Updating Sister", MessageBoxButton.OK, MessageBoxImage.Error)

                                          End Sub)
                    End If


                Catch ex As Exception
                    bSuccess = False
                    sFailure = "Failure updating Sister System '" & sis.Display & "': " & ex.Message & vbCrLf & ex.StackTrace

                End Try

                If Not bSuccess Then
                    Dispatcher.Invoke(Sub()

                                          MessageBox.Show(sFailure, "Failure Updating Sister", MessageBoxButton.OK, MessageBoxImage.Error)

                                      End Sub)
                End If


            Else

                ' Reached when reading the sister's current row failed, so no update is sent to
                ' that sister.
                Dispatcher.Invoke(Sub()

                                      MessageBox.Show(sis.Display & " is not available.  Recipe data is not being updated.", "Sister Unavailable", MessageBoxButton.OK, MessageBoxImage.Error)

                                  End Sub)
            End If


        Next

    End Sub


    ''' <summary>
    ''' Set True on a lookup combo of the layout to leave its field out of a multi-model update.
    ''' </summary>
    Public Shared ReadOnly DescriptionProperty As DependencyProperty = DependencyProperty.RegisterAttached("Description", GetType(Boolean), GetType(WPF_BeltadorRecipeControl), New PropertyMetadata(False))
    ''' <summary>
    ''' Standard attached-property accessors, through which XAML reads and sets Description on an
    ''' element.
    ''' </summary>
    Public Shared Function GetDescription(ByVal element As DependencyObject) As Boolean
        Return CBool(element.GetValue(DescriptionProperty))
    End Function
    Public Shared Sub SetDescription(ByVal element As DependencyObject, ByVal value As Boolean)
        element.SetValue(DescriptionProperty, value)
    End Sub

    ''' <summary>
    ''' Marks each sister system that does not answer a Status request as working offline, so
    ''' UpdateSingleSisterRow skips it, and one that answers as online again.
    ''' </summary>
    Private Sub CheckSisterSystemStatus()
        For Each sis As DataservSystem In colSystems
            Dim dsStatus As New DataSet
            Try
                dsStatus.ReadBeltadorEngineXML(sis.HostToRead, CInt(sis.ListenPort), "GET /Status?Type=RECIPE", 5000)
                ' Any status other than Success marks the sister offline. So does any exception,
                ' including a reply without the expected table or row.
                sis.WorkingOffline = CInt(dsStatus.Tables(0).Rows(0).Item("ResponseStatus")) <> ResponseStatus.Success
            Catch ex As Exception
                sis.WorkingOffline = True
            End Try
        Next
    End Sub

End Class
