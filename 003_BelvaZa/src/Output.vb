''' <summary>
''' The output (run history) window 022 opens: hosts 012's WPF output control, which reads the
''' engine's table, cycle and lookup files and the table data. The control's unit report and file
''' upload requests open those dialogs here, and Graph opens the graphing dialog on the loaded data.
''' </summary>
Public Class Output
    Inherits System.Windows.Forms.Form

    Private sHost As String = "localhost"
    Private sPort As String = "19336"
    Private sHostName As String = ""

    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents WpF_BeltadorOutputControl1 As WelriVio.WPF_BeltadorOutputControl
    Friend WithEvents mnuGraph As ToolStripMenuItem

    ''' <summary>Raised once the control has read the engine's files.</summary>
    Public Event MetaDataLoaded(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        ElementHost1 = New System.Windows.Forms.Integration.ElementHost With {.Dock = DockStyle.Fill}
        WpF_BeltadorOutputControl1 = New WelriVio.WPF_BeltadorOutputControl()
        ElementHost1.Child = WpF_BeltadorOutputControl1
        mnuGraph = New ToolStripMenuItem("Graph")
        Dim mnuMain As New MenuStrip
        mnuMain.Items.Add(mnuGraph)
        Controls.Add(ElementHost1)
        Controls.Add(mnuMain)
        MainMenuStrip = mnuMain
        ClientSize = New Size(1000, 700)
        Text = "Output"
    End Sub

    Public Sub DisplayDialog(ByVal sHost As String, ByVal sPort As String, ByVal sHostName As String, ByVal sHostDescription As String)
        If sHost <> "" Then Me.sHost = sHost
        If sPort <> "" Then Me.sPort = sPort
        Me.sHostName = sHostName
        Text = "Output - " & sHostDescription & " (" & Me.sHost & ":" & Me.sPort & ")"
        ShowDialog()
    End Sub

    Private Sub LoadMetaData(sender As Object, e As EventArgs) Handles Me.Shown
        WpF_BeltadorOutputControl1.SetHost(sHost, sPort, sHostName)
        RaiseEvent MetaDataLoaded(Me, EventArgs.Empty)
    End Sub

    Private Sub OpenUnitReport(ByVal sRequestSerial As String) Handles WpF_BeltadorOutputControl1.Request_OpenUnitReport
        Dim ur As New UnitReport(sHost, CInt(sPort), sRequestSerial)
        ur.Show(Me)
    End Sub

    Private Sub OpenFileUpload(ByVal request As AlveZa.Global.Models.FileUploadRequest) Handles WpF_BeltadorOutputControl1.Request_OpenFileUpload
        Dim fu As New FileUpload(sHost, sPort, request)
        fu.ShowDialog(Me)
    End Sub

    Private Sub mnuGraph_Click(sender As Object, e As EventArgs) Handles mnuGraph.Click
        Dim gf As New GraphingForm
        gf.DisplayForm(WpF_BeltadorOutputControl1.CurrentTable, WpF_BeltadorOutputControl1.CurrentDataset, WpF_BeltadorOutputControl1.IDLookups)
    End Sub
End Class
