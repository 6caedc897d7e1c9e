' Opens the graphing dialog on the Units table the way the output view hands it over, then checks
' the Pareto and X-bar/R charts built from it. Graphing reads the table definition from Table.xml
' with its schema and fetches the Units rows from the in-process engine over HTTP. It also loads
' the ID lookups and passes all three to DisplayForm. Choose picks a field in a combo box by name,
' and the click handlers are invoked by reflection. WhileShown then waits for the chart window,
' runs the checks on it and closes it. Two tests first change the form's own dataset, found by
' reflection, to shape the data the charts see.
Imports System.IO
Imports AlveZa.FenbeTro
Imports BelvaZa
Imports TorveTro
Imports Xunit

''' <summary>The graphing dialog on the Units table as the output view hands it over: its definition, rows from the engine and the lookups.</summary>
Public Class GraphTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly engine As EngineFixture

    Public Sub New(fixture As EngineFixture)
        engine = fixture
    End Sub

    Private Function Graphing() As GraphingForm
        Dim dsTables As New DataSet
        dsTables.ReadXmlSchema(New StringReader(AlveZa.Files.GetSchema(AlveZa.Files.TABLE)))
        dsTables.ReadXml(engine.Folder & "Table.xml")
        ' Takes the first table named Units; its Table_Id then filters that table's Field and
        ' KeyField rows out of the same DataSet.
        Dim dr As DataRow = dsTables.Tables("Table").Select("Name='Units'")(0)
        Dim tbl As New Table(dr, dsTables.Tables("Field").Select("Table_Id=" & dr("Table_Id")), dsTables.Tables("KeyField").Select("Table_Id=" & dr("Table_Id")))
        Dim sMessage As String = ""
        ' Returns the engine's Units rows; sMessage receives any error text.
        Dim ds As DataSet = AlveZa.Global.Functions.GetTableDataFromDataservEngine("http://127.0.0.1:" & engine.Port & "/GetData?Table=Units", sMessage)
        Dim dsLookups As New DataSet
        dsLookups.ReadXml(engine.Folder & "IDLookups.xml")
        Dim frm As New GraphingForm
        ' The compiled lookups let the Pareto list show a message beside each value, such as Pass
        ' or Leak.
        frm.DisplayForm(tbl, ds, AlveZa.Global.Functions.CompileLookupListCollectionFromDataset(dsLookups, "TABLE"))
        Return frm
    End Function

    Private Shared Sub Choose(frm As GraphingForm, sCombo As String, sField As String)
        Dim cbo As ComboBox = Find(Of ComboBox)(frm, sCombo)
        ' Single fails the test at once if no item, or more than one, has the given name.
        cbo.SelectedItem = cbo.Items.Cast(Of Field).Single(Function(f) f.Name = sField)
    End Sub

    <Fact>
    Public Sub Pareto_CountsEachValue_MostFrequentFirst_WithItsLookupMessage()
        Using frm As GraphingForm = Graphing()
            Choose(frm, "cboParetoField", "FailCode")
            WhileShown(Of frmPareto)(
                Sub() Invoke(frm, "cmdShowPareto_Click", frm, EventArgs.Empty),
                Sub(pareto)
                    ' Each row is joined as value|count|cumulative percent|lookup message.
                    Dim rows = Find(Of ListView)(pareto, "lvErrors").Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
                    ' Of the 6 units, code 0 occurs 3 times (3/6 = 50 %), code 3 twice ((3+2)/6 =
                    ' 83 %) and code 7 once (6/6 = 100 %), most frequent first.
                    Assert.Equal({"0|3|50|Pass", "3|2|83|Low Pressure", "7|1|100|Leak"}, rows.ToArray())
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub XBarR_GroupsByHour_TakesTheFirstMembers_AndDropsShortGroupsWhenAsked()
        Using frm As GraphingForm = Graphing()
            ' On its tab, as the user is, so that the time unit shows for a date field.
            Dim cmd As Button = Find(Of Button)(frm, "cmdShowXBarR")
            ' The button's parent is its TabPage, and that page's parent is the TabControl.
            CType(cmd.Parent.Parent, TabControl).SelectedTab = CType(cmd.Parent, TabPage)
            Choose(frm, "cboGroupField", "RunDate")
            Choose(frm, "cboValueField", "Pressure")
            ' Hour groups rows by the hour of RunDate, and First takes the first members of each
            ' group up to the group size of 3.
            Find(Of ComboBox)(frm, "cboGroupTime").SelectedItem = "Hour"
            Find(Of ComboBox)(frm, "cboSelection").SelectedItem = "First"
            Find(Of NumericUpDown)(frm, "udGroupSize").Value = 3
            Find(Of TextBox)(frm, "txtXAxisLabel").Text = "Hour"
            Find(Of TextBox)(frm, "txtYAxisLabel").Text = "Pressure"
            ' Yes answers any message box shown while charting; with it, only one full group of
            ' three remains.
            WhileShown(Of frmXbarR)(
                Sub() Invoke(frm, "cmdShowXBarR_Click", frm, EventArgs.Empty),
                Sub(xbar)
                    Dim chart As XBarRBar = Find(Of XBarRBar)(xbar, "myChart")
                    Assert.Equal(1, chart.GroupCount)
                    ' The group's symbol is the month/day and hour of its RunDate hour.
                    Assert.Equal("5/1 8:00", chart.SubGroups(0).Symbol)
                    Assert.Equal({40.5D, 41D, 12D}, chart.SubGroups(0).Members.Cast(Of SubGroupMember).Select(Function(m) m.Value).ToArray())
                End Sub,
                answer:=DialogResult.Yes)
        End Using
    End Sub

    <Fact>
    Public Sub XBarR_GroupsByATextField_OneGroupPerValue()
        Using frm As GraphingForm = Graphing()
            ' Serial numbers cut to their batch, SN1 and SN2, three units each.
            For Each dr As DataRow In Find(Of DataSet)(frm, "myDataSet").Tables(0).Rows
                ' Substring(0, 3) cuts, for example, SN1001 to SN1, which changes the rows the
                ' form will group.
                dr("Serial") = dr("Serial").ToString.Substring(0, 3)
            Next
            Choose(frm, "cboGroupField", "Serial")
            Choose(frm, "cboValueField", "Pressure")
            Find(Of ComboBox)(frm, "cboSelection").SelectedItem = "First"
            ' With a size of 2 and First, each batch keeps its first two Pressure values.
            Find(Of NumericUpDown)(frm, "udGroupSize").Value = 2
            WhileShown(Of frmXbarR)(
                Sub() Invoke(frm, "cmdShowXBarR_Click", frm, EventArgs.Empty),
                Sub(xbar)
                    Dim chart As XBarRBar = Find(Of XBarRBar)(xbar, "myChart")
                    Assert.Equal({"SN1", "SN2"}, chart.SubGroups.Cast(Of SubGroup).Select(Function(g) g.Symbol).ToArray())
                    Assert.Equal({40.5D, 41D}, chart.SubGroups(0).Members.Cast(Of SubGroupMember).Select(Function(m) m.Value).ToArray())
                    Assert.Equal({40.8D, 11.5D}, chart.SubGroups(1).Members.Cast(Of SubGroupMember).Select(Function(m) m.Value).ToArray())
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub XBarR_OnATableWithNoRows_ShowsNoChart()
        Using frm As GraphingForm = Graphing()
            ' Clearing the form's own rows leaves nothing to group, so the click handler returns
            ' without opening a chart window.
            Find(Of DataSet)(frm, "myDataSet").Tables(0).Rows.Clear()
            Choose(frm, "cboGroupField", "FailCode")
            Choose(frm, "cboValueField", "Pressure")
            Find(Of ComboBox)(frm, "cboSelection").SelectedItem = "First"
            Invoke(frm, "cmdShowXBarR_Click", frm, EventArgs.Empty)
            Assert.Empty(Application.OpenForms.OfType(Of frmXbarR))
        End Using
    End Sub
End Class
