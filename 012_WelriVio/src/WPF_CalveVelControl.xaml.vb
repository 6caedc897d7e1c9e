' Shows environment items grouped by location and lets the user edit one item's value and send it
' to an HTTP service. The public SetData takes a response DataSet, or fetches one on a pool
' thread. The private SetData then picks the environment table and the lookup collection out of
' it, and FillListView builds the location list. Picking a location (SelectedLocation) fills
' lstEnvironment, and picking an item chooses a combo or text editor and sets bLookup. The save
' handler validates on a worker thread, and SaveThisEnvironmentItem sends the update and, on
' success, reloads everything through SetData. Control work is marshalled with Dispatcher.Invoke,
' and AdornedLoader's adorner is shown during loads and saves.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports AlveZa

Public Class WPF_CalveVelControl
    ''' <summary>
    ''' Filled by the private SetData from a Response row whose ObjectClass is
    ''' "AlveZa.LookupListCollection". It is queried with "ENV::" plus the item name to decide
    ''' whether an item gets a lookup combo.
    ''' </summary>
    Private dlLookups As AlveZa.LookupListCollection
    ''' <summary>
    ''' Latest response set; the private SetData reads its "Response" table, so this must be
    ''' assigned before that overload runs.
    ''' </summary>
    Private dsAllEnvironmentItems As DataSet = Nothing
    ''' <summary>
    ''' Master environment table; FillListView and SelectedLocation only ever work on copies of it.
    ''' </summary>
    Private dtEnvironment As DataTable
    ''' <summary>
    ''' Endpoint defaults, replaced by non-empty arguments to the public SetData and reused for the
    ''' save URL and the reload.
    ''' </summary>
    Private sDSEHost As String = "localhost"
    Private sDSEPort As String = "19336"

    ''' <summary>
    ''' True when cboValue is the active editor and False when txtValue is; cmdSaveItem_Click reads
    ''' it to know where the new value comes from.
    ''' </summary>
    Private bLookup As Boolean = False

    ''' <summary>
    ''' Pairs a Decimal value with display text; the combos bind through DisplayMemberPath "Display"
    ''' and SelectedValuePath "Value", so SelectedValue yields the Decimal.
    ''' </summary>
    Private Class ComboItem
        Private dValue As Decimal
        Private sDisplay As String

        Public ReadOnly Property Value() As Decimal
            Get
                Return Me.dValue
            End Get
        End Property

        Public ReadOnly Property Display() As String
            Get
                Return sDisplay
            End Get
        End Property

        Public Sub New(ByVal val As Decimal, ByVal disp As String)
            dValue = val
            sDisplay = disp
        End Sub
    End Class

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' Hides both editors until an item is chosen. Empty host or port arguments keep the previous
    ''' values, so the reload from SaveThisEnvironmentItem reuses the same endpoint; passing a
    ''' DataSet skips the network entirely.
    ''' </summary>
    Public Sub SetData(Optional dsAllEnvironmentItems As DataSet = Nothing, Optional sHost As String = "", Optional sPort As String = "")

        txtValue.Visibility = Visibility.Hidden
        cboValue.Visibility = Visibility.Hidden

        If Not sHost = "" Then sDSEHost = sHost
        If Not sPort = "" Then sDSEPort = sPort

        If dsAllEnvironmentItems Is Nothing Then
            AdornedLoader.IsAdornerVisible = True
            ThreadPool.QueueUserWorkItem(
                Sub(o)
                    Try

                    ' The schema is read before the data so the columns get the schema's types
                    ' (ResponseStatus as int, ObjectCompressed as boolean) instead of inferred
                    ' strings.
                    Me.dsAllEnvironmentItems = New DataSet

                    Dim SchemaReader As New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>")
                    Me.dsAllEnvironmentItems.ReadXmlSchema(SchemaReader)

                    Me.dsAllEnvironmentItems.ReadXml("http://" + sDSEHost + ":" + sDSEPort.ToString + "/GETALLENVIRONMENTITEMS")
                    ' A call with no arguments binds to the private parameterless overload, since
                    ' it needs no omitted optional parameters; it runs here on the pool thread.
                    SetData()
                    Catch ex As Exception
                        ' A failed fetch or parse only hides the adorner, and the lists keep
                        ' whatever they showed before.
                        Me.Dispatcher.Invoke(Sub() AdornedLoader.IsAdornerVisible = False)
                    End Try
                End Sub)
        Else
            Me.dsAllEnvironmentItems = dsAllEnvironmentItems
            SetData()
        End If

    End Sub

    ''' <summary>
    ''' Can run on a pool thread or the UI thread, so it touches controls only through
    ''' FillListView's and its own Dispatcher.Invoke. Each Response row's ObjectClass decides which
    ''' field it fills, and other classes are ignored; when two rows share a class, the later row
    ''' wins.
    ''' </summary>
    Private Sub SetData()
        Dim i As Integer
        Dim cRows As Integer

        ' Count - 1 is the last index, so three rows loop i = 0 to 2; an empty table gives -1 and
        ' the body never runs.
        cRows = dsAllEnvironmentItems.Tables("Response").Rows.Count - 1

        For i = 0 To cRows
            Dim drResponse As DataRow

            drResponse = dsAllEnvironmentItems.Tables("Response").Rows(i)

            Select Case drResponse("ObjectClass")
                Case "System.Data.DataTable"
                    'DataTable is our Environment Table
                    dtEnvironment = AlveZa.[Global].Functions.DeserializeFromBase64(drResponse("ObjectData"))

                    ' The Location column is guaranteed here so that FillListView's grouping and
                    ' SelectedLocation's filter can always read it; null locations become
                    ' "Generic".
                    If Not dtEnvironment.Columns.Contains("Location") Then
                        dtEnvironment.Columns.Add(New DataColumn("Location"))
                    End If

                    For Each dr As DataRow In dtEnvironment.Rows
                        If IsDBNull(dr("Location")) Then
                            dr("Location") = "Generic"
                        End If
                    Next
                Case "AlveZa.LookupListCollection"
                    dlLookups = AlveZa.[Global].Functions.DeserializeFromBase64(drResponse("ObjectData"))
            End Select

            drResponse = Nothing
        Next

        FillListView()

        Me.Dispatcher.Invoke(Sub()
                                 AdornedLoader.IsAdornerVisible = False
                             End Sub)
    End Sub

    ''' <summary>
    ''' Runs wholly inside Dispatcher.Invoke because it rebinds lstLocation. It keeps the first row
    ''' per distinct Location, e.g. locations Generic, Lab, Generic keep rows 1 and 2, so the list
    ''' shows one DataRowView per location.
    ''' </summary>
    Private Sub FillListView()
        Me.Dispatcher.Invoke(Sub()

                                 Dim locations As New List(Of String)
                                 ' Duplicate rows are collected and removed after the loop,
                                 ' because removing rows from vDt.Rows while For Each enumerates
                                 ' it would break the enumeration.
                                 Dim trash As New List(Of DataRow)

                                 Dim vDt = dtEnvironment.Copy

                                 For Each Row As DataRow In vDt.Rows
                                     If IsDBNull(Row("Location")) Then
                                         Row("Location") = "Generic"
                                     End If

                                     If Not locations.Contains(Row("Location")) Then
                                         locations.Add(Row("Location"))
                                     Else
                                         trash.Add(Row)
                                     End If

                                 Next

                                 trash.ForEach(Sub(row) vDt.Rows.Remove(row))

                                 ' Int32.MinValue means "no previous selection". The index is read
                                 ' before rebinding, since the rebinding replaces the items.
                                 Dim nIndex As Integer = Int32.MinValue

                                 If lstLocation.Items.Count > 0 AndAlso lstLocation.SelectedItems.Count > 0 Then
                                     nIndex = lstLocation.SelectedIndex
                                 End If

                                 ' The DataContext plus an empty Binding makes ItemsSource the
                                 ' table itself, so the items are DataRowView objects, which
                                 ' SelectedLocation casts to.
                                 lstLocation.DataContext = vDt

                                 lstLocation.SetBinding(ItemsControl.ItemsSourceProperty, New Binding)

                                 ' Restores the previous position by index, so the same slot is
                                 ' reselected after a save reload; with no prior selection, the
                                 ' first location is loaded.
                                 If nIndex <> Int32.MinValue Then
                                     lstLocation.SelectedItem = lstLocation.Items(nIndex)
                                     SelectedLocation(nIndex)
                                     lstLocation.UpdateLayout()
                                     lstLocation.Focus()
                                 ElseIf lstLocation.Items.Count > 0 Then
                                     SelectedLocation(0)
                                 End If
                             End Sub)
    End Sub

    ''' <summary>
    ''' Fills cboValue from the lookup states of "ENV::" plus the item name and selects the state
    ''' whose Value equals the row's Value. If none matches, nothing is selected; the caller has
    ''' already checked that the lookup list exists.
    ''' </summary>
    Private Sub SetComboList(dr As DataRow)
        cboValue.Items.Clear()

        cboValue.DisplayMemberPath = "Display"
        cboValue.SelectedValuePath = "Value"

        For Each lkState As AlveZa.LookupState In dlLookups.LookupListFor("ENV::" & dr("Name")).LookupStates
            cboValue.Items.Add(New ComboItem(lkState.Value, lkState.BaseText))

            If lkState.Value = dr("Value") Then
                ' The item just added is the last one, at Count - 1.
                cboValue.SelectedItem = cboValue.Items.Item(cboValue.Items.Count - 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only a single selection enables saving. The editor is chosen in this order: lookup list,
    ''' then Boolean, then enum, and otherwise the text box.
    ''' </summary>
    Private Sub lstEnvironment_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstEnvironment.SelectionChanged
        If Me.lstEnvironment.SelectedItems.Count = 1 Then
            Dim dr As DataRow = CType(Me.lstEnvironment.SelectedItems.Item(0), DataRowView).Row
            Dim oType As Type

            cmdSaveItem.IsEnabled = True

            If Not dlLookups.LookupListFor("ENV::" & dr("Name")) Is Nothing Then
                bLookup = True

                SetComboList(dr)

                txtValue.Visibility = Visibility.Hidden
                cboValue.Visibility = Visibility.Visible
            Else
                Dim sType As String = dr("DataType").ToString

                ' Type.GetType returns Nothing for a type name it cannot resolve, and such items
                ' fall through to the text box branch.
                oType = Type.GetType(dr("DataType"))

                If oType Is GetType(Boolean) Then
                    'For now, build the combo box with a True/False Option
                    bLookup = True

                    txtValue.Visibility = Visibility.Hidden
                    cboValue.Visibility = Visibility.Visible
                    cboValue.Items.Clear()

                    cboValue.DisplayMemberPath = "Display"
                    cboValue.SelectedValuePath = "Value"

                    ' True is stored as -1 and False as 0. On save, CBool("-1") gives True, which
                    ' becomes the string "True" when assigned to sNewValue.
                    cboValue.Items.Add(New ComboItem(-1, "True"))
                    cboValue.Items.Add(New ComboItem(0, "False"))

                    ' The stored value is converted to Boolean, and True selects index 0 ("True")
                    ' while anything else selects index 1 ("False").
                    cboValue.SelectedIndex = If(dr("Value"), 0, 1)

                    cboValue.Focus()
                ElseIf Not oType Is Nothing AndAlso oType.IsEnum Then
                    ' Each enum value becomes a ComboItem with its description from
                    ' GetEnumDescription, and the entry equal to the row's Value is selected.
                    Dim EnumVals As Array = oType.GetEnumValues
                    bLookup = True

                    txtValue.Visibility = Visibility.Hidden
                    cboValue.Visibility = Visibility.Visible
                    cboValue.Items.Clear()

                    cboValue.DisplayMemberPath = "Display"
                    cboValue.SelectedValuePath = "Value"

                    For i As Integer = 0 To EnumVals.Length - 1
                        Dim ev = EnumVals(i)
                        cboValue.Items.Add(New ComboItem(ev, AlveZa.[Global].Functions.GetEnumDescription(ev)))

                        If dr("Value") = ev Then
                            cboValue.SelectedIndex = i
                        End If
                    Next

                    cboValue.Focus()
                Else
                    bLookup = False

                    txtValue.Visibility = Visibility.Visible
                    cboValue.Visibility = Visibility.Hidden

                    ' The raw stored value is shown, and the caret moves to the end so typing
                    ' appends.
                    txtValue.Text = dr("Value")
                    txtValue.Focus()
                    txtValue.SelectionStart = txtValue.Text.Length
                End If
            End If
        Else
            cmdSaveItem.IsEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' The work runs on a pool thread, and the controls are read through Dispatcher.Invoke. The
    ''' steps are: capture the row, build the URL prefix, compute sNewValue, range-check it, escape
    ''' and append it, then send only if every check passed.
    ''' </summary>
    Private Sub cmdSaveItem_Click(sender As Object, e As RoutedEventArgs) Handles cmdSaveItem.Click
        If Me.lstEnvironment.SelectedItems.Count > 0 Then
            AdornedLoader.IsAdornerVisible = True
            WaitWheel.WaitingMessage = "Saving..."

            ThreadPool.QueueUserWorkItem(
                Sub()

                    Dim dr As DataRow = Nothing
                    Dim bStillGood As Boolean = True

                    Dim sNewValue As String = ""

                    Try
                        Me.Dispatcher.Invoke(Sub()
                                                 dr = CType(Me.lstEnvironment.SelectedItems.Item(0), DataRowView).Row
                                             End Sub)

                        ' For an item named Timeout this yields
                        ' ".../UPDATEENVIRONMENTITEM?ITEMNAME=Timeout&ITEMVALUE=", and the escaped
                        ' value is appended later.
                        Dim sSaveCommand As String = "http://" + sDSEHost + ":" + sDSEPort + "/UPDATEENVIRONMENTITEM?ITEMNAME=" & dr("Name") & "&ITEMVALUE="

                        Me.Dispatcher.Invoke(Sub()
                                                 'Try to convert.  If the conversion fails it is not the correct type.
                                                 If bLookup Then
                                                     If Type.GetType(dr("DataType")) Is GetType(Boolean) Then
                                                         sNewValue = CBool(cboValue.SelectedValue.ToString())
                                                     Else
                                                         sNewValue = cboValue.SelectedValue.ToString
                                                     End If
                                                 Else
                                                     Try
                                                         'Different dataTypes have different ways of converting themselves.
                                                         'This seems to be the most appropriate way to convert data
                                                         'to other dataTypes.  It does not work for Date types or String
                                                         'types.  So we must test for these values independently.
                                                         Dim sType As String

                                                         sType = CType(Me.lstEnvironment.SelectedItems.Item(0), DataRowView).Row("DataType")

                                                         ' The conversion only tests whether the text fits
                                                         ' the type; o is discarded and the text itself is
                                                         ' sent. For example, "12x" for System.Int32 throws,
                                                         ' which sets bStillGood False and shows the message.
                                                         Dim o As Object = Convert.ChangeType(txtValue.Text, Type.GetType(sType))

                                                         sNewValue = txtValue.Text

                                                     Catch ex As Exception
                                                         bStillGood = False

                                                         AdornedLoader.IsAdornerVisible = False
                                                         MsgBox("Cannot assign value '" & txtValue.Text & "' to '" & dr("DataType"), MsgBoxStyle.Exclamation, "Invalid Data")
                                                     End Try
                                                 End If
                                             End Sub)

                        ' The range check runs only when both validation columns exist, both hold
                        ' values, and the type is Int32 or Single; every other type skips it.
                        If dr.Table.Columns.Contains("RangeValidationMin") AndAlso dr.Table.Columns.Contains("RangeValidationMax") Then
                            If Not IsDBNull(dr("RangeValidationMin")) AndAlso Not IsDBNull(dr("RangeValidationMax")) Then

                                Select Case dr("DataType")
                                    Case "System.Int32", "System.Single"
                                        Dim nrc = ComponentModel.TypeDescriptor.GetConverter(Type.GetType(dr("DataType")))
                                        Dim nVal As Object = Nothing

                                        ' IsValid guards the conversions. With Min "1", Max "10"
                                        ' and new value "15", 15 > 10, so the save is refused with
                                        ' "Value '15' does not fall within the range '1 - 10'."
                                        If nrc.IsValid(sNewValue) Then
                                            Dim MinVal = nrc.ConvertFromString(dr("RangeValidationMin"))
                                            Dim MaxVal = nrc.ConvertFromString(dr("RangeValidationMax"))

                                            nVal = nrc.ConvertFromString(sNewValue)

                                            If nVal < MinVal OrElse nVal > MaxVal Then
                                                bStillGood = False
                                                Dispatcher.Invoke(Sub()
                                                                      AdornedLoader.IsAdornerVisible = False
                                                                      MsgBox($"Value '{sNewValue}' does not fall within the range '{MinVal} - {MaxVal}'.")
                                                                  End Sub)

                                            End If
                                        Else
                                            bStillGood = False
                                            Dispatcher.Invoke(Sub()
                                                                  AdornedLoader.IsAdornerVisible = False
                                                                  MsgBox($"Value '{sNewValue}' is not the correct DataType.")
                                                              End Sub)
                                        End If
                                End Select

                            End If
                        End If

                        ' EscapeDataString percent-encodes the value, e.g. "a b&c" becomes
                        ' "a%20b%26c", so spaces or an ampersand cannot split the query string.
                        sSaveCommand = sSaveCommand & Uri.EscapeDataString(sNewValue)

                        ' When a check failed, the adorner was already hidden and a message shown,
                        ' so nothing is sent.
                        If bStillGood Then
                            SaveThisEnvironmentItem(sSaveCommand, dr, sNewValue)
                        End If

                    Catch ex As Exception
                        Me.Dispatcher.Invoke(Sub() AdornedLoader.IsAdornerVisible = False)
                        MsgBox("Could not update value.")
                    Finally
                        ' Hides the adorner on every path, success included.
                        Me.Dispatcher.Invoke(Sub()
                                                 AdornedLoader.IsAdornerVisible = False
                                             End Sub)
                    End Try
                End Sub)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the save worker thread and parses the reply with the same schema as the load. A
    ''' ResponseStatus of 1 in the first row of the first table means success and triggers a full
    ''' refetch; any other status shows that row's ObjectData as the error, and exceptions show a
    ''' generic message.
    ''' </summary>
    Private Sub SaveThisEnvironmentItem(sCommand As String, dr As DataRow, sNewValue As String)
        Dim dsResponse As New DataSet

        Dim SchemaReader As New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>")
        dsResponse.ReadXmlSchema(SchemaReader)

        Try
            dsResponse.ReadBeltadorEngineXML(sCommand)

            If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                Me.Dispatcher.Invoke(Sub()
                                         Dim nSelectedIndex As Integer = lstLocation.SelectedIndex

                                         ' No DataSet is passed, so the items are fetched again;
                                         ' FillListView then reselects the previously selected
                                         ' location by index.
                                         SetData(sHost:=sDSEHost, sPort:=sDSEPort)
                                     End Sub)
            Else
                MsgBox("Failed to Update Environment Item: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Environment Failure")
            End If
        Catch ex As Exception
            MsgBox("Failed to get response from Beltador Engine.  Review log for details.", MsgBoxStyle.Exclamation, "Unexpected Error")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the selected item to its index in lstLocation.Items and loads that location's items.
    ''' </summary>
    Private Sub lstLocation_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstLocation.SelectionChanged
        If lstLocation.SelectedItems.Count > 0 Then
            SelectedLocation(lstLocation.Items.IndexOf(lstLocation.SelectedItems(0)))
        End If
    End Sub

    ''' <summary>
    ''' The index points into lstLocation.Items, which holds the DataRowView rows bound by
    ''' FillListView. The method keeps the rows of a fresh copy of dtEnvironment whose Location
    ''' matches, adds the display columns, and binds the result to lstEnvironment.
    ''' </summary>
    Private Sub SelectedLocation(index As Integer)
        Dim drv As DataRowView = lstLocation.Items(index)
        Dim dr As DataRow = drv.Row

        Dim vDt = dtEnvironment.Copy

        ' ToList materializes the rows to drop before any removal, so vDt.Rows is not changed
        ' while it is being enumerated.
        vDt.Rows.Cast(Of Object).Select(Function(row) CType(row, DataRow)).Where(Function(row) Not row("Location") = dr("Location")).ToList.ForEach(Sub(row) vDt.Rows.Remove(row))

        Try
            ' These columns exist already only if dtEnvironment itself has them, since vDt is a
            ' fresh copy. If the first Add throws, the remaining Adds are skipped as well.
            vDt.Columns.Add(New DataColumn("HumanReadableValue"))
            vDt.Columns.Add(New DataColumn("RangeMin"))
            vDt.Columns.Add(New DataColumn("RangeMax"))
        Catch ex As Exception
            'already have them.
        End Try

        For Each Row As DataRow In vDt.Rows
            ' HumanReadableValue takes the BaseText of the lookup state whose Value matches; if
            ' none matches, it stays null.
            If Not dlLookups.LookupListFor("ENV::" & Row("Name")) Is Nothing Then
                For Each lkState As AlveZa.LookupState In dlLookups.LookupListFor("ENV::" & Row("Name")).LookupStates
                    If lkState.Value = Row("Value") Then
                        Row.SetField("HumanReadableValue", lkState.BaseText)
                    End If
                Next
            Else
                Dim dType As String = Row("DataType").ToString
                Dim oType = Type.GetType(Row("DataType"))

                If oType Is GetType(Boolean) Then
                    ' A Boolean is shown as CBool of the stored value, e.g. a stored "True"
                    ' displays True.
                    Row.SetField("HumanReadableValue", CBool(Row("Value")))
                ElseIf Not oType Is Nothing AndAlso oType.IsEnum Then
                    Dim EnumVals As Array = oType.GetEnumValues

                    For i As Integer = 0 To EnumVals.Length - 1
                        Dim ev = EnumVals(i)
                        If Row("Value") = ev Then
                            Row.SetField("HumanReadableValue", AlveZa.[Global].Functions.GetEnumDescription(ev))
                        End If
                    Next
                Else
                    Row.SetField("HumanReadableValue", Row("Value"))
                End If
            End If

            ' RangeMin and RangeMax are copied from the validation columns, and become an empty
            ' string when null or absent, so every row has a value to display.
            If vDt.Columns.Contains("RangeValidationMin") AndAlso vDt.Columns.Contains("RangeValidationMax") Then
                If Not IsDBNull(Row("RangeValidationMin")) Then
                    Row.SetField("RangeMin", Row("RangeValidationMin"))
                Else
                    Row.SetField("RangeMin", "")
                End If

                If Not IsDBNull(Row("RangeValidationMax")) Then
                    Row.SetField("RangeMax", Row("RangeValidationMax"))
                Else
                    Row.SetField("RangeMax", "")
                End If
            Else
                Row.SetField("RangeMin", "")
                Row.SetField("RangeMax", "")
            End If
        Next

        ' Uses the same DataContext plus empty Binding pattern, so the items are DataRowView
        ' objects, which lstEnvironment_SelectionChanged casts.
        lstEnvironment.DataContext = vDt

        lstEnvironment.SetBinding(ItemsControl.ItemsSourceProperty, New Binding)

    End Sub

    ''' <summary>
    ''' Pressing Enter saves exactly as the button does, and the click handler still performs its
    ''' own selection check.
    ''' </summary>
    Private Sub txtValue_KeyDown(sender As Object, e As KeyEventArgs) Handles txtValue.KeyDown
        If e.Key = Key.Enter Then
            cmdSaveItem_Click(Me, New RoutedEventArgs)
        End If
    End Sub

End Class
