' Keeps a recipe row's revision columns current and links each data column to the WPF control that
' shows it. SetRevisionFields changes the DataRow in place and appends name=value pairs to the
' caller's request string. The other methods walk myColumnResolver, a list of WPFColumnResolver
' entries, to clear, default, colour, read or range-check controls. The by-name methods stop at
' the first entry whose column name matches. Colouring and reading run through Dispatcher.Invoke,
' and ResetStyles and ResetStyleByColumnName restore the brushes each entry captured when it was
' built.
Imports MeldeNor
Imports AlveZa
Imports AlveZa.FenbeTro
Imports AlveZa.MeldeNor
Imports LanvoVo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Xaml
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives
Imports MeldeNor.SnifferTests.Recipe
Imports AlveZa.CalveVel
Imports System.Environment.SpecialFolder
Imports System.Collections.ObjectModel.ObservableCollection(Of System.String)
Imports AlveZa.BeltadorCommunications
Imports System.Web

Partial Public Class WPF_BeltadorRecipeControl
    Inherits UserControl

#Region "Private Fields"



#End Region

#Region "Recipe Revision Tracking"

    ''' <summary>
    ''' Works through RevNum, RevDate and RevUser, each only if the row's table has that column. For
    ''' each one it sets the new value (and writes it into the row when the row is not new) and
    ''' appends "&amp;&lt;Col&gt;_NEW=value" plus usually "&amp;&lt;Col&gt;_OLD=value" to sRequest.
    ''' sRequest is ByRef, so pairs pile up on whatever the caller has already built. Calling it
    ''' twice on one existing row increments RevNum twice.
    ''' </summary>
    Private Sub SetRevisionFields(ByVal dr As DataRow, ByRef sRequest As String)

        Dim sNewFieldName As String = ""
        Dim sPrevFieldName As String = ""

        Dim sNewValue As String = ""
        Dim sPrevValue As String = ""

        If dr.Table.Columns.Contains("RevNum") Then

            sNewFieldName = "RevNum_NEW"
            sPrevFieldName = "RevNum_OLD"

            ' For a new row the row itself is not touched; only the request gets revision 1 with
            ' "[NULL]" as the previous value.
            If bNewRow Then
                sNewValue = "1"
                sPrevValue = "[NULL]"
            Else

                ' An existing row with no revision yet starts at 1 instead of incrementing a null.
                If dr.Item("RevNum") Is DBNull.Value Then

                    dr.Item("RevNum") = 1
                    sNewValue = "1"
                    sPrevValue = "[NULL]"

                Else

                    ' Example: a stored RevNum of 4 becomes 5 in the row, so NEW is "5" and OLD is
                    ' 4 recomputed as 5 - 1.
                    dr.Item("RevNum") = dr.Item("RevNum") + 1
                    sNewValue = dr.Item("RevNum")
                    sPrevValue = dr.Item("RevNum") - 1

                End If
            End If

            ' The same rule is used for all three columns: when the column's data type is DateTime
            ' only the _NEW pair is appended, otherwise both _NEW and _OLD are sent.
            If dr.Table.Columns("RevNum").DataType = Type.GetType("System.DateTime") Then

                sRequest &= "" &
                                     "&" & sNewFieldName & "=" & sNewValue

            Else

                sRequest &= "" &
                                     "&" & sNewFieldName & "=" & sNewValue &
                                     "&" & sPrevFieldName & "=" & sPrevValue

            End If

        End If

        If dr.Table.Columns.Contains("RevDate") Then

            sNewFieldName = "RevDate_NEW"
            sPrevFieldName = "RevDate_OLD"

            ' A new row's timestamp is formatted with microseconds and a UTC offset, then
            ' percent-escaped, because the offset's "+" and ":" would otherwise change meaning
            ' inside a query string.
            If bNewRow Then

                sPrevValue = ("[NULL]")
                sNewValue = Uri.EscapeDataString(Now.ToString("yyy-MM-ddTHH:mm:ss.ffffffzzz"))

            Else

                ' The old date is captured as text before the row is overwritten with the current
                ' time; a null becomes the "[NULL]" marker.
                sPrevValue = If(dr.Item("RevDate") Is DBNull.Value, "[NULL]", dr.Item("RevDate").ToString)
                dr.Item("RevDate") = (Now)

                sNewValue = dr.Item("RevDate").ToString
            End If

            If dr.Table.Columns("RevDate").DataType = Type.GetType("System.DateTime") Then

                sRequest &= "" &
                                     "&" & sNewFieldName & "=" & sNewValue

            Else

                sRequest &= "" &
                                     "&" & sNewFieldName & "=" & sNewValue &
                                     "&" & sPrevFieldName & "=" & sPrevValue

            End If

        End If

        If dr.Table.Columns.Contains("RevUser") Then

            sNewFieldName = "RevUser_NEW"
            sPrevFieldName = "RevUser_OLD"

            ' The current user name comes from sCurrentUser; for an existing row it is also
            ' written back into the row after the previous value is read.
            If bNewRow Then

                sNewValue = sCurrentUser
                sPrevValue = "[NULL]"

            Else

                sPrevValue = If(dr.Item("RevUser") Is DBNull.Value, "[NULL]", dr.Item("RevUser"))
                dr.Item("RevUser") = sCurrentUser
                sNewValue = dr.Item("RevUser")

            End If

            If dr.Table.Columns("RevUser").DataType = Type.GetType("System.DateTime") Then

                sRequest &= "" &
                                     "&" & sNewFieldName & "=" & sNewValue

            Else

                sRequest &= "" &
                                     "&" & sNewFieldName & "=" & sNewValue &
                                     "&" & sPrevFieldName & "=" & sPrevValue

            End If


        End If

    End Sub

    ''' <summary>
    ''' A plain holder for one field's name with its old and new values as strings; the constructor
    ''' fills all three properties.
    ''' </summary>
    Private Class RecipeRevisionFieldHolder

        Public Sub New(ByVal name As String, ByVal old As String, ByVal [new] As String)
            SFieldName1 = name
            SOldValue1 = old
            SNewValue1 = [new]
        End Sub

        Public Property SFieldName1() As String
            Get
                Return m_sFieldName
            End Get
            Set(ByVal value As String)
                m_sFieldName = value
            End Set
        End Property
        Private m_sFieldName As String


        Public Property SOldValue1() As String
            Get
                Return m_sOldValue
            End Get
            Set(ByVal value As String)
                m_sOldValue = value
            End Set
        End Property
        Private m_sOldValue As String


        Public Property SNewValue1() As String
            Get
                Return m_sNewValue
            End Get
            Set(ByVal value As String)
                m_sNewValue = value
            End Set
        End Property
        Private m_sNewValue As String
    End Class

#End Region

#Region "Private Module Level"

    ''' <summary>
    ''' This class is used to correlate a column from the data source to its representation on the form 
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WPFColumnResolver

        ''' <summary>
        ''' The brushes given here are the control's normal look, which ResetStyles and
        ''' ResetStyleByColumnName put back after the dirty or error colours.
        ''' </summary>
        Public Sub New(ByVal col As DataColumn, ByVal c As Control, ByVal fore As Brush, ByVal back As Brush)
            Me.Column = col
            Me.Element = c
            Me.Forecolor = fore
            Me.Backcolor = back
        End Sub

        Public Property Backcolor() As Brush
            Get
                Return m_Backcolor
            End Get
            Set(ByVal value As Brush)
                m_Backcolor = value
            End Set
        End Property
        Private m_Backcolor As Brush

        Public Property Forecolor() As Brush
            Get
                Return m_Forecolor
            End Get
            Set(ByVal value As Brush)
                m_Forecolor = value
            End Set
        End Property
        Private m_Forecolor As Brush

        Public Property Column() As DataColumn
            Get
                Return m_Column
            End Get
            Set(ByVal value As DataColumn)
                m_Column = value
            End Set
        End Property
        Private m_Column As DataColumn

        Public Property Element() As Control
            Get
                Return m_Element
            End Get
            Set(ByVal value As Control)
                m_Element = value
            End Set
        End Property
        Private m_Element As Control

        ''' <summary>
        ''' True when the field's control is shown and enabled on the layout, so an empty value in it is
        ''' an error; a hidden or disabled control needs no data.
        ''' </summary>
        Public Function CheckDataRequirement() As Boolean
            Return Element.IsEnabled AndAlso Element.Visibility = Visibility.Visible
        End Function

    End Class

#Region "Utility Routines"

    ''' <summary>
    ''' Clears all items on the form 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearAllValues()

        ' clear all information on form and reset combo boxes to have no selection
        For Each mCol As WPFColumnResolver In myColumnResolver
            ' The test compares exact runtime types, so a control derived from TextBox or ComboBox
            ' is left unchanged.
            Dim mType As Type = mCol.Element.GetType

            If mType Is GetType(TextBox) Then

                Dim c As TextBox
                c = mCol.Element
                c.Text = ""

            ElseIf mType Is GetType(ComboBox) Then

                Dim c As ComboBox
                c = mCol.Element
                c.SelectedIndex = -1

                ' if we have no records in the table then it is a new table and we want to set the form fields to the defaults

                If (Me.dtRecipe.Rows.Count = 0) Then
                    ' Lookup lists are keyed "TABLE::<source table>::FIELD::<control name>", so
                    ' the control must be named after its field for its list to be found.
                    If Not dlLookups.LookupListFor("TABLE::" & rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name) Is Nothing Then
                        c.Items.Clear()
                        Dim LL As LookupList = dlLookups.LookupListFor("TABLE::" & rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name)
                        c.DisplayMemberPath = "BaseText"          ' this is what we are displaying
                        c.SelectedValuePath = "Value"

                        ' Each LookupState is added and shown by BaseText. When its Value equals
                        ' the current row's value, the combo selects it; if several match, the
                        ' last one wins.
                        For Each LS As LookupState In LL.LookupStates
                            c.Items.Add(LS)
                            If drCurrent.Item(mCol.Column.ColumnName) IsNot DBNull.Value Then
                                If LS.Value = drCurrent.Item(mCol.Column.ColumnName) Then
                                    c.SelectedIndex = c.Items.Count - 1
                                End If
                            End If
                        Next
                    ElseIf c.Name.Equals("idWorkOrderDefinition", StringComparison.InvariantCultureIgnoreCase) Then

                        c.Items.Clear()
                        ' Work order combos with no lookup list are filled from lWorkOrderIds
                        ' instead, and the current row's value is reselected the same way.
                        For Each mWorkOrderId In lWorkOrderIds
                            c.Items.Add(mWorkOrderId)
                            If drCurrent.Item(mCol.Column.ColumnName) IsNot DBNull.Value Then
                                If mWorkOrderId.Equals(drCurrent.Item(mCol.Column.ColumnName)) Then
                                    c.SelectedIndex = c.Items.Count - 1
                                End If
                            End If
                        Next

                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets all fields to their default values based on the recipe definition. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateDefaultValues()
        ' Runs only for columns with a Field definition whose DefaultValue is not empty. Text
        ' boxes are overwritten with the default. Combo boxes are refilled and pick the default
        ' only when the current row holds no value.
        For Each mCol As WPFColumnResolver In myColumnResolver
            Dim dField As Field
            dField = dsTable.Fields(mCol.Column.ColumnName)
            If Not dField Is Nothing Then
                If Not String.IsNullOrEmpty(dField.DefaultValue) Then
                    Dim mType As Type = mCol.Element.GetType

                    If mType Is GetType(TextBox) Then
                        Dim c As TextBox
                        c = mCol.Element
                        c.Text = dField.DefaultValue

                    ElseIf mType Is GetType(ComboBox) Then
                        Dim c As ComboBox
                        c = mCol.Element

                        ' Refilling clears the items first, so calling this again does not
                        ' duplicate entries.
                        If Not dlLookups.LookupListFor("TABLE::" & rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name) Is Nothing Then
                            c.Items.Clear()
                            Dim LL As LookupList = dlLookups.LookupListFor("TABLE::" & rcpRecipe.SourceTable & "::FIELD::" & mCol.Element.Name)
                            c.DisplayMemberPath = "BaseText"          ' this is what we are displaying
                            c.SelectedValuePath = "Value"

                            For Each LS As LookupState In LL.LookupStates
                                c.Items.Add(LS)

                                ' this was production data, do not assume default
                                If drCurrent.Item(mCol.Column.ColumnName) Is DBNull.Value Then

                                    ' Compared as text ignoring case, so a lookup value of 5
                                    ' matches a default of "5". A row that already has data keeps
                                    ' no default selection.
                                    If LS.Value.ToString.Equals(dField.DefaultValue, StringComparison.CurrentCultureIgnoreCase) Then
                                        c.SelectedIndex = c.Items.Count - 1
                                    End If
                                End If
                            Next
                        ElseIf c.Name.Equals("idWorkOrderDefinition", StringComparison.InvariantCultureIgnoreCase) Then

                            c.Items.Clear()
                            ' The work order branch ignores DefaultValue and only reselects the
                            ' row's current id.
                            For Each mWorkOrderId In lWorkOrderIds
                                c.Items.Add(mWorkOrderId)
                                If drCurrent.Item(mCol.Column.ColumnName) IsNot DBNull.Value Then
                                    If mWorkOrderId.Equals(drCurrent.Item(mCol.Column.ColumnName)) Then
                                        c.SelectedIndex = c.Items.Count - 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Reset the visual styles by ControlType. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetStyles()

        ' Combo boxes get back both saved brushes; every other control gets black text and its
        ' saved background.
        For Each mCol As WPFColumnResolver In myColumnResolver

            If TypeOf (mCol.Element) Is ComboBox Then

                mCol.Element.Foreground = mCol.Forecolor
                mCol.Element.Background = mCol.Backcolor

            Else
                mCol.Element.Foreground = Brushes.Black
                mCol.Element.Background = mCol.Backcolor
            End If

        Next

    End Sub


    ''' <summary>
    ''' Reset the visual styles based on the column name passed in 
    ''' </summary>
    ''' <param name="sColumnName">the column to reset</param>
    ''' <remarks></remarks>
    Private Sub ResetStyleByColumnName(ByVal sColumnName As String)

        For Each mCol As WPFColumnResolver In myColumnResolver
            If mCol.Column.ColumnName = sColumnName Then
                ' Dispatcher.Invoke runs the change synchronously on the control's thread, so this
                ' can be called from a worker thread and the colours are set before it returns.
                Me.Dispatcher.Invoke(
                Sub()
                    If TypeOf (mCol.Element) Is ComboBox Then

                        mCol.Element.Foreground = mCol.Forecolor
                        mCol.Element.Background = mCol.Backcolor

                    Else

                        mCol.Element.Foreground = Brushes.Black
                        mCol.Element.Background = mCol.Backcolor

                    End If
                End Sub)


                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' This method sets a cells dirty state to true based on the column name as it is setting it 
    ''' on the form. 
    ''' </summary>
    ''' <param name="sColumnName">The column that is dirty</param>
    ''' <remarks></remarks>
    Private Sub SetDirtyByColumnName(ByVal sColumnName As String)

        ' Marks a field as changed with a yellow background and black text. Only the first
        ' resolver for the column is coloured, and a later ResetStyleByColumnName undoes it.
        For Each mCol As WPFColumnResolver In myColumnResolver
            If mCol.Column.ColumnName = sColumnName Then
                Me.Dispatcher.Invoke(
                    Sub()
                        mCol.Element.Foreground = Brushes.Black
                        mCol.Element.Background = Brushes.Yellow
                    End Sub)

                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' This sets a cell to an error state based on the column name passed in 
    ''' </summary>
    ''' <param name="sColumnName">the columns that have errors</param>
    ''' <remarks></remarks>
    Private Sub SetErrorByColumnName(ByVal sColumnName As String)

        ' The error look is white on red, set on the UI thread through Dispatcher.Invoke like the
        ' dirty colour.
        For Each mCol As WPFColumnResolver In myColumnResolver
            If mCol.Column.ColumnName = sColumnName Then
                Me.Dispatcher.Invoke(
                Sub()
                    mCol.Element.Foreground = Brushes.White
                    mCol.Element.Background = Brushes.Red
                End Sub)

                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Gets the value currently on the user interface for the column name passed in. 
    ''' </summary>
    ''' <param name="sColumnName">The column value to retrieve</param>
    ''' <returns>string of the current value</returns>
    ''' <remarks></remarks>
    Private Function GetFormValueByColumnName(ByVal sColumnName As String) As String
        ' "[NULL]" is the result when no resolver matches, the control is neither TextBox nor
        ' ComboBox, or the control holds only blank text.
        Dim sValue As String = "[NULL]"
        For Each mCol As WPFColumnResolver In myColumnResolver
            If mCol.Column.ColumnName = sColumnName Then

                Dim mType As Type = mCol.Element.GetType

                If mType Is GetType(TextBox) Then
                    Me.Dispatcher.Invoke(
                    Sub()

                        Dim c As TextBox
                        c = mCol.Element
                        sValue = c.Text

                    End Sub)
                ElseIf mType Is GetType(ComboBox) Then
                    Me.Dispatcher.Invoke(
                    Sub()

                        Dim c As ComboBox
                        c = mCol.Element
                        ' A combo box yields its SelectedValue, which is the lookup's Value when
                        ' SelectedValuePath was set to "Value"; no selection gives nothing, which
                        ' turns into "[NULL]" below.
                        sValue = c.SelectedValue

                    End Sub)
                End If
                Exit For

            End If
        Next
        ' Empty or whitespace text is treated the same as no value.
        If String.IsNullOrWhiteSpace(sValue) Then
            sValue = "[NULL]"
        End If
        ' For the SnifferTest column the test selector, when present, overrides anything read
        ' above. An id of -1 means nothing is picked and gives "[NULL]"; an id of 7 gives "7".
        If sColumnName = "SnifferTest" Then
            If Me.snifferTestSelector IsNot Nothing Then
                If Me.snifferTestSelector.SelectedTestId = -1 Then
                    sValue = "[NULL]"
                Else
                    sValue = snifferTestSelector.SelectedTestId.ToString
                End If
            End If
        End If

        Return sValue
    End Function

    ''' <summary>
    ''' Validates a range based on the column name passed in. 
    ''' </summary>
    ''' <param name="sColumnName">The column name to validate</param>
    ''' <param name="rangeError">The message to place in the tooltip indicating what the range is on error.</param>
    ''' <returns>Boolean indicating whether the data was within limits</returns>
    ''' <remarks></remarks>
    Private Function ValidateRangeByColumnName(ByVal sColumnName As String, ByRef rangeError As String) As Boolean
        ' Only text boxes bound to numeric columns are checked; string columns, combo boxes and
        ' unknown column names return True with an empty message.
        Dim bReturn As Boolean = True
        Dim sTooltip As String = ""
        For Each mCol As WPFColumnResolver In myColumnResolver
            If mCol.Column.ColumnName = sColumnName Then

                Dim mType As Type = mCol.Element.GetType

                If mType Is GetType(TextBox) Then

                    Dim datacolumntype As Type = Nothing
                    datacolumntype = drCurrent.Table.Columns(sColumnName).DataType

                    Select Case datacolumntype

                        ' Integer and Int32 are the same type, so that case is listed twice to no
                        ' effect.
                        Case GetType(Integer), GetType(Double), GetType(Single), GetType(Decimal), GetType(Byte), GetType(Int16), GetType(Int32), GetType(Int64)

                            Me.Dispatcher.Invoke(
                            Sub()

                                Dim c As TextBox
                                c = mCol.Element

                                Dim field As Field
                                field = Me.dsTable.Fields.Item(mCol.Column.ColumnName)
                                If field IsNot Nothing Then

                                    If Not String.IsNullOrEmpty(field.MinimumValue) Then
                                        ' The limits are parsed as Double and rounded to 6 places
                                        ' before comparing. Example: a minimum of "0.1234567"
                                        ' becomes 0.123457, so the text "0.12" fails with the
                                        ' lower-limit message.
                                        If c.Text < Math.Round(CDbl(field.MinimumValue), 6) Then
                                            sTooltip = "Value less than lower limit"
                                            bReturn = False
                                        End If
                                    End If
                                    If Not String.IsNullOrEmpty(field.MaximumValue) Then
                                        ' The upper check runs even after the lower one fails, so
                                        ' if both fail the upper-limit message is the one kept.
                                        If c.Text > Math.Round(CDbl(field.MaximumValue), 6) Then
                                            sTooltip = "Value exceed upper limit"
                                            bReturn = False
                                        End If
                                    End If

                                End If
                            End Sub)
                        Case GetType(String)

                            Exit Select


                    End Select
                ElseIf mType Is GetType(ComboBox) Then

                    'nothing to verify


                End If

                Exit For
            End If
        Next

        ' rangeError is always overwritten, with an empty string when the value passed, so callers
        ' can set it straight onto a tooltip.
        rangeError = sTooltip
        Return bReturn


    End Function

    ''' <summary>
    ''' Checks to see if we are interested in the column name passed in. 
    ''' This call is used when reporting back on a recipe change and for 
    ''' validation when the form loads. 
    ''' </summary>
    ''' <param name="sColumnName"></param>
    ''' <returns>Boolean indicating if it should be processed or not</returns>
    ''' <remarks></remarks>
    Private Function FormContainsField(ByVal sColumnName As String) As Boolean

        ' SnifferTest counts as present whenever a test selector exists, even though it has no
        ' entry in the resolver list.
        If sColumnName = "SnifferTest" Then
            If Me.snifferTestSelector IsNot Nothing Then
                Return True
            End If
        End If

        ' Otherwise a field counts only if some resolver is bound to a column of that exact name;
        ' the comparison is case-sensitive.
        For Each mCol As WPFColumnResolver In myColumnResolver
            If mCol.Column.ColumnName = sColumnName Then
                Return True
            End If
        Next

        Return False

    End Function

#End Region

#End Region

End Class
