Imports System.IO
Imports Xunit

Public Class OtherEditorsTests
    Private Shared ReadOnly Config As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config")

    ''' <summary>
    ''' A copy of the example's Config folder, the data folder the editors open on.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "025_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        For Each sFile As String In Directory.GetFiles(Config)
            File.Copy(sFile, Path.Combine(folder, Path.GetFileName(sFile)))
        Next
        Return folder
    End Function

    ''' <summary>
    ''' Each editor opened by the example's host on the data folder: a value typed over in its form
    ''' (the first environment item's value cell, the first task's display box) and saved the
    ''' editor's way (its Save button, or Yes to its close prompt) reaches its file.
    ''' </summary>
    <Theory>
    <InlineData("AdministrationEnvironment", "Environment.xml", "ENVIRONMENTITEM", "Value")>
    <InlineData("AdministrationTask", "ScheduledTask.xml", "Task", "Display")>
    Public Sub EditSavedInTheEditorReachesItsFile(sEditor As String, sFile As String, sTable As String, sColumn As String)
        Dim folder As String = NewFolder()
        Dim editor As Form = New AdministrationExample.EditorHost(sEditor, folder).Editor
        editor.Show()
        If sEditor = "AdministrationTask" Then
            CType(editor.Controls.Find("ListView1", True)(0), ListView).Items(0).Selected = True
            editor.Controls.Find("display", True)(0).Text = "7"
            TagTaskAndCalibrationEditorsTests.AnswerMessage("Yes")
            editor.Close()
        Else
            CType(editor.Controls.Find("sivData", True)(0), AlveZa.FenbeTro.FenbeTroControls.Serv_I_View).Items(0).SubItems(1).Text = "7"
            CType(editor.Controls.Find("cmdSave", True)(0), Button).PerformClick()
        End If
        editor.Dispose()

        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, sFile))
        Assert.Equal("7", ds.Tables(sTable).Rows(0)(sColumn).ToString)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' The auto start editor writes the trigger value typed for the selected source to
    ''' AutoStart.xml when it closes.
    ''' </summary>
    <Fact>
    Public Sub AutoStartTriggerValueIsSavedOnClose()
        Dim folder As String = NewFolder()
        Dim editor As Form = New AdministrationExample.EditorHost("AdministrationAutoStart", folder).Editor
        editor.Show()
        CType(editor.Controls.Find("NameView", True)(0), ListView).Items(0).Selected = True
        editor.Controls.Find("TVal", True)(0).Text = "7"
        editor.Close()

        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, "AutoStart.xml"))
        Assert.Equal("7", ds.Tables("AUTOSTARTSOURCE").Rows(0)("TRIGGERVALUE").ToString)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' The sniffer test's Enabled box sets SnifferTestEnabled, which its Save writes to
    ''' Environment.xml; the backup its Save makes of Table.xml holds the tables.
    ''' </summary>
    <Fact>
    Public Sub SnifferTestEnabledBoxIsSavedToEnvironment()
        Dim folder As String = NewFolder()
        Dim editor As New AlveZa.AdministrationSnifferTest(folder & Path.DirectorySeparatorChar)
        editor.Show()
        CType(editor.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
        CType(editor.Controls.Find("Button1", True)(0), Button).PerformClick()
        editor.Dispose()

        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, "Environment.xml"))
        Assert.Equal("True", ds.Tables("ENVIRONMENTITEM").Select("Name='SnifferTestEnabled'")(0)("Value").ToString)
        Assert.NotNull(Type.GetType(ds.Tables("ENVIRONMENTITEM").Select("Name='SnifferTestTopMargin'")(0)("DataType").ToString))
        Dim dsBackup As New DataSet
        dsBackup.ReadXml(Directory.GetFiles(Path.Combine(folder, "Backup"), "Table.*").Single)
        Assert.NotNull(dsBackup.Tables("Table"))
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Adding the sniffer table keeps each stored relation once: Save writes the stored relation and
    ''' the new one, and backs up the relations as they were read.
    ''' </summary>
    <Fact>
    Public Sub SnifferTableAddedKeepsEachStoredRelationOnce()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "TableRelation.xml"), "<DataServTableRelations><TableRelation><ParentTable>Models</ParentTable><ChildTable>Cycle</ChildTable>" &
            "<Field><ParentField>Model_ID</ParentField><ChildField>Model</ChildField></Field></TableRelation></DataServTableRelations>")
        File.WriteAllText(Path.Combine(folder, "Table.xml"), File.ReadAllText(Path.Combine(folder, "Table.xml")).Replace("<ShownInOutputView>false", "<ShownInOutputView>true"))
        Dim editor As New AlveZa.AdministrationSnifferTest(folder & Path.DirectorySeparatorChar)
        editor.Show()
        DeviceLookupAndBackupEditorsTests.WhenShown(Function(f) f.Text = "Select Output Table", Sub(f)
                                                                                                  f.Controls.OfType(Of ComboBox).Single.SelectedIndex = 0
                                                                                                  f.Controls.OfType(Of Button).Single.PerformClick()
                                                                                              End Sub)
        CType(editor.Controls.Find("Button2", True)(0), Button).PerformClick()
        CType(editor.Controls.Find("Button1", True)(0), Button).PerformClick()
        editor.Dispose()

        Dim ds As New DataSet, dsBackup As New DataSet
        ds.ReadXml(Path.Combine(folder, "TableRelation.xml"))
        dsBackup.ReadXml(Directory.GetFiles(Path.Combine(folder, "Backup"), "TableRelation.*").Single)
        Assert.Equal({2, 1}, {ds.Tables("TableRelation").Rows.Count, dsBackup.Tables("TableRelation").Rows.Count})
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Done pressed with no output table picked adds no relation and no sniffer table.
    ''' </summary>
    <Fact>
    Public Sub SnifferTableNotPickedAddsNothing()
        Dim folder As String = NewFolder()
        Dim editor As New AlveZa.AdministrationSnifferTest(folder & Path.DirectorySeparatorChar)
        editor.Show()
        DeviceLookupAndBackupEditorsTests.WhenShown(Function(f) f.Text = "Select Output Table", Sub(f) f.Controls.OfType(Of Button).Single.PerformClick())
        CType(editor.Controls.Find("Button2", True)(0), Button).PerformClick()
        CType(editor.Controls.Find("Button1", True)(0), Button).PerformClick()
        editor.Dispose()
        Assert.DoesNotContain("SnifferResult", File.ReadAllText(Path.Combine(folder, "Table.xml")))
        Directory.Delete(folder, True)
    End Sub
End Class
