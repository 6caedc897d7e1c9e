''' <summary>
''' Keeps a scheduled-task DataSet together with a data path and writes it back on save only when
''' its XML differs from the snapshot taken in the ScheduledTaskDataset setter, so that setter must
''' run before SaveData. Paths that start with HTTP in any case go to a remote PutFile endpoint, and
''' any other path goes through a backup-writing helper. After a successful write the snapshot is
''' refreshed and ScheduledTask_Dataset_Accepted is raised with the dataset and path. ProcessEvent
''' replaces the dataset without taking a new snapshot.
''' </summary>
Public Class AdministrationScheduledTask

    Private dsScheduledTasks As DataSet
    Private dsScheduledTasks_Original As DataSet
    Private sDataPath As String

    Private bChangingForm As Boolean = False

    Public Event ScheduledTask_Dataset_Accepted(ByVal sender As Object, ByVal dsScheduledTaskDataset As DataSet, ByVal sDataPath As String)

    Private cboSpawnStyle As ComboBox
    ''' <summary>
    ''' Lets code outside the class raise the accepted event with any dataset and path.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsScheduledTaskDataset As DataSet, ByVal sDataPath As String)
        RaiseEvent ScheduledTask_Dataset_Accepted(sender, dsScheduledTaskDataset, sDataPath)
    End Sub

    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsScheduledTaskDataset As DataSet, ByVal sDataPath As String)
        dsScheduledTasks = dsScheduledTaskDataset
        Me.sDataPath = sDataPath

    End Sub

    ''' <summary>
    ''' The operative path to the database
    ''' </summary>
    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Set the Scheduled Task dataset
    ''' </summary>
    Public Property ScheduledTaskDataset() As DataSet
        Get
            Return dsScheduledTasks
        End Get
        Set(ByVal Value As DataSet)
            dsScheduledTasks = Value

            ' The copy holds both structure and data, so later edits to the live dataset leave
            ' this snapshot unchanged for SaveData's comparison.
            dsScheduledTasks_Original = dsScheduledTasks.Copy
        End Set
    End Property

    Private Sub SaveData()
        'Performs Write Back of Scheduled Task Data to the Database or file system

        Dim bWriteData As Boolean = False

        'Write Scheduled Task Data
        If dsScheduledTasks.GetXml <> dsScheduledTasks_Original.GetXml Then
            ' Reached only when the serialized XML differs from the snapshot; an unchanged dataset
            ' writes nothing and raises no event.
            bWriteData = True
            ' The prefix check also matches https addresses.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim uriDataPath As New System.Uri(sDataPath)

                Dim sHost As String = uriDataPath.Host
                ' Uri.Port is an Integer; for an address with no explicit port it gives the scheme
                ' default, such as 80 for http.
                Dim sPort As String = uriDataPath.Port
                ' The temporary file exists only to build the BeltaDorFile and is deleted below
                ' whether or not the request succeeded.
                Dim sTempFile As String = System.IO.Path.GetTempFileName
                dsScheduledTasks.WriteXml(sTempFile)
                Dim nFile As New AlveZa.BeltaDorFile(sTempFile)
                nFile.Name = "ScheduledTask.xml"
                ' Only the scheme, host and port of the data path are kept.
                ' The whole file travels Base64-encoded in the query string.
                Dim sPutFileAddress As String = uriDataPath.Scheme & "://" & sHost & ":" & sPort & "/" & "PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(nFile)

                Dim dsWriteResponse As New DataSet
                Try
                    Dim xmlSettings As New System.Xml.XmlReaderSettings()
                    xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                    ' Opening the reader sends the request that performs the write, and the
                    ' server's XML reply is loaded into dsWriteResponse.
                    Using xmlResponse As System.Xml.XmlReader = System.Xml.XmlReader.Create(sPutFileAddress, xmlSettings)
                        dsWriteResponse.ReadXml(xmlResponse)
                    End Using
                    ' A reply with no table or row throws here and is handled by the Catch below
                    ' as a write failure.
                    If dsWriteResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        dsScheduledTasks_Original = dsScheduledTasks.Copy
                    Else
                        bWriteData = False
                        MsgBox("Failed to write Scheduled Task Dataset: " & dsWriteResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch exReg As Exception
                    bWriteData = False
                    MsgBox("Failed to write Scheduled Task Dataset: " & exReg.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                Try
                    ' A failed delete is ignored so it cannot hide the save result.
                    System.IO.File.Delete(sTempFile)
                Catch

                End Try
            Else
                'Write file to backup and to active location
                Try
                    ' The helper receives both the current and the original dataset.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "ScheduledTask.xml", dsScheduledTasks, dsScheduledTasks_Original)
                Catch exABW As Exception
                    MsgBox("Operation Aborted, Error saving Scheduled Task Backup Data: " & exABW.Message & vbNewLine & vbNewLine & exABW.StackTrace)
                    ' Returning skips the snapshot refresh and the event, so the next save still
                    ' sees the changes and tries again.
                    Return
                End Try

                dsScheduledTasks_Original = dsScheduledTasks.Copy

            End If

        End If

        ' The flag is cleared when the remote write fails, so listeners are notified only when the
        ' server accepts it.
        If bWriteData = True Then
            RaiseEvent ScheduledTask_Dataset_Accepted(Me, dsScheduledTasks, sDataPath)
        End If

    End Sub

    Private Sub AdministrationScheduledTask_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reports the form's caption to the analytics singleton each time the form loads.
        DataservAnalytics.Analytics.Instance.Form(Text)
    End Sub
End Class
