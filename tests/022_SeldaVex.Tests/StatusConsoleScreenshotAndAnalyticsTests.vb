Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The status console, the screenshot and the run analytics, each reached as the operator reaches it on the main
''' screen that StartPathTests starts against the engine stand-in. (Show engine ends the process, and a permission
''' refused to the operator needs the program's login, so both are run in the program only.)
''' </summary>
Public Class StatusConsoleScreenshotAndAnalyticsTests

    <Fact>
    Public Sub StatusConsole_SendsOnlyAGetOrPostCommandToTheEngine()
        Dim screen = MainScreen()
        ' The console opens on a double click of the status bar.
        Raise(Member(Of Control)(screen, "BeltadorStatusBar1"), "OnDoubleClick", EventArgs.Empty)
        Dim statusConsole = SeldaVex.FormHandler.getInstance.SystemStatus
        Assert.True(statusConsole.Visible)
        Dim command = Member(Of TextBox)(statusConsole, "tbCommand")

        command.Text = "get /STATUS?Type=Refused"
        Raise(command, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        command.Text = "GET /STATUS?Type=Console"
        Raise(command, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.True(EngineGot("STATUS?Type=Console -> 1"))
        Assert.DoesNotContain("Type=Refused", EngineLog.ToString())
        statusConsole.Close()
    End Sub

    <Fact>
    Public Sub Screenshot_SavesTheWindow_AndIsRecordedByAnalytics()
        Dim screen = MainScreen()
        Dim analytics = DataservAnalytics.Analytics.Instance
        analytics.Collect = True
        analytics.Start("YOUR_ANALYTICS_APP_ID")
        Dim saved As String = Path.Combine(Environment.CurrentDirectory, "Screenshots")
        Try
            SaveScreenshot()
        Finally
            analytics.Collect = False
        End Try
        ' Named after the current screen, as the engine listed it or as the HMI upper-cased it.
        Dim shots = Function() Directory.GetFiles(saved).Where(Function(f) Path.GetFileName(f).ToUpper().Contains(".XML_")).ToArray()
        Assert.True(WaitFor(Function() Directory.Exists(saved) AndAlso shots().Length = 1, 10))
        Dim shot = shots().Single()
        Using image = Drawing.Image.FromFile(shot)
            Assert.Equal(screen.Bounds.Size, image.Size)
        End Using
        Assert.Contains(CountlySDK.CountlyCommon.CountlyBase.Recorded, Function(r) r.EndsWith("event Form: Screenshot count=1"))
    End Sub

    ''' <summary>The screenshot menu, its save dialog kept at its suggested name and folder; then the notice is answered.</summary>
    Private Shared Sub SaveScreenshot()
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    Dim d = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                                    If d IsNot Nothing Then CType(d.AcceptButton, Button).PerformClick()
                                End Sub
            tm.Start()
            Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m) m.DialogResult = DialogResult.OK)
                Click("ScreenshotToolStripMenuItem")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Screenshot_IsTakenWhereTheWindowIs()
        Dim screen = MainScreen()
        Dim saved As String = Path.Combine(Environment.CurrentDirectory, "Screenshots")
        Dim before = If(Directory.Exists(saved), Directory.GetFiles(saved), {})
        ' A window away from the screen's top-left corner, as on a second display.
        screen.WindowState = FormWindowState.Normal
        screen.Bounds = New Rectangle(200, 150, 640, 480)
        Dim shot As String = Nothing
        Try
            WaitFor(Function() False, 1)
            SaveScreenshot()
            Assert.True(WaitFor(Function()
                                    shot = If(Directory.Exists(saved), Directory.GetFiles(saved).Except(before).FirstOrDefault(), Nothing)
                                    Return shot IsNot Nothing
                                End Function, 10))
            ' The shot's top corners show the window's own menu bar.
            Dim bar As Integer = screen.Controls.OfType(Of MenuStrip)().First().BackColor.ToArgb()
            Using image = New Bitmap(shot)
                Assert.Equal({bar, bar}, {image.GetPixel(5, 5).ToArgb() Or &HFF000000, image.GetPixel(634, 5).ToArgb() Or &HFF000000})
            End Using
        Finally
            If shot IsNot Nothing Then File.Delete(shot)
            screen.WindowState = FormWindowState.Maximized
        End Try
    End Sub

    <Fact>
    Public Sub F4_OpensTheRunAnalyticsOfTheHmi()
        Dim screen = MainScreen()
        Raise(screen, "OnKeyDown", New KeyEventArgs(Keys.F4))
        Dim shown = Application.OpenForms.OfType(Of SeldaVex.frmRunAnalytics)().Single()
        Dim figures = Member(Of ListView)(shown, "lvFigures")
        ' The engine answers, so the connection figure reads ConnectionGood.
        Assert.Contains(figures.Items.Cast(Of ListViewItem), Function(i) i.Text = "System Connection Status" AndAlso i.SubItems(1).Text = CStr(CInt(SeldaVex.BeltadorStatusBar.ConnectionStatuses.ConnectionGood)))
        shown.Close()
    End Sub

End Class
