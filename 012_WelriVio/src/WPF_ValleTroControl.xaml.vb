' Fetches a recipe list from an engine over HTTP on a thread-pool thread, then shows it in two
' child controls on the UI thread. SetInformation stores the host, the port and an optional preset
' recipe name, then starts the fetch. The fetch decodes the response into a recipe collection and
' then passes the host and port to mlModels. When mlModels raises DoneLoading, a recipe name is
' applied and the recipe column is hidden.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Imports LanvoVo

Public Class WPF_ValleTroControl
  Dim sHost, sPort As String
  Dim sRecipe As String = ""
  Dim theRecipes As RecipeCollection = Nothing

  Public Sub SetInformation(ByVal sHost As String, ByVal sPort As String, Optional sRecipeName As String = "")
    Me.sHost = sHost
    Me.sPort = sPort
    sRecipe = sRecipeName
    ' Queued after the fields are set, because GetRecipes reads sHost and sPort on another thread.
    System.Threading.ThreadPool.QueueUserWorkItem(Sub() GetRecipes())
  End Sub
  Private Sub SetRecipeName(ByVal sender As Object, ByVal sRecipe As String)
    mlModels.RecipeName = sRecipe
  End Sub

  Private Sub GetRecipes()

    Dim DS As New DataSet

    ' The schema fixes each column's type before the read, so ObjectData comes back as a string.
    DS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

    Try
      DS.ReadXml("http://" & sHost & ":" & sPort & "/GETRECIPES")
      ' Only the first Response row is decoded.
      theRecipes = (AlveZa.Global.Functions.DeserializeFromBase64(CStr(DS.Tables("Response").Rows(0).Item("ObjectData"))))

      ' Controls are touched only through the Dispatcher, because this code runs on a pool thread.
      Me.Dispatcher.Invoke(
      Sub()
        rlRecipes.ItemsSource = theRecipes
        mlModels.Recipes = theRecipes
      End Sub)

    Catch ex As Exception
      MsgBox("Unable to Retrieve Recipe Information From Engine at '" & sHost & ":" & sPort & "'", MsgBoxStyle.Exclamation, "Fatal Error")
    End Try

    ' This sits outside the Try, so it runs even when the fetch fails.
    mlModels.SetHost(sHost, sPort)
  End Sub

  Private Sub AllowRecipeManipulation(ByVal sender As Object, ByVal e As System.EventArgs) Handles mlModels.DoneLoading
    ' A collection with exactly one recipe overrides any name passed to SetInformation.
    If theRecipes IsNot Nothing AndAlso theRecipes.Count = 1 Then
      sRecipe = theRecipes(0).Name
    End If
    If sRecipe <> "" Then
      Me.Dispatcher.Invoke(
      Sub()
        mlModels.RecipeName = sRecipe
        ' A zero width hides the recipe column once a recipe is fixed.
        RecipeColumn.Width = New GridLength(0)
      End Sub)
    End If
  End Sub

End Class
