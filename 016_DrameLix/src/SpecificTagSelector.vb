' A modal dialog that picks one tag string in one of three ways: typing a tag or alias, choosing
' an alias from a list, or choosing a tag in a data-source monitor. Display fills the data-source
' and alias lists and then shows the dialog. Choosing a data source binds it to the monitor. The
' Select button resolves the choice into SelectedTag, which the caller reads after Display
' returns.
Option Explicit On
Imports TormeMex
Imports BeltadorLog
Imports CytaLio
Imports BeltadorData
Imports BeltadorTag
Imports BeltadorGlobal
Imports BeltadorMessaging
Imports BeltadorCommunications
Imports MeldeNor

Public Class SpecificTagSelector
    ''' <summary>
    ''' Stays empty unless the Select click resolves a tag.
    ''' </summary>
    Public SelectedTag As String = ""
    Dim UseAlias As Boolean = False
    Dim UseTextBox As Boolean = False
    Dim UseDataSource As Boolean = False
    Private Sub SelectBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectBtn.Click

        If QualifiedTextBox.Text <> "" Then
            ' Typed text is looked up as an alias first, so an alias name yields its mapped tag
            ' instead of being parsed.
            If DataSourceManager.getInstance().ContainsAlias(QualifiedTextBox.Text) = True Then
                SelectedTag = DataSourceManager.getInstance.AliasDictionary(QualifiedTextBox.Text)
            Else
                Dim val As Object = New RegularExpression().Parse(QualifiedTextBox.Text, Nothing)
                ' Text that parses to Nothing, DBNull or either placeholder string is rejected,
                ' and resetting DialogResult to None keeps the dialog open on this click.
                If IsNothing(val) OrElse IsDBNull(val) OrElse val.ToString() = "[NULL]" OrElse val.ToString() = "[DBNULL]" Then
                    MsgBox("Fully Qualified Tag: " & QualifiedTextBox.Text & " is not a valid tag.")
                    Me.DialogResult = Windows.Forms.DialogResult.None
                Else
                    SelectedTag = QualifiedTextBox.Text
                End If
            End If

        Else
            ' With an empty text box, a selected alias takes priority over the monitor's tag; if
            ' neither is set, SelectedTag is left unchanged.
            If AliasLV.SelectedItems.Count > 0 AndAlso DataSourceManager.getInstance().ContainsAlias(AliasLV.SelectedItems(0).SubItems(0).Text) = True Then
                SelectedTag = DataSourceManager.getInstance.AliasDictionary(AliasLV.SelectedItems(0).SubItems(0).Text)
            ElseIf DataSourcePLCValueMonitor1.GetSelectedTagsTag() IsNot Nothing Then
                SelectedTag = DataSourcePLCValueMonitor1.GetSelectedTagsTag()
            End If
        End If
    End Sub

    Public Function Display() As Windows.Forms.DialogResult
        For Each dataSrc As DataSource In DataSourceManager.getInstance.DataSources
            ' Items are keyed by data-source name, so calling Display again refreshes the Enabled
            ' and Connected columns rather than adding duplicate rows.
            If (Me.lvDataSources.Items(dataSrc.Name) Is Nothing) Then
                Dim li As New System.Windows.Forms.ListViewItem(dataSrc.Name)
                li.Name = dataSrc.Name
                li.SubItems.Add(CStr(dataSrc.Enabled))
                li.SubItems.Add(CStr(dataSrc.Connected))
                li.Tag = dataSrc
                lvDataSources.Items.Add(li)
            Else
                lvDataSources.Items(dataSrc.Name).SubItems(1).Text = CStr(dataSrc.Enabled)
                lvDataSources.Items(dataSrc.Name).SubItems(2).Text = CStr(dataSrc.Connected)
            End If
            lvDataSources.Update()
        Next
        LoadAliases()
        Return Me.ShowDialog()
    End Function

    Private Sub lvDataSources_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvDataSources.SelectedIndexChanged
        If lvDataSources.SelectedItems.Count > 0 Then
            ' Tag holds the DataSource object stored by Display.
            DataSourcePLCValueMonitor1.DataSource = CType(lvDataSources.SelectedItems(0).Tag, DataSource)
        End If
    End Sub

    Private Sub LoadAliases()
        AliasLV.Items.Clear()
        Dim regex As New RegularExpression
        For Each kv As KeyValuePair(Of String, String) In DataSourceManager.getInstance().AliasDictionary
            Dim li As New ListViewItem(kv.Key)
            ' Each alias value is parsed to show its current value, and null results are shown as
            ' the same placeholder text that Select rejects.
            Dim valval As Object = regex.Parse(kv.Value, Nothing)
            If IsDBNull(valval) Then
                valval = "[DBNULL]"
            End If
            If IsNothing(valval) Then
                valval = "[NULL]"
            End If
            li.SubItems.Add(valval.ToString())
            li.Tag = kv.Value
            AliasLV.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Each handler sets exactly one flag to record the input touched last; the monitor handler
    ''' sets the same flags as the text box.
    ''' </summary>
    Private Sub textbox_textchanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QualifiedTextBox.TextChanged
        UseTextBox = True
        UseAlias = False
        UseDataSource = False
    End Sub
    Private Sub aliase_indexchanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliasLV.SelectedIndexChanged
        UseTextBox = False
        UseAlias = True
        UseDataSource = False
    End Sub
    Private Sub datasource_indexchanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataSourcePLCValueMonitor1.SelectedIndexChanged
        UseTextBox = True
        UseAlias = False
        UseDataSource = False
    End Sub
End Class
