' Shows a window of environment data for one host and port by handing a DataSet and the connection
' details to an embedded WPF control. One overload takes a DataservSystem and an already loaded
' DataSet. The other builds a GETALLENVIRONMENTITEMS request URL from host and port and, when
' asked to preload, fills a new DataSet from it first. If loading or showing fails, the error is
' reported in a MessageDisplay and the form is closed and disposed instead of shown.
Imports System.Windows.Forms
Imports AlveZa
Imports BeltadorMessaging

Public Class Environment

    Public Sub New()

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub DisplayForm(ByVal myStation As DorsaTia.DataservSystem, ByVal dsEnvironment As DataSet)
        Me.Text = ("Environment - " + (myStation.Display + (" (" _
                        + (myStation.HostName + (":" _
                        + (myStation.ListenPort + ")"))))))
        ' The title uses HostName but the control is given HostToRead, so the two can differ.
        Me.WpF_CalveVelControl1.SetData(dsEnvironment, myStation.HostToRead, myStation.ListenPort)
        Me.Show()
    End Sub

    Public Sub DisplayForm(ByVal sHost As String, ByVal sPort As String, ByVal bPreload As Boolean)
        Dim RemQuery As String = "http://" + sHost + ":" + sPort + "/GETALLENVIRONMENTITEMS"
        Dim dsEnvironment As DataSet = Nothing

        Me.Text = "Environment - (" + sHost + ":" + sPort + ")"

        If bPreload = True Then
            dsEnvironment = New DataSet()
            ' The schema is read before any data. It gives the set a BeltaDor_Response table and a
            ' nested Response table with typed columns, such as ResponseStatus as int and a
            ' nillable ObjectVersion as decimal.
            dsEnvironment.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" _
              & "  <xs:element name=""BeltaDor_Response"">" _
              & "    <xs:complexType>" _
              & "      <xs:sequence>" _
              & "        <xs:element name=""Response"">" _
              & "          <xs:complexType>" _
              & "            <xs:sequence>" _
              & "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" _
              & "              <xs:element name=""RequestGUID"" type=""xs:string"" />" _
              & "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" _
              & "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" _
              & "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" _
              & "              <xs:element name=""ObjectData"" type=""xs:string"" />" _
              & "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" _
              & "            </xs:sequence>" _
              & "          </xs:complexType>" _
              & "        </xs:element>" _
              & "      </xs:sequence>" _
              & "    </xs:complexType>" _
              & "  </xs:element>" _
              & "</xs:schema>"))
        End If

        Try
            If bPreload = True Then
                dsEnvironment.ReadBeltadorEngineXML(RemQuery)
            End If
            ' Without preload, dsEnvironment is still Nothing here and is passed to the control as
            ' such.
            Me.WpF_CalveVelControl1.SetData(dsEnvironment, sHost, sPort)
            Me.Show()
        Catch ex As Exception
            Dim msgDisplay As New MessageDisplay("Failed to retrieve Environment data", ex.Message, Theme.Themes.Error, ButtonType.Okay, Nothing)
            Me.Close()
            Me.Dispose()
        End Try

    End Sub

End Class
