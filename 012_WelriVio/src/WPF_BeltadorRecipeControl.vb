' Collects the names of the output mappings that configuration files, served over HTTP, link to
' the recipe held by this control. The one method builds three file URLs from a host and port. It
' reads each file into a DataSet whose inline XSD creates the tables and the nested-element
' relations before any data arrives. It then joins circuits to their output mappings by matching
' the recipe name. The rcpRecipe field supplies that name and must be set before the call, and the
' results come back as a set of unique strings.
Imports Microsoft.Win32
Imports System.Data
Imports System.IO
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports System.ComponentModel.DesignerProperties
Imports System.Windows.Controls.Primitives


Partial Public Class WPF_BeltadorRecipeControl
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Current recipe. GetAllTableNames reads only its Name, as a substring to look for in each
    ''' circuit's Recipe text, so it must be assigned before that method runs.
    ''' </summary>
    Private rcpRecipe As LanvoVo.Recipe

#Region "recipe"
    ''' <summary>
    ''' Returns an empty set when recipeList has no items. Otherwise each pass fetches the three
    ''' files, runs the join and adds every Name it finds to the set, so a name that turns up
    ''' several times is kept once.
    ''' </summary>
    Private Function GetAllTableNames() As HashSet(Of String)
        Dim luled As New HashSet(Of String)
        If recipeList.Items.Count > 0 Then
            ' The loop body never reads i, so every pass repeats the same fetch and query with the
            ' same inputs.
            For i = 0 To recipeList.Items.Count - 1
                'load the data tables.
                Dim sBeltaDorerSystemFilesPath = "http://" & sDSEHost & ":" & sDSEPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
                ' All three URLs share one base built from sDSEHost and sDSEPort, so the three
                ' files always come from the same server.
                Dim outputmappingfilepath = sBeltaDorerSystemFilesPath & "OutputMapping.xml"
                Dim circuitfilepath = sBeltaDorerSystemFilesPath & "Circuit.xml"
                Dim tablefilepath = sBeltaDorerSystemFilesPath & "Table.xml"
                Dim dsOutputMapping As New DataSet()
                Dim dsCircuits As New DataSet()
                Dim dsTables As New DataSet()
                'this is the schema.
                dsOutputMapping.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""OUTPUTMAPPINGS""><xs:complexType><xs:sequence><xs:element name=""OUTPUTMAPPING""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""Table"" type=""xs:string"" /><xs:element maxOccurs=""unbounded"" name=""Mapping""><xs:complexType><xs:sequence><xs:element name=""Source"" type=""xs:string"" /><xs:element name=""Destination"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//OUTPUTMAPPING"" />
              <xs:field xpath=""Name"" />
              </xs:unique>  </xs:element></xs:schema>"))

                dsCircuits.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""CIRCUITS""><xs:complexType><xs:sequence><xs:element name=""CIRCUIT""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Cycle"" type=""xs:string"" /><xs:element name=""StartOn"" type=""xs:string"" /><xs:element name=""FinalDataTrigger"" type=""xs:string"" /><xs:element name=""FinalDataWriteback"" type=""xs:string"" /><xs:element name=""StepNumberTag"" type=""xs:string"" /><xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" /><xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" /><xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" /><xs:element name=""Recipe"" type=""xs:string"" /><xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" /><xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" /><xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" /><xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" /><xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" /><xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element><xs:element name=""PRINTLINK""><xs:complexType><xs:sequence><xs:element name=""name"" type=""xs:string"" /><xs:element name=""PRINTCONDITION""><xs:complexType><xs:sequence><xs:element name=""condition"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element><xs:element name=""FILETEMPLATE""><xs:complexType><xs:sequence><xs:element name=""name"" type=""xs:string"" /><xs:element name=""FILESAVECONDITION""><xs:complexType><xs:sequence><xs:element name=""condition"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element><xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""SpawnStyle"" type=""xs:int"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//CIRCUIT"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
                ' Each of the three schemas declares Name unique per row, so a file with a
                ' repeated Name should fail during ReadXml and land in the Catch below.
                dsTables.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""TABLES""><xs:complexType><xs:sequence><xs:element maxOccurs=""unbounded"" name=""Table""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""StorageType"" type=""xs:int"" /><xs:element name=""CommandType"" type=""xs:int"" /><xs:element name=""IdentityColumn"" type=""xs:string"" /><xs:element name=""AppendMethod"" type=""xs:int"" /><xs:element name=""ConnectionString"" type=""xs:string"" /><xs:element name=""SchemaStyle"" type=""xs:int"" /><xs:element name=""SchemaLocation"" type=""xs:string"" /><xs:element name=""ShownInOutputView"" type=""xs:boolean"" /><xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" /><xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" /><xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" /><xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" /><xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" /><xs:element name=""LoadRange"" type=""xs:int"" default=""30"" /><xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" /><xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" /><xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" /><xs:element maxOccurs=""unbounded"" name=""KeyField""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element><xs:element maxOccurs=""unbounded"" name=""Field""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""DataType"" type=""xs:string"" /><xs:element name=""DefaultValue"" type=""xs:string"" default="""" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))

                ' The reads run in order inside one Try. If the output-mapping file fails, the
                ' circuit and table files are never read and their tables stay empty.
                Try
                    dsOutputMapping.ReadXml(outputmappingfilepath)
                    dsCircuits.ReadXml(circuitfilepath)
                    dsTables.ReadXml(tablefilepath)
                Catch ex As Exception
                    ' After the message box, execution goes on. The schemas already created every
                    ' table, so the query runs against empty or partly filled tables and finds
                    ' fewer rows or none, rather than failing on a missing table.
                    MsgBox(ex.Message)
                End Try

                ' Worked case: rcpRecipe.Name is "Mix" and a circuit's Recipe is "Mix2". Contains
                ' matches on the substring, so that circuit counts. Its CIRCUIT_Id, for example 0,
                ' picks that circuit's own OUTPUTMAPPING rows. The Name of each such row is then
                ' looked up in the OUTPUTMAPPINGS file with embedded quotes doubled, so O'Brien is
                ' searched as 'O''Brien'. The Name column of each matching mapping row is yielded.
                Dim tableNames = From row As DataRow In dsCircuits.Tables("CIRCUIT").Rows
                                 Let id = row("CIRCUIT_Id")
                                 Let recipeName = row("Recipe")
                                 Where recipeName.Contains(rcpRecipe.Name)
                                 From maps In dsCircuits.Tables("OUTPUTMAPPING").Select("CIRCUIT_Id = " & id)
                                 Select maps
                                 From table In dsOutputMapping.Tables("OUTPUTMAPPING").Select("Name = '" & maps("Name").ToString().Replace("'", "''") & "'")
                                 Select table("Name")

                ' The query is deferred, so it only runs here, once for each pass of the outer
                ' loop. Strings already in the set are skipped, which keeps the result unique
                ' across all passes.
                For Each tableName As String In tableNames
                    If Not luled.Contains(tableName) Then
                        luled.Add(tableName)
                    End If
                Next
            Next
        End If
        ' The result holds the distinct Name values from all passes. It is empty when the list had
        ' no items or when nothing matched after a read failure.
        Return luled

    End Function
#End Region
End Class
