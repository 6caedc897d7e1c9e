' Edits one recipe field in a panel, using either a lookup combo box or a free-text box depending
' on IsCombo. The constructor fills the labels, sets up the chosen control, and then assigns the
' initial value through FieldValue. After that, each edit goes to ValueChanged, which colours the
' control: orange when it differs from the initial value, red when it is blank or a non-numeric
' value for a non-string type, and plain when it matches. The FieldValue getter reads the key or
' text back from the live control.
Imports MeldeNor
Imports BeltadorData
Imports CalveVel
Imports PriveTra.OptionCodeDesignerForm
Imports TormeMex

Public Class RunThisModel_FieldPanel

#Region "CONSTRUCTOR"

    Public Sub New(SetupFieldInfo As RecipeFieldInfo, InitialValue As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.oWorkingRecipeFieldInfo = SetupFieldInfo
        Me.oInitialValue = InitialValue

        UpdateFieldName()
        ' This must run before FieldValue is assigned, because UpdateFieldValue picks combo or
        ' text box by the Enabled state set here.
        LoadFieldSelection()

        Me.FieldValue = oInitialValue

    End Sub

#End Region


#Region "PROPERTIES"

    Private oFieldValue As String = Nothing
    ''' <summary>
    ''' The getter reads the control rather than oFieldValue, so it returns whatever the user has
    ''' since changed. The setter pushes the stored value into the visible control.
    ''' </summary>
    Public Property FieldValue As String
        Get
            Return GetFieldValue()
        End Get
        Set(value As String)
            oFieldValue = value
            UpdateFieldValue()
        End Set
    End Property

    Private oInitialValue As String = Nothing

    Private sRecipeName As String = ""
    Public Property RecipeName As String
        Get
            Return sRecipeName
        End Get
        Set(value As String)
            sRecipeName = value
            UpdateFieldName()
        End Set
    End Property

    Private oWorkingRecipeFieldInfo As RecipeFieldInfo = Nothing
    Public ReadOnly Property FieldInfo() As RecipeFieldInfo
        Get
            Return oWorkingRecipeFieldInfo
        End Get
    End Property

#End Region


#Region "METHODS"

    Private Sub UpdateFieldName()
        If oWorkingRecipeFieldInfo Is Nothing = False Then
            If Me.InvokeRequired Then
                ' Off the UI thread this re-queues itself asynchronously, so the labels change
                ' after the call returns.
                Me.BeginInvoke(Sub() UpdateFieldName())
            Else
                FieldLabel.Text = oWorkingRecipeFieldInfo.Display
                RecipeNameLabel.Text = "Recipe: " & sRecipeName
            End If
        End If
    End Sub

    Private Sub LoadFieldSelection()

        If oWorkingRecipeFieldInfo.IsCombo = True Then

            ValueComboBox.Enabled = True
            ValueComboBox.Visible = True
            ValueTextBox.Enabled = False
            ValueTextBox.Visible = False

            ' Items are KeyValuePair(Of String, String): Value is shown, and Key is what
            ' FieldValue reads and writes.
            ValueComboBox.DisplayMember = "Value"
            ValueComboBox.ValueMember = "Key"

            For Each oItem In oWorkingRecipeFieldInfo.Lookups
                ValueComboBox.Items.Add(oItem)
            Next

        Else

            ValueComboBox.Enabled = False
            ValueComboBox.Visible = False
            ValueTextBox.Enabled = True
            ValueTextBox.Visible = True

        End If

    End Sub

    Private Sub UpdateFieldValue()

        If ValueComboBox.Enabled Then

            ' Selects the first item whose Key equals the value. For example, "2" against
            ' ("1","Low"),("2","High") selects index 1.
            For i As Integer = 0 To ValueComboBox.Items.Count - 1
                If TypeOf ValueComboBox.Items(i) Is KeyValuePair(Of String, String) Then
                    Dim oItem As KeyValuePair(Of String, String) = ValueComboBox.Items(i)
                    If oItem.Key = oFieldValue Then
                        ValueComboBox.SelectedIndex = i
                        Exit For
                    End If
                End If
            Next

            ' This fallback applies only when nothing is selected yet. An earlier selection stays
            ' if a new value matches no key.
            If ValueComboBox.SelectedIndex = -1 AndAlso ValueComboBox.Items.Count > 0 Then
                ValueComboBox.SelectedIndex = 0
            End If

        Else
            ValueTextBox.Text = oFieldValue
        End If

    End Sub

    Private Function GetFieldValue() As String

        If oWorkingRecipeFieldInfo.IsCombo Then
            If TypeOf ValueComboBox.SelectedItem Is KeyValuePair(Of String, String) Then
                Dim oItem As KeyValuePair(Of String, String) = ValueComboBox.SelectedItem
                Return oItem.Key
            End If

        Else
            ' Red marks input that ValueChanged judged invalid, so such text reads back as an
            ' empty string.
            If ValueTextBox.BackColor = Color.Red Then
                Return String.Empty
            Else
                Return ValueTextBox.Text
            End If
        End If

        ' Reached when the combo has no KeyValuePair selected.
        Return ""

    End Function

    Private Sub ValueChanged(sender As Object, e As EventArgs) Handles ValueTextBox.TextChanged, ValueComboBox.SelectedIndexChanged

        ' The empty Catch swallows any failure and leaves the previous colour in place.
        Try
            If oWorkingRecipeFieldInfo.IsCombo Then

                If DirectCast(ValueComboBox.SelectedItem, KeyValuePair(Of String, String)).Key <> oInitialValue Then
                    ValueComboBox.BackColor = Color.Orange
                Else
                    ValueComboBox.BackColor = Control.DefaultBackColor
                End If

            Else

                ' Blank or whitespace-only text is red whatever the field type.
                If String.IsNullOrWhiteSpace(ValueTextBox.Text) Then
                    ValueTextBox.BackColor = Color.Red
                Else

                    Select Case oWorkingRecipeFieldInfo.Type
                        Case "System.String"
                            ' The comparison uses trimmed text, so " abc " against initial "abc"
                            ' stays white, though FieldValue returns the untrimmed text.
                            If ValueTextBox.Text.Trim() <> oInitialValue Then
                                ValueTextBox.BackColor = Color.Orange
                            Else
                                ValueTextBox.BackColor = Color.White
                            End If

                        ' For non-string types, a Source containing "%%" is always orange with no
                        ' numeric check. Otherwise "12.5" passes IsNumeric and is compared with
                        ' the initial value, while "abc" turns red.
                        Case Else

                            'Special insert codes will not validate
                            If oWorkingRecipeFieldInfo.Source.Contains("%%") Then
                                ValueTextBox.BackColor = Color.Orange

                            Else
                                If Not IsNumeric(ValueTextBox.Text) Then
                                    ValueTextBox.BackColor = Color.Red

                                Else
                                    If ValueTextBox.Text.Trim() <> oInitialValue Then
                                        ValueTextBox.BackColor = Color.Orange
                                    Else
                                        ValueTextBox.BackColor = Color.White
                                    End If

                                End If
                            End If

                    End Select

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the same colouring without an edit event. It passes Nothing because ValueChanged
    ''' ignores sender and e.
    ''' </summary>
    Public Sub ValidateValue()
        ValueChanged(Nothing, Nothing)
    End Sub

#End Region
End Class
