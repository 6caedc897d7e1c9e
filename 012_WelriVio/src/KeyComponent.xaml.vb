' Opens a window that loads the engine's recipe list on a background thread and hands it to the
' rlRecipes and mlModels controls. DisplayForm supplies the host and port and starts the load;
' GetRecipes fetches and decodes the list, then passes the result to the UI thread.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Windows
Imports LanvoVo
Imports AlveZa

Public Class KeyComponent_Temp
    Private sHost As String
    Private sPort As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub DisplayForm(ByVal sHost As String, ByVal sPort As String)
        Me.sHost = sHost
        Me.sPort = sPort
        ' The fetch is queued to the thread pool before Show, so the window appears without
        ' waiting for the network.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub() GetRecipes())
        Me.Show()
    End Sub

    Private Sub SetRecipeName(ByVal sender As Object, ByVal sRecipe As String)
        mlModels.RecipeName = sRecipe
    End Sub

    Private Sub GetRecipes()
        Dim myData As New DataSet
        myData.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Dim colRecipes As RecipeCollection
        Try
            myData.ReadXml("http://" & sHost & ":" & sPort & "/GETRECIPES")
            ' ObjectData carries the collection as Base64 text, which is decoded directly into a
            ' RecipeCollection.
            colRecipes = CType(Global.AlveZa.Global.Functions.DeserializeFromBase64(CStr(myData.Tables("Response").Rows(0).Item("ObjectData"))), RecipeCollection)
            ' The controls belong to the UI thread, so the collection is assigned through
            ' Dispatcher.Invoke from this pool thread.
            Me.Dispatcher.Invoke(Sub()
                                     Me.rlRecipes.ItemsSource = colRecipes
                                     Me.mlModels.Recipes = colRecipes
                                 End Sub)
        Catch ex As Exception
            MsgBox("Unable to Retrieve Recipe Information From Engine at '" & sHost & ":" & sPort & "'", MsgBoxStyle.Exclamation, "Fatal Error")
        End Try
        ' Runs after the Try whether or not the recipes loaded, so mlModels gets the host and port
        ' in both cases.
        mlModels.SetHost(sHost, sPort)
    End Sub

    Private Sub SetVisibility(ByVal sender As Object, ByVal e As RoutedEventArgs)

    End Sub
End Class
