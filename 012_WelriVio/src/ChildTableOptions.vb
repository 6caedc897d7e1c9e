' Saves a DataSet of chart settings for one table to an XML file and reads it back. Saving and
' loading both build the file name with ComposeChildOptionsFile, so a table's settings go to and
' come from <directory>\ChildTableSettings_<table>.xml. Saving writes the DataSet together with
' its schema. Loading first installs a fixed schema, a GraphOptions record holding a nested Series
' record, and then reads the file's data into it. Loading returns Nothing when the table has no
' file, so callers must handle that case.
Imports System.IO
Imports Newtonsoft.Json
Imports AlveZa
Imports AlveZa.Graphics
Imports AlveZa.Global
Imports System.Xml.Serialization
Imports System.Windows.Media

''' <summary>
''' Every member is Shared, so the class is used without creating an instance.
''' </summary>
Public Class ChildTableOptions

    ''' <summary>
    ''' Builds the options path by concatenation, adding a trailing backslash to tableDirectory when
    ''' it is missing. For example, "Options" with table "Press" gives
    ''' "Options\ChildTableSettings_Press.xml".
    ''' </summary>
    Public Shared Function ComposeChildOptionsFile(tableName As String, ByVal tableDirectory As String) As String
        ' The test checks only for a backslash, and a table name is inserted as given. For
        ' example, "Options\" stays "Options\" and "Options" becomes "Options\". A Nothing
        ' directory throws here because EndsWith is called on it.
        tableDirectory = If(tableDirectory.EndsWith("\"), tableDirectory, tableDirectory & "\")
        Return tableDirectory & "ChildTableSettings_" & tableName & ".xml"
    End Function
    ''' <summary>
    ''' saves the dataset to the xml file to save state
    ''' </summary>
    ''' <param name="tableName">table name</param>
    ''' <param name="savePath">save directory</param>
    ''' <param name="dsOptions"></param>
    Public Shared Sub SaveChildTableOptions(tableName As String, savePath As String, dsOptions As DataSet)
        ' Creating the directory first lets WriteXml succeed on a first save into a folder that
        ' does not exist yet. CreateDirectory also creates any missing parent folders.
        If Not Directory.Exists(savePath) Then
            Directory.CreateDirectory(savePath)
        End If
        Dim sFileName = ComposeChildOptionsFile(tableName, savePath)

        ' WriteSchema writes the DataSet's schema ahead of the rows, so the file records its own
        ' table and column types along with the data.
        dsOptions.WriteXml(sFileName, XmlWriteMode.WriteSchema)
        'will create the file if it doesn't exist, if it does then bye-bye

    End Sub

    ''' <summary>
    ''' Loads the xml saved state to graph
    ''' </summary>
    ''' <param name="tableName">table name</param>
    ''' <param name="loadPath"></param>
    ''' <returns></returns>
    Public Shared Function LoadChildTableOptions(tableName As String, loadPath As String) As DataSet
        ' This stays Nothing when there is no settings file, and that is what the caller receives
        ' for a table that was never saved.
        Dim dsMyOptions As DataSet = Nothing
        Dim sFileName As String = ComposeChildOptionsFile(tableName, loadPath)
        If File.Exists(sFileName) Then
            dsMyOptions = New DataSet
            ' The schema defines a GraphOptionsDataset root. It holds a GraphOptions element with
            ' size, label, precision and parent column fields, plus a nested Series element with
            ' axis scaling, colour, font, column and label settings. Elements marked minOccurs 0
            ' may be absent, and the two parent column fields default to an empty string.
            Dim mySchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""GraphOptionsDataset"">    <xs:complexType>      <xs:sequence>        <xs:element name=""GraphOptions"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Height"" type=""xs:int"" />              <xs:element name=""Width"" type=""xs:int"" />              <xs:element name=""GraphLabel"" type=""xs:string"" />              <xs:element name=""ScalePrecision"" type=""xs:unsignedByte"" />              <xs:element name=""ParentSerialColumn"" type=""xs:string"" default="""" />              <xs:element name=""ParentModelColumn"" type=""xs:string"" default="""" />              <xs:element name=""Series"">                <xs:complexType>                  <xs:sequence>                    <xs:element minOccurs=""0"" name=""SeriesName"" type=""xs:string"" />                    <xs:element name=""AutoScaleX"" type=""xs:boolean"" />                    <xs:element name=""AutoScaleY"" type=""xs:boolean"" />                    <xs:element name=""Color"" type=""xs:int"" />                    <xs:element name=""PointSize"" type=""xs:int"" />                    <xs:element name=""LineSize"" type=""xs:unsignedByte"" />                    <xs:element name=""ConnectPoints"" type=""xs:boolean"" />                    <xs:element name=""YScaleMax"" type=""xs:int"" />                    <xs:element name=""YScaleMin"" type=""xs:int"" />                    <xs:element name=""XScaleMax"" type=""xs:int"" />                    <xs:element name=""XScaleMin"" type=""xs:int"" />                    <xs:element name=""PlotYAxis"" type=""xs:boolean"" />                    <xs:element name=""YAxisAlignment"" type=""xs:unsignedByte"" />                    <xs:element name=""XScaleLogarithmic"" type=""xs:boolean"" />                    <xs:element name=""YScaleLogarithmic"" type=""xs:boolean"" />                    <xs:element name=""FontFamily"" type=""xs:string"" />                    <xs:element name=""FontSize"" type=""xs:unsignedByte"" />                    <xs:element name=""FontStyle"" type=""xs:unsignedByte"" />                    <xs:element name=""XCol"" type=""xs:string"" />                    <xs:element name=""YCol"" type=""xs:string"" />                    <xs:element name=""SortCol"" type=""xs:string"" />                    <xs:element name=""SortDir"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""YLabelText"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""XLabelText"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""DisableYScale"" type=""xs:boolean"" />                    <xs:element minOccurs=""0"" name=""DisableXScale"" type=""xs:boolean"" />                    <xs:element minOccurs=""0"" name=""YScaleLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""XScaleLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""YLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""XLabelPosition"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
            ' Reading the schema before the data gives the columns their declared types, such as
            ' Integer for Height and Boolean for AutoScaleX, instead of plain strings. The nested
            ' Series element becomes a child table related to GraphOptions.
            dsMyOptions.ReadXmlSchema(New StringReader(mySchema))
            dsMyOptions.ReadXml(sFileName)
        End If

        Return dsMyOptions

    End Function

End Class
