''' <summary>
''' A modal editor for one environment DataRow. A caller passes the row, parallel arrays of type
''' names and display labels, a lookup collection and a location list to DisplayDialog, which stores
''' them in fields and shows the form. The Load handler fills the controls from those fields. It
''' locks the name and type of entries listed in CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS, and it
''' swaps the value text box for a combo when a lookup keyed "ENV::" plus the name exists. Save
''' writes the controls back into the row, checks the value against its data type and optional
''' range, and raises EnvironmentItemAccepted only when every check passes.
''' </summary>
Public Class DetailEnvironmentItem
    Private drEnvironment As DataRow
    Private DataTypes() As String
    Private DataTypesDisplay() As String

    Private Lookups As LookupListCollection
    Private Locations As List(Of String)

    Public Event EnvironmentItemAccepted(ByVal sender As Object, ByVal dr As DataRow)

    Private Class EnvironmentTypeComboItem
        Private sDisplay As String
        Private sValue As String

        Public Sub New(ByVal disp As String, ByVal val As String)
            sDisplay = disp
            sValue = val
        End Sub

        Public Property Value() As String
            Get
                Return sValue
            End Get
            Set(ByVal Value As String)
                sValue = Value
            End Set
        End Property

        Public Property Display() As String
            Get
                Return sDisplay
            End Get
            Set(ByVal Value As String)
                sDisplay = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' The fields must be set before ShowDialog, because the Load handler reads them. The two type
    ''' arrays are read by the same index, so sDataTypesDisplay needs at least as many entries as
    ''' sDataTypes.
    ''' </summary>
    Public Sub DisplayDialog(ByVal dr As DataRow, ByVal sDataTypes As String(), ByVal sDataTypesDisplay As String(), ByVal colLookups As LookupListCollection, ByVal colLocations As List(Of String))
        drEnvironment = dr
        DataTypes = sDataTypes
        DataTypesDisplay = sDataTypesDisplay
        Lookups = colLookups
        Locations = colLocations

        Me.ShowDialog()
    End Sub

    Private Sub DetailEnvironmentItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtName.Text = drEnvironment("Name")
        txtName.ReadOnly = Array.IndexOf(CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS, drEnvironment("Name")) > -1


        txtDisplay.Text = drEnvironment("Display")
        txtValue.Text = drEnvironment("Value").ToString

        For i As Integer = 0 To DataTypes.Length - 1
            cboDataType.Items.Add(New EnvironmentTypeComboItem(DataTypesDisplay(i), DataTypes(i)))

            ' Matching is by resolved Type, not by string. For example, a row type of
            ' "System.Int32" selects the entry whose type name resolves to the same Int32 type.
            If Type.GetType(drEnvironment("DataType")) Is Type.GetType(DataTypes(i)) Then
                cboDataType.SelectedIndex = i
            End If
        Next

        cboDataType.Enabled = (Array.IndexOf(CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS, drEnvironment("Name")) <= -1)


        ' Lookups are keyed "ENV::" plus the item name. When there is no such source, the plain
        ' text box is used.
        If Lookups.LookupSource("ENV::" & drEnvironment("Name")) Is Nothing Then
            cboValue.Visible = False
            txtValue.Text = drEnvironment("Value")
        Else
            txtValue.Visible = False
            For i As Integer = 0 To Lookups("ENV::" & drEnvironment("Name")).LookupStates.Count - 1
                ' In these items Display holds the lookup state's Value text and Value holds its
                ' BaseText. Save writes Display back, so the row stores the lookup value rather
                ' than its base text.
                cboValue.Items.Add(New EnvironmentTypeComboItem(Lookups("ENV::" & drEnvironment("Name")).LookupStates(i).Value.ToString, Lookups("ENV::" & drEnvironment("Name")).LookupStates(i).BaseText))

                If Lookups("ENV::" & drEnvironment("Name")).LookupStates(i).Value.ToString = drEnvironment("Value").ToString Then
                    cboValue.SelectedIndex = i
                End If
            Next
        End If


        For i As Integer = 0 To Locations.Count - 1
            cboLocation.Items.Add(Locations(i))
            ' With no Location column or a null location, the selection is cleared on every pass.
            ' Otherwise the entry equal to the stored location is selected.
            If drEnvironment.Table.Columns.Contains("Location") = False OrElse IsDBNull(drEnvironment("Location")) = True Then
                cboLocation.SelectedIndex = -1
            ElseIf drEnvironment("Location").Equals(Locations(i)) Then
                cboLocation.SelectedIndex = i
            End If
        Next

        ' Both bounds must be present to fill either box. A row with only a minimum shows both
        ' boxes blank.
        If drEnvironment.Table.Columns.Contains("RangeValidationMin") AndAlso IsDBNull(drEnvironment("RangeValidationMin")) = False AndAlso _
           drEnvironment.Table.Columns.Contains("RangeValidationMax") AndAlso IsDBNull(drEnvironment("RangeValidationMax")) = False Then
            RangeMinTB.Text = drEnvironment("RangeValidationMin")
            RangeMaxTB.Text = drEnvironment("RangeValidationMax")
        Else
            RangeMinTB.Text = ""
            RangeMaxTB.Text = ""
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' These fields are written before any validation. When a later check shows a message and
        ' exits, the row keeps these edits and no event is raised.
        drEnvironment("Name") = txtName.Text
        drEnvironment("Display") = txtDisplay.Text
        drEnvironment("DataType") = CType(cboDataType.SelectedItem, EnvironmentTypeComboItem).Value

        If drEnvironment.Table.Columns.Contains("Location") Then
            drEnvironment("Location") = cboLocation.Text
        End If

        If txtValue.Visible = True Then
            drEnvironment("Value") = txtValue.Text
        Else
            drEnvironment("Value") = CType(cboValue.SelectedItem, EnvironmentTypeComboItem).Display
        End If


        Try
            ' The conversion result is discarded; the call only tests the value. For example,
            ' "abc" with type System.Int32 throws and triggers the message.
            Convert.ChangeType(drEnvironment("Value"), Type.GetType(drEnvironment("DataType")))
        Catch ex As Exception
            MsgBox("The value '" & drEnvironment("Value") & "' is not valid for the data type '" & drEnvironment("DataType") & "'", MsgBoxStyle.Critical, "Incorrect Value")
            Exit Sub
        End Try

        If drEnvironment.Table.Columns.Contains("RangeValidationMin") AndAlso _
           drEnvironment.Table.Columns.Contains("RangeValidationMax") Then
            ' The type's converter turns the stored strings into typed values, so the bounds
            ' compare numerically rather than as text. For example, a value of 5 against a minimum
            ' of "10" fails because 5 < 10.
            Dim conv As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(Type.GetType(drEnvironment("DataType")))
            Dim val As Object = conv.ConvertFromString(drEnvironment("Value"))

            If String.IsNullOrEmpty(RangeMinTB.Text) Then
                ' An empty box clears that bound.
                drEnvironment("RangeValidationMin") = Nothing
            Else
                If conv.IsValid(RangeMinTB.Text) Then
                    ' The new minimum is stored before the comparison, so a rejected value still
                    ' leaves it in the row.
                    drEnvironment("RangeValidationMin") = RangeMinTB.Text

                    If val < conv.ConvertFromString(drEnvironment("RangeValidationMin")) Then
                        MsgBox(String.Format("The current value '{0}' is less than the new Minimum '{1}'", drEnvironment("Value"), drEnvironment("RangeValidationMin")), MsgBoxStyle.Critical, "Incorrect Value")
                        Exit Sub
                    End If
                Else
                    MsgBox("The Range Min '" & RangeMinTB.Text & "' is not valid for the data type '" & drEnvironment("DataType") & "'", MsgBoxStyle.Critical, "Incorrect Value")
                    Exit Sub
                End If
            End If


            If String.IsNullOrEmpty(RangeMaxTB.Text) Then
                drEnvironment("RangeValidationMax") = Nothing
            Else
                If conv.IsValid(RangeMaxTB.Text) Then
                    ' As with the minimum, the new maximum is stored before the value is compared
                    ' against it.
                    drEnvironment("RangeValidationMax") = RangeMaxTB.Text

                    If val > conv.ConvertFromString(drEnvironment("RangeValidationMax")) Then
                        MsgBox(String.Format("The current value '{0}' is greater than the new Maximum '{1}'", drEnvironment("Value"), drEnvironment("RangeValidationMax")), MsgBoxStyle.Critical, "Incorrect Value")
                        Exit Sub
                    End If
                Else
                    MsgBox("The value '" & RangeMaxTB.Text & "' is not valid for the data type '" & drEnvironment("DataType") & "'", MsgBoxStyle.Critical, "Incorrect Value")
                    Exit Sub
                End If
            End If
        End If


        ' The event is raised only after every check passes. The form is not closed here, so it
        ' stays open after a successful save.
        RaiseEvent EnvironmentItemAccepted(Me, drEnvironment)
    End Sub

End Class
