''' <summary>
''' Shows the data source manager's alias dictionary as a two-column list (alias, tag) and lets the
''' user add, delete or auto-generate aliases. Each change goes straight to the manager, and
''' UpdateListView then rebuilds the list from the dictionary. Add opens AliasTagPicker modally and
''' passes its alias and tag to AddAlias. Every close saves through the manager and hides the form,
''' and a user close is cancelled so the same instance can be shown again.
''' </summary>
Public Class AliasForm

    Public Sub DisplayForm()
        If (DrameLix_Info.getInstance.MainForm IsNot Nothing) Then
            Me.Show(DrameLix_Info.getInstance.MainForm)
        End If

        ' Show runs first, and the position is set afterwards relative to the owner; for example,
        ' a main form at (100, 200) puts this form at (110, 210).
        If (DrameLix_Info.getInstance.MainForm IsNot Nothing) Then
            Me.Location = DrameLix_Info.getInstance.MainForm.Location + New Size(10, 10)
        End If
    End Sub

    Public Sub DisplayFormFromDSE3()
        ' Shows the form without an owner and without moving it.
        MyBase.Show()
    End Sub

    Private Sub AliasForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        UpdateListView()
    End Sub

    Private Sub UpdateListView()
        AliasesListView.SuspendLayout()
        ' The list is rebuilt from scratch, and each row is keyed by its alias through Name.
        ' Because of the Clear, the update branch runs only for a key already added in this same
        ' pass.
        AliasesListView.Items.Clear()

        For Each kvp In DataSourceManager.getInstance.AliasDictionary
            If (AliasesListView.Items.ContainsKey(kvp.Key)) Then
                AliasesListView.Items(kvp.Key).SubItems(1).Text = kvp.Value
            Else
                Dim lvi As New ListViewItem(New String() {kvp.Key, kvp.Value})
                lvi.Tag = kvp.Key
                lvi.Name = kvp.Key

                Try
                    AliasesListView.Items.Add(lvi)
                Catch ex As Exception

                End Try
            End If
        Next
        AliasesListView.ResumeLayout()
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Dim form As New AliasTagPicker

        ' Only an OK result adds an alias. The picker is disposed either way, because ShowDialog
        ' does not dispose the form.
        If (form.Display() = Windows.Forms.DialogResult.OK) Then
            DataSourceManager.getInstance.AddAlias(form.SelectedAlias, form.SelectedTag)
        End If
        form.Dispose()
        UpdateListView()
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click

        For Each Item As ListViewItem In AliasesListView.SelectedItems
            ' Column 0 holds the alias key, so this removes the alias by its key.
            DataSourceManager.getInstance.RemoveAlias(Item.SubItems(0).Text)
        Next
        UpdateListView()
    End Sub

    ''' <summary>
    ''' Handles both Done and FormClosing: every close saves the aliases and hides the form; a close
    ''' by the user is cancelled so the form is not disposed and can be shown again.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As System.EventArgs) Handles DoneButton.Click, MyBase.FormClosing
        DataSourceManager.getInstance.Save()
        Me.Hide()
        ' A Done click passes plain EventArgs and so only saves and hides. A close for any reason
        ' other than the user's is not cancelled.
        If TypeOf (e) Is FormClosingEventArgs AndAlso DirectCast(e, FormClosingEventArgs).CloseReason = CloseReason.UserClosing Then
            DirectCast(e, FormClosingEventArgs).Cancel = True
        End If
    End Sub

    Private Sub AutoGenerateButton_Click(sender As Object, e As EventArgs) Handles AutoGenerateButton.Click
        If (MsgBox("Generating aliases will create aliases for all active Data Sources. This will result in a lot of Aliases being added to the alias list. Do you wish to continue?", MsgBoxStyle.YesNo, "Continue with Auto-Generating Aliases?") = MsgBoxResult.Yes) Then
            For Each ds As DataSource In DataSourceManager.getInstance.DataSources
                Select Case ds.Type
                    Case DataSource.SourceType.DSE2_5
                        For Each key In ds.GetAllValues().Keys
                            ' The key is split on "::" with empty segments dropped. For source
                            ' "PLC1" and key "A::B::C::D", this gives alias "PLC1_D" and tag
                            ' "DATASOURCE::PLC1::VALUENAME::A::B::C::D".
                            Dim tagSplit As String() = key.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim alias_name As String = ds.Name & "_" & tagSplit(3)
                            Dim alias_tag As String = "DATASOURCE::" & ds.Name & "::VALUENAME::" & key

                            DataSourceManager.getInstance.AddAlias(alias_name, alias_tag)
                        Next
                    Case DataSource.SourceType.MSSQL
                        For Each key In ds.GetAllValues().Keys
                            Dim tagSplit As String() = key.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
                            ' The name uses segments 1 and 5, and the tag copies every segment but
                            ' replaces segment 3 with LAST. For example, source "DB" with key
                            ' "a::b::c::d::e::f" gives "DB_b_LAST_f" and
                            ' "DATASOURCE::DB::VALUENAME::a::b::c::LAST::e::f".
                            Dim alias_name As String = ds.Name & "_" & tagSplit(1) & "_LAST_" & tagSplit(5)
                            Dim alias_tag As String = "DATASOURCE::" & ds.Name & "::VALUENAME"
                            For i = 0 To tagSplit.Length - 1
                                If (i = 3) Then
                                    alias_tag = alias_tag & "::LAST"
                                Else
                                    alias_tag = alias_tag & "::" & tagSplit(i)
                                End If
                            Next
                            DataSourceManager.getInstance.AddAlias(alias_name, alias_tag)
                        Next
                    ' A DSE3 source only shows a message and adds no aliases. Other source types
                    ' are skipped.
                    Case DataSource.SourceType.DSE3
                        MsgBox("Add support for DSE3 - jsmith")
                End Select
            Next
            ' Refreshes once, after every source has been processed.
            UpdateListView()
        End If
    End Sub
End Class
