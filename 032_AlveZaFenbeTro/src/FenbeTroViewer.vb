' Loads a list of systems from System.xml, or takes a DataSet from the caller, and builds one menu
' entry per SYSTEM row; picking an entry opens a ListSystemTables child window for that row. New
' systems are entered through a SystemForm dialog. When a new system is accepted, its row and menu
' entry are added, then SaveOrNotify either writes the file with a backup or raises
' SystemDatasetChanged. A DisplayForm overload must run before Show, because the Load handler
' reads dsSystems.
Imports AlveZa.[Global]

Public Class FenbeTroViewer

    Public Event SystemDatasetChanged(sender As Object, dsSystems As DataSet)

    Private dsSystems As DataSet = Nothing

    ''' <summary>
    ''' Snapshot of the last loaded or saved data, handed to WriteDatasetWithBackup. Only the path
    ''' overload and a save set it.
    ''' </summary>
    Private dsSystems_Old As DataSet = Nothing

    Private sDataPath As String = ""

    Public Sub DisplayForm(sDataPath As String)

        Me.sDataPath = sDataPath

        dsSystems = New DataSet

        ' The schema is read before the file so the SYSTEM table and its columns exist even when
        ' the file is missing or fails to load; GUID and Line are optional, and Generation
        ' defaults to 1. SystemForm does not edit ListenPort and SystemType, so a new system takes
        ' the engine's port 19336 and an empty type.
        dsSystems.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SYSTEMS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""SYSTEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Display"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""GUID"" type=""xs:string"" />              <xs:element name=""SIQSerial"" type=""xs:string"" />              <xs:element name=""HostName"" type=""xs:string"" />              <xs:element name=""IP"" type=""xs:string"" />              <xs:element name=""ListenPort"" type=""xs:string"" default=""19336"" />              <xs:element name=""SystemType"" type=""xs:string"" default="""" />              <xs:element minOccurs=""0"" name=""Line"" type=""xs:string"" />              <xs:element name=""Generation"" type=""xs:int"" default=""1"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        ' The path is joined by plain concatenation, so sDataPath must end with a separator:
        ' "data\" gives "data\System.xml".
        If IO.File.Exists(sDataPath & "System.xml") Then
            Try
                dsSystems.ReadXml(sDataPath & "System.xml")
            Catch ex As Exception
                ' Loading goes on with whatever rows were read, possibly none, and the copy below
                ' takes that as the baseline.
                MsgBox("Failed to load file '" & sDataPath & "System.xml")
            End Try
        Else
            ' A missing file is created from the empty, schema-shaped DataSet.
            dsSystems.WriteXml(sDataPath & "System.xml")
        End If

        dsSystems_Old = dsSystems.Copy

        Me.Show()

    End Sub

    ''' <summary>
    ''' This overload leaves sDataPath empty and dsSystems_Old unset, so SaveOrNotify raises the
    ''' event instead of writing. Rows are added straight into the caller's DataSet.
    ''' </summary>
    Public Sub DisplayForm(dsSystems As DataSet)

        Me.dsSystems = dsSystems

        Me.Show()

    End Sub

    Private Sub FenbeTroViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        AddSystemMenus()

    End Sub

    Private Sub SaveOrNotify()

        If sDataPath = "" Then
            'No datapath set so raise event
            MsgBox("DataPath Blank")
            RaiseEvent SystemDatasetChanged(Me, dsSystems)
        Else
            MsgBox("Saving File")
            Functions.WriteDatasetWithBackup(sDataPath, "System.xml", dsSystems, dsSystems_Old)
            ' The new copy becomes the baseline for the next backup.
            dsSystems_Old = dsSystems.Copy
        End If

    End Sub

#Region "Systems"

    Private Sub AddSystemMenus()

        For t = 0 To dsSystems.Tables("SYSTEM").Rows.Count - 1
            AddSystemMenuItem(dsSystems.Tables("SYSTEM").Rows(t))
        Next

    End Sub

    Private Sub AddSystemMenuItem(dr As DataRow)

        Dim mnuItem As New ToolStripMenuItem(dr("Display").ToString)

        ' The row itself rides in Tag so SystemSelected can recover it.
        mnuItem.Tag = dr

        AddHandler mnuItem.Click, AddressOf SystemSelected

        mnuSystems.DropDownItems.Add(mnuItem)

    End Sub

    Private Sub SystemSelected(sender As Object, e As EventArgs)
        Dim dr As DataRow = CType(CType(sender, ToolStripMenuItem).Tag, DataRow)

        Dim sysForm As New ListSystemTables

        sysForm.MdiParent = Me

        sysForm.DisplayForm(dr)

    End Sub

    Private Sub mnuNewSystem_Click(sender As Object, e As EventArgs) Handles mnuNewSystem.Click

        ' NewRow makes a detached row with the schema defaults. If the dialog is never accepted,
        ' the table stays unchanged.
        Dim drSystem As DataRow = dsSystems.Tables("SYSTEM").NewRow()

        Dim sysForm As New SystemForm

        AddHandler sysForm.SystemAccepted, AddressOf SystemAccepted

        sysForm.DisplayDialog(drSystem)

    End Sub

    Private Sub SystemAccepted(sender As Object, dr As DataRow)

        CType(sender, SystemForm).Close()

        ' IndexOf returns -1 only for a row not yet in the table. This check stops a repeated
        ' accept from adding the row or its menu entry twice.
        If dsSystems.Tables("SYSTEM").Rows.IndexOf(dr) = -1 Then
            dsSystems.Tables("SYSTEM").Rows.Add(dr)
            AddSystemMenuItem(dr)
        End If

        SaveOrNotify()


    End Sub

#End Region

End Class
