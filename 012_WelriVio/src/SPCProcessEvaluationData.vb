' Builds, for one data system, a map from process name to that process's recipe and output data.
' The constructor stores the system, takes the process list from DorsaTia.DorsaTia.GetInstance and
' calls GetData at once, so ProcessData is already filled when the object is returned. GetData
' walks the processes tied to the system and loads each recipe and output table's DataSet once. It
' then wraps both DataSets with table metadata in an SPCProcessEvaluation_StationProcess, which
' copies the output table's identifier field names when it is built and serves them read-only.
Imports System.Data
Imports AlveZa.FenbeTro

Public Class SPCProcessEvaluationData

    Private mySystem As DorsaTia.DataservSystem
    Private allProcesses As DorsaTia.NotifiableCollection(Of DorsaTia.Process)
    Private sCurrentDirectory As String = ""

#Region "Properties"

    ''' <summary>
    ''' Keyed by process name and filled only by GetData; the property returns this same dictionary
    ''' instance, so a caller that changes it changes this object's data.
    ''' </summary>
    Private StationProcessData As New Dictionary(Of String, SPCProcessEvaluation_StationProcess)
    Public ReadOnly Property ProcessData() As Dictionary(Of String, SPCProcessEvaluation_StationProcess)
        Get
            Return StationProcessData
        End Get
    End Property

#End Region

    Public Sub New(ByVal sys As DorsaTia.DataservSystem, ByVal PC As DorsaTia.NotifiableCollection(Of DorsaTia.Process))
        mySystem = sys
        allProcesses = DorsaTia.DorsaTia.GetInstance.Processes
        GetData()
    End Sub

    Private Sub GetData()
        ' Cache of loaded DataSets by table name, local to one GetData call, so a table shared by
        ' several processes, or used as both recipe and output table, is fetched once and the same
        ' DataSet is reused.
        Dim dictTableData As New Dictionary(Of String, DataSet)
        For Each pproc As DorsaTia.Process In allProcesses

            ' Only processes whose ProcessSystems entry for this system's GUID is not Nothing are
            ' evaluated; the rest are skipped.
            If pproc.ProcessSystems(mySystem.GUID) IsNot Nothing Then
                Dim sysproc As DorsaTia.ProcessSystem = pproc.ProcessSystems(mySystem.GUID)
                Dim dsRecipe As DataSet = Nothing
                Dim dsOutput As DataSet = Nothing

                ' Recipe Table Definition
                If Not dictTableData.ContainsKey(sysproc.RecipeTable) Then
                    ' A failed load is written to the console and leaves dsRecipe as Nothing;
                    ' nothing is cached, so the next process that names the same table tries to
                    ' load it again.
                    Try
                        dsRecipe = mySystem.SystemData(sysproc.RecipeTable).DataSet
                        dictTableData.Add(sysproc.RecipeTable, dsRecipe)
                    Catch ex As Exception
                        Console.WriteLine("Failed to load recipe data for process " & pproc.Name)
                    End Try
                Else
                    dsRecipe = dictTableData(sysproc.RecipeTable)
                End If

                ' Output Table Definition
                If Not dictTableData.ContainsKey(sysproc.OutputTable) Then
                    Try
                        dsOutput = mySystem.SystemData(sysproc.OutputTable).DataSet
                        dictTableData.Add(sysproc.OutputTable, dsOutput)
                    Catch ex As Exception
                        Console.WriteLine("Failed to load output data for process " & pproc.Name)
                    End Try
                Else
                    dsOutput = dictTableData(sysproc.OutputTable)
                End If

                ' A process is added only when both DataSets loaded; otherwise it is left out of
                ' ProcessData with no error raised.
                If dsRecipe IsNot Nothing AndAlso dsOutput IsNot Nothing Then
                    Dim pData As New SPCProcessEvaluation_StationProcess(dsRecipe, dsOutput, mySystem.Tables, sysproc.OutputTable, sysproc.RecipeTable, sysproc.RecipeModelField)
                    ' Dictionary.Add throws ArgumentException if two processes share a name, and
                    ' nothing here catches it, so it escapes the constructor.
                    StationProcessData.Add(pproc.Name, pData)
                End If

            End If

        Next
    End Sub

End Class

Public Class SPCProcessEvaluation_StationProcess
    Private dsRecipe As DataSet
    Private dsOutput As DataSet
    Private tcTables As TableCollection
    Private sOutputTableName As String

    ' Identifier Fields
    Private sOutputCodeField As String
    Private sOutputDateField As String
    Private sOutputSerialField As String
    Private sOutputModelField As String
    Private sRecipeModelField As String
    Private sRecipeTable As String

    Public Sub New(ByVal dsRecipe As DataSet, ByVal dsOutput As DataSet, ByVal allTables As TableCollection, ByVal sOutputTableName As String, ByVal sRecipeTable As String, ByVal sRecipeModelField As String)
        Me.dsRecipe = dsRecipe
        Me.dsOutput = dsOutput
        tcTables = allTables
        Me.sOutputTableName = sOutputTableName

        ' The output table's identifier field names are read once here, so the properties below do
        ' not follow later changes to that Table's field settings.
        Dim tblOutput As Table = allTables(sOutputTableName)

        sOutputCodeField = tblOutput.CodeField
        sOutputDateField = tblOutput.DateField
        sOutputSerialField = tblOutput.SerialField
        sOutputModelField = tblOutput.ModelField
        Me.sRecipeModelField = sRecipeModelField
        Me.sRecipeTable = sRecipeTable
    End Sub

    ''' <summary>
    ''' Returns the Display text of the field in the named table, or the field name with an asterisk
    ''' in front when any step of the lookup throws; for example, a missing field "Temp" gives
    ''' "*Temp".
    ''' </summary>
    Public Function GetFieldDescriptionByTableAndField(ByVal sTable As String, ByVal sField As String) As String
        Dim result As String = "*" & sField

        Try
            result = tcTables(sTable).Fields(sField).Display

        Catch ex As Exception

        End Try

        Return result
    End Function

    Public ReadOnly Property OutputTableName As String
        Get
            Return sOutputTableName
        End Get
    End Property

    Public ReadOnly Property RecipeTable As String
        Get
            Return sRecipeTable
        End Get
    End Property

    Public ReadOnly Property RecipeModelField As String
        Get
            Return sRecipeModelField
        End Get
    End Property

    Public ReadOnly Property OutputModelField As String
        Get
            Return sOutputModelField
        End Get
    End Property

    Public ReadOnly Property OutputSerialField As String
        Get
            Return sOutputSerialField
        End Get
    End Property

    Public ReadOnly Property OutputDateField As String
        Get
            Return sOutputDateField
        End Get
    End Property

    Public ReadOnly Property OutputCodeField As String
        Get
            Return sOutputCodeField
        End Get
    End Property

    Public ReadOnly Property Tables As TableCollection
        Get
            Return tcTables
        End Get
    End Property

    Public ReadOnly Property RecipeDataSet As DataSet
        Get
            Return dsRecipe
        End Get
    End Property

    Public ReadOnly Property OutputDataSet As DataSet
        Get
            Return dsOutput
        End Get
    End Property
End Class
