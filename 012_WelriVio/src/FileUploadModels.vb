Imports System.IO
Imports System.Windows.Input

Namespace Global.AlveZa.[Global].Models

    ''' <summary>
    ''' What a file-upload window is opened for: the files go to RootPath\StorageKey on the engine,
    ''' the browse dialog starts in DefaultBrowsePath, and AcknowledgeTag (when set) is written with
    ''' the number of files uploaded when the window closes.
    ''' </summary>
    Public Class FileUploadRequest
        Public Property StorageKey As String = ""
        Public Property RootPath As String = ""
        Public Property DefaultBrowsePath As String = ""
        Public Property AcknowledgeTag As String = ""
        Public Property FilePath As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal sStorageKey As String, ByVal sRootPath As String, ByVal sDefaultBrowsePath As String, ByVal sAcknowledgeTag As String)
            StorageKey = sStorageKey
            RootPath = sRootPath
            DefaultBrowsePath = sDefaultBrowsePath
            AcknowledgeTag = sAcknowledgeTag
        End Sub
    End Class

    ''' <summary>
    ''' One row of FileUploadConfiguration.xml (table FileUploadConfig): files uploaded for a row of
    ''' HistoryTable are kept under RootPath\(the row's HistoryKeyStatement field).
    ''' </summary>
    Public Class FileUploadConfiguration
        Public Property Name As String = ""
        Public Property Display As String = ""
        Public Property HistoryTable As String = ""
        Public Property HistoryKeyStatement As String = ""
        Public Property RootPath As String = ""
        Public Property DefaultBrowsePath As String = ""
        Public Property AllowUserInitiated As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal dr As DataRow)
            Name = Text(dr, "Name")
            Display = Text(dr, "Display")
            HistoryTable = Text(dr, "HistoryTable")
            HistoryKeyStatement = Text(dr, "HistoryKeyStatement")
            RootPath = Text(dr, "RootPath")
            DefaultBrowsePath = Text(dr, "DefaultBrowsePath")
            If dr.Table.Columns.Contains("AllowUserInitiated") AndAlso Not IsDBNull(dr("AllowUserInitiated")) Then AllowUserInitiated = CBool(dr("AllowUserInitiated"))
        End Sub

        Private Shared Function Text(ByVal dr As DataRow, ByVal sColumn As String) As String
            If Not dr.Table.Columns.Contains(sColumn) OrElse IsDBNull(dr(sColumn)) Then Return ""
            Return dr(sColumn).ToString
        End Function

        ''' <summary>A new FileUploadConfig row (of a table read from the file's schema) holding this configuration.</summary>
        Public Function ToDataRow() As DataRow
            Dim ds As New DataSet
            ds.ReadXmlSchema(New StringReader(AlveZa.Files.GetSchema(AlveZa.Files.FILEUPLOADCONFIGURATION)))
            Dim dr As DataRow = ds.Tables("FileUploadConfig").NewRow
            dr("Name") = Name
            dr("Display") = Display
            dr("HistoryTable") = HistoryTable
            dr("HistoryKeyStatement") = HistoryKeyStatement
            dr("RootPath") = RootPath
            dr("DefaultBrowsePath") = DefaultBrowsePath
            dr("AllowUserInitiated") = AllowUserInitiated
            Return dr
        End Function
    End Class

    ''' <summary>A file uploaded for an output row, listed in the row's details; ViewCommand opens it.</summary>
    Public Class FileUploadFileMetaData
        Public Property EnginePath As String = ""
        Public Property FileName As String = ""
        Public Property ViewCommand As ICommand
    End Class

    ''' <summary>A unit report saved on the engine for a serial, listed in the row's details; ViewCommand opens it.</summary>
    Public Class UnitReportMetaData
        Public Property FileName As String = ""
        Public Property CreationDate As Date
        Public Property ReportSerial As String = ""
        Public Property EnginePath As String = ""
        Public Property ViewCommand As ICommand
    End Class

End Namespace
