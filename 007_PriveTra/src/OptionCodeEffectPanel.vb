' A panel that edits one option-code effect held in a DataRow with the columns field, adjustment,
' type and andoption. The host loads the choices first, field entries through SetValidFields and
' secondary codes through UpdateOtherOptionCodes. It then assigns EffectRow, which pushes the row
' into the controls through UpdateByRow, LoadType and LoadAdjustments. Picking a field swaps
' between a free-text adjustment box and a lookup combo and trims the type list. SaveToRow writes
' the controls back into the same row, and RemoveEffectEvent hands the panel to the host for
' removal.
Imports AlveZa
Imports AlveZa.[Global]

Public Class OptionCodeEffectPanel
    ''' <summary>
    ''' The row being edited stays Nothing until the host assigns EffectRow. UpdateByRow and
    ''' LoadAdjustments read it without a null check, so it must be set before they run.
    ''' </summary>
    Private drWorkingEffect As DataRow = Nothing
    Private FieldToolTip As New System.Windows.Forms.ToolTip
    Private TypeToolTip As New System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The panel passes itself, so the handler knows which panel to take off the form.
    ''' </summary>
    Public Event RemoveEffectEvent(ByRef toRemove As OptionCodeEffectPanel)

    Public Property EffectRow() As DataRow
        Get
            Return drWorkingEffect
        End Get
        Set(value As DataRow)
            drWorkingEffect = value
            ' Assigning Nothing stores the value but leaves the controls showing the previous row.
            If (drWorkingEffect IsNot Nothing) Then UpdateByRow()
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AdjustmentOptionComboBox.Enabled = False
        AdjustmentOptionComboBox.Visible = False
        AdjustmentTextBox.Enabled = True
        AdjustmentTextBox.Visible = True

    End Sub

    Public Sub UpdateOtherOptionCodes(ValidOptionCodes As List(Of String))
        SecondaryOptionCodeComboBox.Items.Clear()
        ' "None" sits at index 0 and stands for an empty andoption. UpdateByRow selects it for a
        ' blank value, and SaveToRow turns it back into "".
        SecondaryOptionCodeComboBox.Items.Add("None")
        For Each code As String In ValidOptionCodes
            SecondaryOptionCodeComboBox.Items.Add(code)
        Next
        ' This re-applies the row's andoption against the new list, so it needs EffectRow already
        ' assigned.
        UpdateByRow()
    End Sub

    Public Sub SetValidFields(validFields As List(Of OptionCodeDesignerForm.RecipeFieldInfo))
        FieldComboBox.Items.Clear()
        ' Items are RecipeFieldInfo objects shown by Display. The selection is later read back as
        ' the object itself and matched on Source.
        FieldComboBox.DisplayMember = "Display"
        FieldComboBox.ValueMember = "Source"
        For Each info As OptionCodeDesignerForm.RecipeFieldInfo In validFields
            FieldComboBox.Items.Add(info)
        Next
    End Sub

    ''' <summary>
    ''' Runs on every field change, including changes made in code by UpdateByRow. It refreshes the
    ''' tooltip, swaps the adjustment control and reloads the type list.
    ''' </summary>
    Private Sub ComboBoxIndexChange_Tooltip(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldComboBox.SelectedIndexChanged

        If (TypeOf sender Is System.Windows.Forms.ComboBox) Then
            Dim combobox As Windows.Forms.ComboBox = DirectCast(sender, Windows.Forms.ComboBox)

            If FieldToolTip IsNot Nothing Then 'The user could reposition too quickly or worse the mouse could get stuck and it can't redraw fast enough to handle it!

                ' A fresh tooltip replaces the old one rather than having its text updated.
                FieldToolTip.Dispose() : FieldToolTip = Nothing 'Remove the old ToolTip

            End If
            FieldToolTip = New ToolTip() 'Initialize the new tooltip
            FieldToolTip.AutoPopDelay = 0 'Set the parameters of the new tooltip
            FieldToolTip.InitialDelay = 0
            FieldToolTip.ReshowDelay = 0
            FieldToolTip.ShowAlways = True
            Dim Fieldinfo As OptionCodeDesignerForm.RecipeFieldInfo = FieldComboBox.SelectedItem
            FieldToolTip.SetToolTip(FieldComboBox, Fieldinfo.Display) 'Apply the tooltip

            UpdateAdjustmentSelection()
            LoadType()
        End If

    End Sub

    Private Sub UpdateAdjustmentSelection()
        If (FieldComboBox.SelectedItem IsNot Nothing) Then
            Dim selFieldInfo As OptionCodeDesignerForm.RecipeFieldInfo = FieldComboBox.SelectedItem
            ' Lookup fields store a key and show its value, so the combo replaces the text box
            ' here.
            If (selFieldInfo.IsCombo) Then
                AdjustmentOptionComboBox.Enabled = True
                AdjustmentOptionComboBox.Visible = True
                AdjustmentTextBox.Enabled = False
                AdjustmentTextBox.Visible = False
                AdjustmentOptionComboBox.DisplayMember = "Value"
                AdjustmentOptionComboBox.ValueMember = "Key"
                AdjustmentOptionComboBox.Items.Clear()
                For Each kvp As KeyValuePair(Of String, String) In selFieldInfo.Lookups
                    AdjustmentOptionComboBox.Items.Add(kvp)
                Next
            Else
                AdjustmentOptionComboBox.Enabled = False
                AdjustmentOptionComboBox.Visible = False
                AdjustmentTextBox.Enabled = True
                AdjustmentTextBox.Visible = True
            End If
            ' The adjustment is reloaded because the control that holds it may just have changed.
            LoadAdjustments()
        End If
    End Sub

    Private Sub UpdateByRow()

        'Populate our field dropdown
        For i As Integer = 0 To FieldComboBox.Items.Count - 1
            If (TypeOf (FieldComboBox.Items.Item(i)) Is OptionCodeDesignerForm.RecipeFieldInfo) Then
                Dim info As OptionCodeDesignerForm.RecipeFieldInfo = FieldComboBox.Items.Item(i)
                ' A DBNull field leaves no selection. Setting SelectedIndex fires
                ' SelectedIndexChanged, so the adjustment control and type list are rebuilt before
                ' the rest of this method runs.
                If (Not IsDBNull(EffectRow.Item("field"))) AndAlso (info.Source = EffectRow.Item("field")) Then
                    FieldComboBox.SelectedIndex = i
                    Exit For
                End If
            End If
        Next

        'Populate our Secondary Option Code
        If (SecondaryOptionCodeComboBox.Items.Count > 0) Then
            If IsDBNull(EffectRow.Item("andoption")) OrElse EffectRow.Item("andoption") = "" Then
                SecondaryOptionCodeComboBox.SelectedIndex = 0
            Else
                ' A code missing from the list gives -1, so the raw text is kept instead. For
                ' example, andoption "X9" shows as text "X9", and SaveToRow writes "X9" back
                ' because it reads Text.
                SecondaryOptionCodeComboBox.SelectedIndex = SecondaryOptionCodeComboBox.Items.IndexOf(EffectRow.Item("andoption"))
                If (SecondaryOptionCodeComboBox.SelectedIndex = -1) Then
                    SecondaryOptionCodeComboBox.Text = CType(EffectRow.Item("andoption"), String)
                End If
            End If
        End If

        LoadType()
        LoadAdjustments()

    End Sub

    ''' <summary>
    ''' In combo mode the row's adjustment is matched against each lookup Key, and the first lookup
    ''' is used when nothing matches. In text mode the stored adjustment shows only while the
    ''' selected field is the row's own field. For example, switching from the saved field to
    ''' another one shows "0".
    ''' </summary>
    Private Sub LoadAdjustments()
        If AdjustmentOptionComboBox.Enabled Then
            For i As Integer = 0 To AdjustmentOptionComboBox.Items.Count - 1
                If (TypeOf (AdjustmentOptionComboBox.Items.Item(i)) Is KeyValuePair(Of String, String)) Then
                    Dim info As KeyValuePair(Of String, String) = AdjustmentOptionComboBox.Items.Item(i)
                    If (Not IsDBNull(EffectRow.Item("adjustment"))) AndAlso (info.Key = EffectRow.Item("adjustment")) Then
                        AdjustmentOptionComboBox.SelectedIndex = i
                        Exit For
                    End If
                End If
            Next
            If AdjustmentOptionComboBox.SelectedIndex = -1 AndAlso AdjustmentOptionComboBox.Items.Count > 0 Then
                AdjustmentOptionComboBox.SelectedIndex = 0
            End If
        Else
            If FieldComboBox.SelectedItem IsNot Nothing Then
                Dim selFieldInfo As OptionCodeDesignerForm.RecipeFieldInfo = FieldComboBox.SelectedItem
                If (Not IsDBNull(EffectRow.Item("field"))) AndAlso (selFieldInfo.Source = EffectRow.Item("field")) Then
                    If IsDBNull(EffectRow.Item("adjustment")) Then
                        AdjustmentTextBox.Text = "0"
                    Else
                        AdjustmentTextBox.Text = EffectRow.Item("adjustment")
                    End If
                Else
                    AdjustmentTextBox.Text = "0"
                End If
            End If
        End If
    End Sub


    Private Sub LoadType()
        Dim dummytype As Global.PriveTra.PriveTra.modOptionCodes.EffectType
        Functions.FillEnumCombo(TypeComboBox, dummytype, Global.PriveTra.PriveTra.modOptionCodes.EffectType.Base)
        'Add a type tooltip
        If (TypeToolTip IsNot Nothing) Then TypeToolTip.Dispose() : TypeToolTip = Nothing
        TypeToolTip = New ToolTip()
        TypeToolTip.AutoPopDelay = 32000
        TypeToolTip.InitialDelay = 0
        TypeToolTip.ReshowDelay = 0
        TypeToolTip.ShowAlways = True
        Dim TypeToolTipString As String = "New Base Value - Makes the Adjustment value the base value we run with, this can be later adjusted by other option codes." & vbCrLf &
                                    "Adjustment - The Adjustment is added to the current value for that field, either the base model, or the value set by a 'New Base Value' Option." & vbCrLf &
                                    "Override - The field is set to the assigned Adjustment value regardless of base model value, or any previous option codes."

        TypeToolTip.SetToolTip(TypeComboBox, TypeToolTipString)

        If EffectRow IsNot Nothing AndAlso Not IsDBNull(EffectRow("type")) Then

            'Select our effect type
            For i As Integer = 0 To TypeComboBox.Items.Count - 1
                ' There is no Exit For, so if several items match, the last one stays selected.
                If DirectCast(TypeComboBox.Items.Item(i), ComboItem).Value = EffectRow("type") Then
                    TypeComboBox.SelectedIndex = i
                End If
            Next
        End If
        'If the field is a combo field we disable resetting the base model value
        If FieldComboBox.SelectedItem IsNot Nothing AndAlso DirectCast(FieldComboBox.SelectedItem, OptionCodeDesignerForm.RecipeFieldInfo).IsCombo Then
            Dim ItemToRemove As ComboItem = Nothing
            For Each combo As ComboItem In TypeComboBox.Items
                ' Only the Adjustment entry is taken out, and the other types stay available for
                ' lookup fields.
                If combo.Value = Global.PriveTra.PriveTra.modOptionCodes.EffectType.Adjustment Then
                    ItemToRemove = combo
                End If
            Next
            If ItemToRemove IsNot Nothing Then
                TypeComboBox.Items.Remove(ItemToRemove)
                ' If the removed entry was the selection, the first remaining type is selected
                ' instead.
                If TypeComboBox.SelectedIndex = -1 AndAlso TypeComboBox.Items.Count > 0 Then
                    TypeComboBox.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    Private Sub RemoveEffectButton_Click(sender As Object, e As EventArgs) Handles RemoveEffectButton.Click
        RaiseEvent RemoveEffectEvent(Me)
    End Sub

    ''' <summary>
    ''' Nothing is written unless both a row and a field are selected.
    ''' </summary>
    Public Sub SaveToRow()
        If EffectRow IsNot Nothing Then
            Dim selFieldInfo As OptionCodeDesignerForm.RecipeFieldInfo = FieldComboBox.SelectedItem
            If selFieldInfo IsNot Nothing Then
                EffectRow.SetField(Of String)("field", selFieldInfo.Source)

                If selFieldInfo.IsCombo Then
                    ' With no lookup selected, the row's adjustment keeps its previous value.
                    If (TypeOf (AdjustmentOptionComboBox.SelectedItem) Is KeyValuePair(Of String, String)) Then
                        Dim info As KeyValuePair(Of String, String) = AdjustmentOptionComboBox.SelectedItem
                        EffectRow.SetField(Of String)("adjustment", info.Key)
                    End If
                Else
                    ' The text is stored as typed, without a numeric check.
                    EffectRow.SetField(Of String)("adjustment", AdjustmentTextBox.Text)
                End If

                Dim selType As ComboItem = TypeComboBox.SelectedItem
                ' The selected ComboItem's Value is stored as the integer type code.
                EffectRow.SetField(Of Integer)("type", selType.Value)

                ' The check trims and ignores case, so " none " also clears andoption. Any other
                ' text is stored untrimmed.
                If SecondaryOptionCodeComboBox.Text.Trim.ToUpper = "None".ToUpper Then
                    EffectRow.SetField(Of String)("andoption", "")
                Else
                    EffectRow.SetField(Of String)("andoption", SecondaryOptionCodeComboBox.Text)
                End If
            End If
        End If
    End Sub

End Class
