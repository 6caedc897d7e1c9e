' Exercises the reprint list, the label editor and the print preview against the in-process engine
' of EngineFixture. That engine's PrintedItem table stores labels for SN1001 and SN1002, both made
' from an older revision of the Unit layout. The reprint tests open frmReprints through WhileShown
' and wait until three records are listed. The edit tests build a DatabasePrintedItem with
' engine.PrintedItem and open frmEditPrint on its link, mapping and layout. EnterSerialAndCompare
' is the step those edit tests share: it edits the first variable and compares the preview with
' the window's base layout rendered with the same values.
Imports BelvaZa
Imports TorveTro
Imports Xunit

''' <summary>Reprints and label editing, against the engine stand-in (Data: the Units table and its labels).</summary>
Public Class ReprintTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly engine As EngineFixture

    Public Sub New(fixture As EngineFixture)
        engine = fixture
    End Sub

    ''' <summary>
    ''' The serial of each listed record is the item's text in lvRecords.
    ''' </summary>
    Private Shared Function Serials(frm As frmReprints) As String()
        Return Find(Of ListView)(frm, "lvRecords").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub Reprints_ListTheLastGoodUnitsWithTheirLabels_AndFindUnitsBySerial()
        WhileShown(Of frmReprints)(
            Sub() Call New frmReprints().DisplayDialog("127.0.0.1", engine.Port.ToString),
            Sub(frm)
                Assert.Equal("Unit Results", Find(Of ListView)(frm, "lvOutputTables").Items(0).Text)
                ' Newest first, passed units (Code 1) only; SN2001 printed no label.
                Assert.Equal({"SN2001", "SN1002", "SN1001"}, Serials(frm))
                Dim lvRecords As ListView = Find(Of ListView)(frm, "lvRecords")
                ' A record with no stored label has no printed item in its Tag and is coloured
                ' red.
                Assert.Null(lvRecords.Items(0).Tag)
                Assert.Equal(Color.Red, lvRecords.Items(0).BackColor)

                ' Items(2) is SN1001, the oldest record; selecting it loads its stored label into
                ' the preview.
                lvRecords.Items(2).Selected = True
                Dim pi As DatabasePrintedItem = lvRecords.Items(2).Tag
                Assert.Equal("SN1001", pi.Layout.Variables("SERIAL").Value)
                ' The preview must be exactly the stored layout rendered with its stored values.
                Assert.True(GraphicsGlobal.CompareMemCmp(pi.Layout.Render(), Find(Of PictureBox)(frm, "pbPrint").Image))
                Assert.Equal("Unit", Find(Of Label)(frm, "pbLayoutNameLabel").Text)

                ' SN100 matches SN1002 and SN1001 but not SN2001.
                Find(Of TextBox)(frm, "txtSerial").Text = "SN100"
                Find(Of Button)(frm, "cmdSearch").PerformClick()
                Assert.Equal({"SN1002", "SN1001"}, Serials(frm))
            End Sub,
            Function(frm) Serials(frm).Length = 3)
    End Sub

    <Fact>
    Public Sub UpdateLayout_PutsTheCurrentLayoutUnderTheLabelsValues_EvenWhereAVariableWasDropped()
        WhileShown(Of frmReprints)(
            Sub() Call New frmReprints().DisplayDialog("127.0.0.1", engine.Port.ToString),
            Sub(frm)
                Dim lvRecords As ListView = Find(Of ListView)(frm, "lvRecords")
                ' Items(1) is SN1002, whose stored layout the fixture built with the extra
                ' variable OLDVAR.
                lvRecords.Items(1).Selected = True
                Find(Of ToolStripMenuItem)(frm, "UpdateLayoutToolStripMenuItem").PerformClick()

                Dim pi As DatabasePrintedItem = lvRecords.Items(1).Tag
                ' After the update the variables are those of the current layout, so OLDVAR is
                ' gone, while SERIAL keeps the label's value.
                Assert.Equal({"SERIAL", "MODEL"}, pi.Layout.Variables.Select(Function(v) v.Name).ToArray())
                Assert.Equal("SN1002", pi.Layout.Variables("SERIAL").Value)
                ' The text item now carries the current layout's base text rather than the stored
                ' "%%SERIAL%% (old)".
                Assert.Equal("S/N %%SERIAL%%", CType(pi.Layout.Items.OfType(Of PrintItem_Text).Single(), PrintItem_Text).BaseText)
                Assert.True(GraphicsGlobal.CompareMemCmp(pi.Layout.Render(), Find(Of PictureBox)(frm, "pbPrint").Image))
            End Sub,
            Function(frm) Serials(frm).Length = 3)
    End Sub

    ' Selects the first variable, enters SN9999 for it and checks the preview against the base layout with that value.
    Private Shared Sub EnterSerialAndCompare(frm As frmEditPrint)
        Find(Of ListView)(frm, "lvVariables").Items(0).Selected = True
        ' Pumping lets the selection handler copy the variable's value into txtEditValue before
        ' the test overwrites it.
        Pump(200)
        Dim txt As TextBox = Find(Of TextBox)(frm, "txtEditValue")
        txt.Text = "SN9999"
        ' Passing an Enter key press to SetCurrentVariable commits the typed value, as pressing
        ' Enter in the box would.
        Invoke(frm, "SetCurrentVariable", txt, New KeyPressEventArgs(ChrW(Keys.Enter)))

        ' The clone keeps the form's base layout unchanged while the expected values are set on
        ' the copy.
        Dim expected As BeltadorPrintLayout = AlveZa.Global.Functions.Clone(Find(Of BeltadorPrintLayout)(frm, "pBaseLayout"))
        expected.Variables("SERIAL").Value = "SN9999"
        ' MODEL is set to A100 to match the value engine.PrintedItem gave the label.
        expected.Variables("MODEL").Value = "A100"
        Assert.True(GraphicsGlobal.CompareMemCmp(expected.Render(), Find(Of PictureBox)(frm, "pbPrint").Image))
    End Sub

    <Fact>
    Public Sub EditPrint_ListsTheLabelsVariables_AndAnEnteredValueRerendersTheCurrentLayout()
        Dim pi As DatabasePrintedItem = engine.PrintedItem("SN1001")
        WhileShown(Of frmEditPrint)(
            Sub() Call New frmEditPrint().DisplayDialog(pi.Link, pi.Mapping, pi.Layout, "127.0.0.1", engine.Port.ToString),
            Sub(frm)
                Dim lvVariables As ListView = Find(Of ListView)(frm, "lvVariables")
                Assert.Equal({"SERIAL", "MODEL"}, lvVariables.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                ' The layouts menu offers each layout in the engine's PrintLayout.xml, here Unit
                ' and Carton.
                Assert.Equal({"Unit", "Carton"}, Find(Of ToolStripMenuItem)(frm, "mnuLayouts").DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())

                EnterSerialAndCompare(frm)
                ' The entered value is written through to the layout object the dialog was given.
                Assert.Equal("SN9999", pi.Layout.Variables("SERIAL").Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub EditPrint_ALabelWithAVariableTheLayoutDropped_RerendersAnEnteredValue()
        ' The extra OLDVAR variable is absent from the current Unit layout, yet the edit and the
        ' preview must still work.
        Dim pi As DatabasePrintedItem = engine.PrintedItem("SN1001", "OLDVAR")
        WhileShown(Of frmEditPrint)(
            Sub() Call New frmEditPrint().DisplayDialog(pi.Link, pi.Mapping, pi.Layout, "127.0.0.1", engine.Port.ToString),
            Sub(frm)
                EnterSerialAndCompare(frm)
            End Sub)
    End Sub

    <Fact>
    Public Sub EditPrint_AfterChoosingAnotherLayout_AnEditedTextShowsInTheListAndPreview()
        Dim pi As DatabasePrintedItem = engine.PrintedItem("SN1001")
        WhileShown(Of frmEditPrint)(
            Sub() Call New frmEditPrint().DisplayDialog(pi.Link, pi.Mapping, pi.Layout, "127.0.0.1", engine.Port.ToString),
            Sub(frm)
                ' DropDownItems(1) is Carton, whose list shows the text item's base text in place
                ' of variable names.
                Find(Of ToolStripMenuItem)(frm, "mnuLayouts").DropDownItems(1).PerformClick()
                Dim lvVariables As ListView = Find(Of ListView)(frm, "lvVariables")
                Assert.Equal({"%%MODEL%% / %%SERIAL%%"}, lvVariables.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())

                lvVariables.Items(0).Selected = True
                Pump(200)
                Dim txt As TextBox = Find(Of TextBox)(frm, "txtEditValue")
                Assert.Equal("%%MODEL%% / %%SERIAL%%", txt.Text)
                txt.Text = "%%SERIAL%%"
                Invoke(frm, "SetCurrentVariable", txt, New KeyPressEventArgs(ChrW(Keys.Enter)))

                ' The list entry and the Carton layout's text item both take the edited base text.
                Assert.Equal("%%SERIAL%%", lvVariables.Items(0).Text)
                Dim carton As BeltadorPrintLayout = Find(Of BeltadorPrintLayout)(frm, "pBaseLayout")
                Assert.Equal("%%SERIAL%%", CType(carton.Items.OfType(Of PrintItem_Text).Single(), PrintItem_Text).BaseText)
                Assert.True(GraphicsGlobal.CompareMemCmp(carton.Render(), Find(Of PictureBox)(frm, "pbPrint").Image))
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintImage_OpensWithoutAnInstalledPrinter()
        ' The bitmap is not tied to any printer, so the form must open with none installed.
        Using bmp As New Bitmap(200, 100), frm As New PrintImage
            frm.DisplayForm(bmp)
            Assert.True(frm.Visible)
            Assert.Same(bmp, Find(Of PictureBox)(frm, "pbPrint").Image)
        End Using
    End Sub
End Class
