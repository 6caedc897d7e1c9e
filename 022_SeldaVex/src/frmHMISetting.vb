' Edits HMI settings. The non-color columns of a one-row settings table appear as name/value rows
' in a list view and are edited through an in-place text box. The eight status colors are shown on
' sample labels and changed through a color dialog that writes them straight to the shared
' TagHandler. Any pending text-box value is committed before DisposeChildren runs on the list view
' on double-click, selection change or Apply. ApplyUpdate copies the list values into row 0, then
' overwrites the color and grid-size columns, saves the table as XML and hands it to the main
' screen.
Option Explicit On
Imports MeldeNor.Global.DataType
Imports System.Data

Public Class frmHMISetting

    ''' <summary>
    ''' Names one of the eight color properties; ChangeColor switches on it twice, once to pick the
    ''' sample-label color that seeds the dialog and once to pick the TagHandler property to set.
    ''' </summary>
    Private Enum ColorField
        InactiveBack
        InactiveFore
        ActiveBack
        ActiveFore
        DoneBack
        DoneFore
        ErrorBack
        ErrorFore
    End Enum

    ''' <summary>
    ''' Shared instance holding the current colors; colors chosen here are written to it
    ''' immediately, not only on Apply.
    ''' </summary>
    Private TagHandler As TagHandler = TagHandler.GetInstance
    ''' <summary>
    ''' Declared without a type, so the field is Object and Color and ShowDialog are resolved at run
    ''' time.
    ''' </summary>
    Private dlgColor = New MeldeNor.HMI.ColorSelector()
    ''' <summary>
    ''' Only row 0 of this table is ever read or written, so it must hold at least one row.
    ''' </summary>
    Private HMISettings As System.Data.DataTable

    Public Sub New()
        InitializeComponent()
        lvHMISettings.FullRowSelect = True
        lvHMISettings.MultiSelect = False
        Me.DoubleBuffered = True
    End Sub

    Private Sub frmHMISetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadGeneralSettings()
        LoadColorSettings()
    End Sub

    Private Sub LoadGeneralSettings()
        lvHMISettings.Items.Clear()
        ' The table is regenerated on every load and the list view is rebuilt from it.
        HMISettings = frmMainScreen.getInstance.GenerateHMISettingTable
        Dim copyTable = HMISettings.Copy()
        For Each col As DataColumn In copyTable.Columns
            ' Color columns are left out because they are edited through the labels and filled
            ' from TagHandler in ApplyUpdate.
            If Not (col.ColumnName.Contains("BackgroundColor") Or col.ColumnName.Contains("ForegroundColor")) Then
                Dim row As String() = {col.ColumnName, HMISettings.Rows(0)(col.ColumnName)}
                Dim lvitem = New ListViewItem(row)
                ' The key is the column's index among all columns, skipped color columns included,
                ' so keys can have gaps, e.g. "lvi 0", "lvi 3"; AcceptTextBoxValue finds the item
                ' by this key.
                lvitem.Name = "lvi " & copyTable.Columns.IndexOf(col)
                lvHMISettings.Items.Add(lvitem)
            End If

        Next
    End Sub

    Private Sub LoadColorSettings()
        ' Each color is shown three ways: on the sample label's back or fore color, and on its
        ' swatch label as both the fill and the Color.ToString text.
        InactiveColorLabel.BackColor = TagHandler.InactiveBackgroundColor
        InactiveBackgroundLabel.BackColor = TagHandler.InactiveBackgroundColor
        InactiveBackgroundLabel.Text = TagHandler.InactiveBackgroundColor.ToString
        InactiveColorLabel.ForeColor = TagHandler.InactiveForegroundColor
        InactiveForegroundLabel.BackColor = TagHandler.InactiveForegroundColor
        InactiveForegroundLabel.Text = TagHandler.InactiveForegroundColor.ToString
        ActiveLabel.BackColor = TagHandler.ActiveBackgroundColor
        ActiveBackgroundLabel.BackColor = TagHandler.ActiveBackgroundColor
        ActiveBackgroundLabel.Text = TagHandler.ActiveBackgroundColor.ToString
        ActiveLabel.ForeColor = TagHandler.ActiveForegroundColor
        ActiveForegroundLabel.BackColor = TagHandler.ActiveForegroundColor
        ActiveForegroundLabel.Text = TagHandler.ActiveForegroundColor.ToString
        DoneLabel.BackColor = TagHandler.DoneBackgroundColor
        DoneBackgroundLabel.BackColor = TagHandler.DoneBackgroundColor
        DoneBackgroundLabel.Text = TagHandler.DoneBackgroundColor.ToString
        DoneLabel.ForeColor = TagHandler.DoneForegroundColor
        DoneForegroundLabel.BackColor = TagHandler.DoneForegroundColor
        DoneForegroundLabel.Text = TagHandler.DoneForegroundColor.ToString
        ErrorLabel.BackColor = TagHandler.ErrorBackgroundColor
        ErrorBackgroundLabel.BackColor = TagHandler.ErrorBackgroundColor
        ErrorBackgroundLabel.Text = TagHandler.ErrorBackgroundColor.ToString
        ErrorLabel.ForeColor = TagHandler.ErrorForegroundColor
        ErrorForegroundLabel.BackColor = TagHandler.ErrorForegroundColor
        ErrorForegroundLabel.Text = TagHandler.ErrorForegroundColor.ToString
    End Sub

    ''' <summary>
    ''' Seeds the dialog with the sample label's current color and on OK stores the choice in
    ''' TagHandler. The labels are always refreshed from TagHandler afterwards, so Cancel just
    ''' redisplays the unchanged colors.
    ''' </summary>
    Private Sub ChangeColor(ByVal cf As ColorField)
        Select Case cf
            Case ColorField.InactiveBack
                dlgColor.Color = InactiveColorLabel.BackColor
            Case ColorField.InactiveFore
                dlgColor.Color = InactiveColorLabel.ForeColor
            Case ColorField.ActiveBack
                dlgColor.Color = ActiveLabel.BackColor
            Case ColorField.ActiveFore
                dlgColor.Color = ActiveLabel.ForeColor
            Case ColorField.DoneBack
                dlgColor.Color = DoneLabel.BackColor
            Case ColorField.DoneFore
                dlgColor.Color = DoneLabel.ForeColor
            Case ColorField.ErrorBack
                dlgColor.Color = ErrorLabel.BackColor
            Case ColorField.ErrorFore
                dlgColor.Color = ErrorLabel.ForeColor
        End Select

        ' The late-bound ShowDialog result is converted before comparing with OK.
        If CType(dlgColor.ShowDialog(Me), DialogResult) = DialogResult.OK Then
            Select Case cf
                Case ColorField.InactiveBack
                    TagHandler.InactiveBackgroundColor = dlgColor.Color
                Case ColorField.InactiveFore
                    TagHandler.InactiveForegroundColor = dlgColor.Color
                Case ColorField.ActiveBack
                    TagHandler.ActiveBackgroundColor = dlgColor.Color
                Case ColorField.ActiveFore
                    TagHandler.ActiveForegroundColor = dlgColor.Color
                Case ColorField.DoneBack
                    TagHandler.DoneBackgroundColor = dlgColor.Color
                Case ColorField.DoneFore
                    TagHandler.DoneForegroundColor = dlgColor.Color
                Case ColorField.ErrorBack
                    TagHandler.ErrorBackgroundColor = dlgColor.Color
                Case ColorField.ErrorFore
                    TagHandler.ErrorForegroundColor = dlgColor.Color
            End Select
        End If

        LoadColorSettings()
    End Sub

    ''' <summary>
    ''' Each of these handlers is wired to both the edit button's click and the swatch label's
    ''' double-click.
    ''' </summary>
    Private Sub ChangeInactiveBackColor() Handles InactiveBackgroundEditButton.Click, InactiveBackgroundLabel.DoubleClick
        ChangeColor(ColorField.InactiveBack)
    End Sub

    Private Sub ChangeInactiveforeColor() Handles InactiveForegroundEditButton.Click, InactiveForegroundLabel.DoubleClick
        ChangeColor(ColorField.InactiveFore)
    End Sub

    Private Sub ChangeactiveBackColor() Handles ActiveBackgroundEditButton.Click, ActiveBackgroundLabel.DoubleClick
        ChangeColor(ColorField.ActiveBack)
    End Sub

    Private Sub ChangeactiveforeColor() Handles ActiveForegroundEditButton.Click, ActiveForegroundLabel.DoubleClick
        ChangeColor(ColorField.ActiveFore)
    End Sub

    Private Sub ChangedoneBackColor() Handles DoneBackgroundEditButton.Click, DoneBackgroundLabel.DoubleClick
        ChangeColor(ColorField.DoneBack)
    End Sub

    Private Sub ChangedoneforeColor() Handles DoneForegroundEditButton.Click, DoneForegroundLabel.DoubleClick
        ChangeColor(ColorField.DoneFore)
    End Sub

    Private Sub ChangeerrorBackColor() Handles ErrorBackgroundEditButton.Click, ErrorBackgroundLabel.DoubleClick
        ChangeColor(ColorField.ErrorBack)
    End Sub

    Private Sub ChangeerrorforeColor() Handles ErrorForegroundEditButton.Click, ErrorForegroundLabel.DoubleClick
        ChangeColor(ColorField.ErrorFore)
    End Sub

    ''' <summary>
    ''' Clicking a sample label opens the dialog twice, background first, then foreground;
    ''' cancelling the first does not skip the second.
    ''' </summary>
    Private Sub InactiveColorLabel_Click(sender As Object, e As EventArgs) Handles InactiveColorLabel.Click
        ChangeColor(ColorField.InactiveBack)
        ChangeColor(ColorField.InactiveFore)
    End Sub

    Private Sub ActiveLabel_Click(sender As Object, e As EventArgs) Handles ActiveLabel.Click
        ChangeColor(ColorField.ActiveBack)
        ChangeColor(ColorField.ActiveFore)
    End Sub

    Private Sub DoneLabel_Click(sender As Object, e As EventArgs) Handles DoneLabel.Click
        ChangeColor(ColorField.DoneBack)
        ChangeColor(ColorField.DoneFore)
    End Sub

    Private Sub ErrorLabel_Click(sender As Object, e As EventArgs) Handles ErrorLabel.Click
        ChangeColor(ColorField.ErrorBack)
        ChangeColor(ColorField.ErrorFore)
    End Sub

    Private Sub lvHMISetting_DoubleClick(sender As Object, e As EventArgs) Handles lvHMISettings.DoubleClick
        ' Commits any open edit box before it is discarded and a new one is made.
        If lvHMISettings.Controls.ContainsKey("HMISettingChangeBox") Then
            AcceptTextBoxValue(lvHMISettings.Controls("HMISettingChangeBox"))
        End If

        DisposeChildren(lvHMISettings)
        If lvHMISettings.SelectedItems.Count = 1 Then
            Dim HMISettingChangeBox As New TextBox
            HMISettingChangeBox.Name = "HMISettingChangeBox"
            ' The box is a child of the list view, so the value sub-item's bounds place it over
            ' that cell.
            HMISettingChangeBox.Bounds = lvHMISettings.SelectedItems(0).SubItems(1).Bounds
            HMISettingChangeBox.Text = lvHMISettings.SelectedItems(0).SubItems(1).Text
            ' The Tag carries the edited item back to AcceptTextBoxValue.
            HMISettingChangeBox.Tag = lvHMISettings.SelectedItems(0)
            ' Only Enter commits. Other keys, Escape included, just edit the text.
            AddHandler HMISettingChangeBox.KeyDown, AddressOf HMIsettingChangeBox_keydown
            lvHMISettings.Controls.Add(HMISettingChangeBox)
            HMISettingChangeBox.Focus()
            HMISettingChangeBox.SelectAll()
        End If

    End Sub

    Private Sub HMIsettingChangeBox_keydown(sender As Object, e As KeyEventArgs)
        If TypeOf sender Is TextBox Then
            If e.KeyCode = Keys.Enter Then
                Dim TextBox As TextBox = sender
                AcceptTextBoxValue(TextBox)
                DisposeChildren(lvHMISettings)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates only the list view's value column; the settings table is untouched until
    ''' ApplyUpdate.
    ''' </summary>
    Private Sub AcceptTextBoxValue(textbox As TextBox)
        Dim updateItem As ListViewItem = textbox.Tag
        lvHMISettings.Items(updateItem.Name).SubItems(1).Text = textbox.Text
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ApplyUpdate()
    End Sub

    ''' <summary>
    ''' Public so it can run without the form having loaded, in which case the table is generated
    ''' here.
    ''' </summary>
    Public Sub ApplyUpdate()
        If HMISettings Is Nothing Then
            HMISettings = frmMainScreen.getInstance.GenerateHMISettingTable
        End If
        If lvHMISettings.Controls.ContainsKey("HMISettingChangeBox") Then
            AcceptTextBoxValue(lvHMISettings.Controls("HMISettingChangeBox"))
        End If

        DisposeChildren(lvHMISettings)
        ' The edit is opened so that a failing SetField can be rolled back with CancelEdit.
        HMISettings.Rows(0).BeginEdit()
        Try
            For Each lvitem As ListViewItem In lvHMISettings.Items
                ' Values are set by column name as strings. A name that matches no column, or a
                ' value that cannot convert to the column's type, throws ArgumentException, which
                ' shows the message and returns before anything is saved.
                HMISettings.Rows(0).SetField(lvitem.SubItems(0).Text, lvitem.SubItems(1).Text)
            Next
            HMISettings.AcceptChanges()
        Catch ex As ArgumentException
            HMISettings.Rows(0).CancelEdit()
            MessageBox.Show(Me, ex.Message)
            Return
        End Try
        ' Colors are stored as ARGB integers taken from TagHandler, e.g. opaque red 0xFFFF0000
        ' becomes -65536.
        HMISettings.Rows(0)("InactiveBackgroundColor") = TagHandler.InactiveBackgroundColor.ToArgb()
        HMISettings.Rows(0)("InactiveForegroundColor") = TagHandler.InactiveForegroundColor.ToArgb()
        HMISettings.Rows(0)("ActiveBackgroundColor") = TagHandler.ActiveBackgroundColor.ToArgb()
        HMISettings.Rows(0)("ActiveForegroundColor") = TagHandler.ActiveForegroundColor.ToArgb()
        HMISettings.Rows(0)("DoneBackgroundColor") = TagHandler.DoneBackgroundColor.ToArgb()
        HMISettings.Rows(0)("DoneForegroundColor") = TagHandler.DoneForegroundColor.ToArgb()
        HMISettings.Rows(0)("ErrorBackgroundColor") = TagHandler.ErrorBackgroundColor.ToArgb
        HMISettings.Rows(0)("ErrorForegroundColor") = TagHandler.ErrorForegroundColor.ToArgb
        ' GridSize is not a color column, so it also appears in the list, but any value typed
        ' there is replaced here by ControlHandler's grid size.
        HMISettings.Rows(0)("GridSize") = ControlHandler.GetInstance.GridSize
        Dim dsHmiSettings As DataSet = New DataSet()
        ' A copy is added so that HMISettings itself is not attached to this DataSet.
        dsHmiSettings.Tables.Add(HMISettings.Copy())
        ' GetXml writes the data without a schema.
        FileHandler.getInstance.WriteFile(frmMainScreen.getInstance.InitialHMISettingsFile, dsHmiSettings.GetXml())
        frmMainScreen.getInstance.LoadHMISettings(HMISettings)
    End Sub

    ''' <summary>
    ''' Changing the selection commits the open box's text and removes the box.
    ''' </summary>
    Private Sub lvHMISettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvHMISettings.SelectedIndexChanged
        If lvHMISettings.Controls.ContainsKey("HMISettingChangeBox") Then
            AcceptTextBoxValue(lvHMISettings.Controls("HMISettingChangeBox"))
        End If

        DisposeChildren(lvHMISettings)
    End Sub
End Class
