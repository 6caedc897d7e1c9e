' Lets a user look up a unit by serial number on a remote engine over HTTP, shows the returned
' history in a hosted WPF control, and builds a report from a chosen file template. All shared
' state lives in the nested UnitReportData object. The WinForms controls bind to it through
' DataBindings, the WPF control uses it as its DataContext, and its PropertyChanged events drive
' Handler_PropertyChanged. That handler rebuilds the report fields whenever templates, history or
' the selected template change. Network calls run on Task.Run threads, so the data objects pass
' each change notification back to the form's UI thread through its Invoke before any binding or
' handler sees it.
Imports AlveZa
Imports WelriVio

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Collections.Generic
Imports System.Collections.Concurrent
Imports System.IO

Public Class UnitReport
    ''' <summary>
    ''' The constructor overwrites these defaults. They form every request URL and also name the
    ''' local folder where returned files are saved.
    ''' </summary>
    Private sHost As String = "localhost"
    Private iPort As Integer = 19336

    ''' <summary>
    ''' Created in a field initializer with the form as parent, before InitializeComponent runs. The
    ''' constructor only stores that reference, and it is used later to marshal notifications onto
    ''' the UI thread.
    ''' </summary>
    Private _upd As New UnitReportData(Me)

    ''' <summary>
    ''' These exact strings are added to and removed from UserNotices by value.
    ''' ObservableCollection.Remove drops the first equal string, so Add and Remove must use the
    ''' same text.
    ''' </summary>
    Private userprompt_search As String = "Search for a Serial Number to Continue."
    Private userprompt_nodatareturned As String = "No data returned from search."

#Region "Initialization"

    ''' <summary>
    ''' The host and port replace the defaults above. A non-empty InitialSearch is only stored here;
    ''' the search itself runs in the Shown handler, once the bindings exist.
    ''' </summary>
    Public Sub New(ByVal Host As String, ByVal Port As Integer, Optional ByVal InitialSearch As String = "")
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        sHost = Host
        iPort = Port

        ' When InitialSearch is Nothing or empty, SearchSerial keeps its "" default, so Shown
        ' performs no automatic search.
        If Not String.IsNullOrEmpty(InitialSearch) Then
            _upd.SearchSerial = InitialSearch
        End If
    End Sub

    Private Sub UnitReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The WPF control gets the same _upd instance as the WinForms bindings, so both UI layers
        ' read and write one state object.
        Dim wpf_ctrl As New WPF_UnitReport With {.DataContext = _upd}

        Me.WPF_UnitReport.Child = wpf_ctrl

        ' Add Bindings if data object is located on the parent.
        ' If parent does not automatically share 'data' with the child UI[user controls] then these events should be added here.
        AddHandler Me._upd.PropertyChanged, New PropertyChangedEventHandler(AddressOf Handler_PropertyChanged)


        ' OnPropertyChanged update mode pushes every keystroke into SearchSerial rather than
        ' waiting for the textbox to lose focus.
        Me.UnitSerialSearchTB.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me._upd, "SearchSerial", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        ' Visibility and text are bound to separate properties. ReportError sets only ErrorText,
        ' and ErrorVisible is driven by the SearchSerial setter.
        Me.ErrorLabel.DataBindings.Add(New System.Windows.Forms.Binding("Visible", Me._upd, "ErrorVisible"))
        Me.ErrorLabel.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me._upd, "ErrorText"))
        ' The button follows SearchEnabled, which the click handler turns off and back on around
        ' each search.
        Me.UnitSerialSearchButton.DataBindings.Add(New System.Windows.Forms.Binding("Enabled", Me._upd, "SearchEnabled"))

        'WPF Formatting Work-Around since not data-bound.
        Dim execute As Action(Of Object) = AddressOf SubmitCommand_Execute
        ' The RelayCommand is built from the execute action alone, so no can-execute predicate is
        ' supplied here. Submitting therefore starts Request_OnDemandFileTemplate on a background
        ' task.
        Me._upd.SubmitCommand = New RelayCommand(execute)

        ' Add Notice(s) : Tool-tips (e.g.: "Form has valid Data")
        Me._upd.UserNotices.Add(Me.userprompt_search)

        ' Runs after the handler is attached, so the AllTemplates change raised by the template
        ' fetch reaches Handler_PropertyChanged and fills the report fields.
        Me.Process_InitialDataRequests()
    End Sub
    ''' <summary>
    ''' Shown fires after Load, so the bindings and command are already in place when a serial
    ''' passed to the constructor triggers the search.
    ''' </summary>
    Private Sub UnitReport_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Not String.IsNullOrEmpty(Me._upd.SearchSerial) Then
            Me.UnitSerialSearchButton_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The search runs on a thread-pool thread. SearchEnabled is set to False before the request
    ''' and True after it, and each setter marshals its notification back through the form's Invoke.
    ''' </summary>
    Private Sub UnitSerialSearchButton_Click(sender As Object, e As EventArgs) Handles UnitSerialSearchButton.Click
        Task.Run(Sub()
                     Me._upd.SearchEnabled = False
                     Me.Request_UnitInfoFromEngine(Me.UnitSerialSearchTB.Text)
                     Me._upd.SearchEnabled = True
                 End Sub)
    End Sub
#End Region


#Region "Requests"
    ''' <summary>
    ''' The template fetch is started and not awaited, so the form becomes usable while the
    ''' templates load.
    ''' </summary>
    Private Sub Process_InitialDataRequests()
        ' Commands
        Task.Run(Sub()
                     Me.Request_AllTemplates()
                 End Sub)

        ' WPF Sub-Items auto load when added to DP.
    End Sub

    ''' <summary>
    ''' Builds a GET line such as "GET
    ''' /ProcessOnDemandFileTemplate?TemplateDesc=T1&amp;StorageKey=SN5&amp;RequestType=StoreAndReturn&amp;A=1&amp;B=2&amp;A&amp;".
    ''' Here fields A=1 (disabled) and B=2 are appended as "id=value&amp;", followed by the
    ''' comma-joined disabled ids and a trailing "&amp;". Values are inserted as they are.
    ''' </summary>
    Private Sub Request_OnDemandFileTemplate()
        Dim userprompt As String = String.Format("Requesting Report for: {0}", Me._upd.DataUnitSerial)

        Try
            Dim strCommand As New System.Text.StringBuilder
            Dim result As BeltaDorFile
            Dim sourceFile As String = Nothing

            ' Build Base Command
            strCommand.Append(String.Format("GET /ProcessOnDemandFileTemplate?TemplateDesc={0}&StorageKey={1}&RequestType=StoreAndReturn&", Me._upd.SelectedTemplateDesc, Me._upd.DataUnitSerial))

            ' Append Users Overrides
            Dim DisabledReportFieldIdList As List(Of String) = New List(Of String)

            ' Looks up the dictionary by SelectedTemplateDesc. A description with no entry throws
            ' KeyNotFoundException, which the Catch rethrows into the background task.
            For Each RF As ReportField In Me._upd.ReportFieldCollectionDic(Me._upd.SelectedTemplateDesc).Values
                strCommand.Append(String.Format("{0}={1}&", RF.DestinationIdentifier, RF.Value))
                If RF.IsDsiabled Then DisabledReportFieldIdList.Add(RF.DestinationIdentifier)
            Next

            ' With no disabled fields, String.Join returns an empty string and only "&" is
            ' appended.
            strCommand.Append(String.Format("{0}&", String.Join(",", DisabledReportFieldIdList)))


            ' The notice stays visible for the whole request and is removed in the Finally block
            ' even when an exception escapes.
            Me._upd.UserNotices.Add(userprompt)
            ' The BeltaDorFile variable is passed to a ByRef Object parameter, so VB converts the
            ' value back when the call returns. The file is saved, and then opened, only when
            ' Request_Process reports success.
            If Request_Process(strCommand.ToString, result) Then
                sourceFile = Process_FileSave(result)
                If Not String.IsNullOrEmpty(sourceFile) Then Process_OpenFile(sourceFile)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            Me._upd.UserNotices.Remove(userprompt)
        End Try
    End Sub
    ''' <summary>
    ''' Saves under BaseDirectory\Files\host_port and prefixes the file name with its parent
    ''' folder's name. For example, a Name of "C:\Out\Unit\rep.docx" saved from the default server
    ''' becomes "Files\localhost_19336\Unit_rep.docx".
    ''' </summary>
    Private Function Process_FileSave(ByVal dsFile As BeltaDorFile, Optional ByVal open As Boolean = True) As String
        Dim serverSolutionDir As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", Me.sHost & "_" & Me.iPort)

        ' CreateDirectory also creates any missing intermediate folders, such as "Files" itself.
        If Not IO.Directory.Exists(serverSolutionDir) Then
            IO.Directory.CreateDirectory(serverSolutionDir)
        End If

        Dim saveTo As String = ""
        Try
            ' saveTo is assigned before Save runs, so when Save throws the path is still returned
            ' after the error is reported. Process_OpenFile's existence check decides whether
            ' anything is opened.
            saveTo = IO.Path.Combine(serverSolutionDir, String.Format("{0}_{1}", IO.Path.GetFileName(IO.Path.GetDirectoryName(dsFile.Name)), IO.Path.GetFileName(dsFile.Name)))
            dsFile.Save(saveTo)
        Catch ex As Exception
            Me.ReportError(String.Format("Could not save file. Due to '{0}'.", ex.Message))
        End Try
        Return saveTo
    End Function
    ''' <summary>
    ''' Passes a file path to Process.Start so that the system's associated application opens it. A
    ''' path that does not exist is silently skipped.
    ''' </summary>
    Private Sub Process_OpenFile(ByVal path As String)
        If IO.File.Exists(path) Then
            Process.Start(path)
        End If
    End Sub

    ''' <summary>
    ''' Sends "GET /GetAllUnitInfo?SerialNumber=&lt;text&gt;". On success HistoryData is set first,
    ''' which re-parses every report field against the new data. DataUnitSerial is set after that,
    ''' which clears the search prompt and re-evaluates CanSubmit.
    ''' </summary>
    Private Sub Request_UnitInfoFromEngine(ByVal searchString As String)
        Dim result As System.Data.DataSet = Nothing
        Dim userprompt As String = String.Format("Requesting Unit Date for: {0}", searchString)
        Try
            Me._upd.UserNotices.Add(userprompt)
            If Request_Process(String.Format("GET /GetAllUnitInfo?SerialNumber={0}", searchString), result) Then
                Me._upd.HistoryData = result
                Me._upd.DataUnitSerial = searchString

                ' Checked after HistoryData is stored, because the check reads it back from _upd.
                Me.ValidateHistoryData()
            End If
        Catch ex As Exception
            Throw ex
        Finally
            Me._upd.UserNotices.Remove(userprompt)
        End Try
    End Sub

    ''' <summary>
    ''' containsData turns True when any table has at least one row. A Nothing DataSet, or one whose
    ''' tables are all empty, counts as no data.
    ''' </summary>
    Private Sub ValidateHistoryData()
        Dim containsData As Boolean = False
        If Me._upd.HistoryData IsNot Nothing Then
            For Each tbl As DataTable In Me._upd.HistoryData.Tables
                If tbl.Rows.Count > 0 Then containsData = True
            Next
        End If

        ' Add does not check for an existing copy, so each consecutive empty search adds the
        ' notice again, and one later Remove takes away only one copy.
        If Not containsData Then
            Me._upd.UserNotices.Add(Me.userprompt_nodatareturned)
        Else
            Me._upd.UserNotices.Remove(Me.userprompt_nodatareturned)
        End If
    End Sub

    ''' <summary>
    ''' The schema is loaded before the data so that columns get their declared int and boolean
    ''' types. The nested elements become FileTemplate, TemplateMapping and ChildTableMapping
    ''' tables, linked by the FileTemplate_Id columns that ADO.NET generates for nested relations.
    ''' </summary>
    Private Sub Request_AllTemplates()
        Dim result As New DataSet
        result.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>            <xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">               <xs:element name=""BELTADORFILETEMPLATES"">                 <xs:complexType>                   <xs:sequence>                     <xs:element name=""FileTemplate"">                       <xs:complexType>                         <xs:sequence>                           <xs:element name=""TemplateType"" type=""xs:int"" />                           <xs:element name=""TemplateFilePath"" type=""xs:string"" />                           <xs:element name=""Description"" type=""xs:string"" />                           <xs:element name=""TemplateDestinationPath"" type=""xs:string"" />                          <xs:element name=""ReadSchema"" type=""xs:boolean"" />                           <xs:element name=""WriteSchema"" type=""xs:boolean"" />                           <xs:element minOccurs=""0"" name=""WordOutputFormat"" type=""xs:int"" />                           <xs:element minOccurs=""0"" name=""PrinterName"" type=""xs:string"" />                           <xs:element minOccurs=""0"" name=""Printed"" type=""xs:boolean"" />                           <xs:element minOccurs=""0"" name=""PrintConditional"" type=""xs:string"" />                           <xs:element default=""0"" name=""AvailableAsUnitReport"" type=""xs:boolean"" />                           <xs:element name=""TemplateMapping"">                             <xs:complexType>                               <xs:sequence>                                 <xs:element name=""Source"" type=""xs:string"" />                                 <xs:element name=""DestinationIdentifier"" type=""xs:string"" />                                 <xs:element name=""DestinationIndex"" type=""xs:int"" />                                 <xs:element name=""Destination"" type=""xs:string"" />                                 <xs:element name=""SampleValue"" type=""xs:string"" />                                 <xs:element minOccurs=""0"" name=""DecimalPlaces"" type=""xs:int"" />                                 <xs:element default=""0"" name=""CanDisable"" type=""xs:boolean"" />                                 <xs:element default=""0"" name=""CanUserOverride"" type=""xs:boolean"" />                               </xs:sequence>                             </xs:complexType>                           </xs:element>                           <xs:element name=""ChildTableMapping"">                             <xs:complexType>                               <xs:sequence>                                 <xs:element name=""ChildTable"" type=""xs:string"" />                                 <xs:element name=""ChildTableLinkField"" type=""xs:string"" />                                 <xs:element name=""CircuitIDTag"" type=""xs:string"" />                                 <xs:element name=""GraphOptionsFile"" type=""xs:string"" />                                 <xs:element name=""OverrideHeight"" type=""xs:int"" />                                 <xs:element name=""OverrideWidth"" type=""xs:int"" />                                 <xs:element name=""ImageTitle"" type=""xs:string"" />                               </xs:sequence>                             </xs:complexType>                           </xs:element>                         </xs:sequence>                       </xs:complexType>                     </xs:element>                   </xs:sequence>                 </xs:complexType>               </xs:element>             </xs:schema>"))
        ' The path is sent to the server exactly as written. AllTemplates is set only on success,
        ' so after a failed fetch it stays Nothing and Update_ReportFields does nothing.
        If Me.Request_XMLFile("%%SPECIAL::CONFIGURATIONDATAPATH%%FileTemplate.xml", result) Then
            Me._upd.AllTemplates = result
        End If
    End Sub

#End Region

    ' Generic Requests:
    Private Function Request_XMLFile(ByVal path As String, ByRef ResultObject As DataSet) As Boolean
        ' Reads XML over HTTP into the caller's DataSet, or into a new one when the caller passes
        ' Nothing, so a schema loaded beforehand shapes the result. Returns False and reports the
        ' error when reading fails.
        Dim result As Boolean = True

        Dim userprompt As String = String.Format("Requesting File: {0}", path)

        Dim src As DataSet
        If ResultObject Is Nothing Then
            src = New DataSet()
        Else
            src = CType(ResultObject, DataSet)
        End If

        Try
            Me._upd.UserNotices.Add(userprompt)
            src.ReadXml(String.Format("http://{0}:{1}/{2}", sHost, iPort, path))
        Catch ex As Exception
            result = False
            Me.ReportError(String.Format("Request XML of '{0}' returned error: '{1}'", path, ex.Message))
        Finally
            Me._upd.UserNotices.Remove(userprompt)
        End Try

        ' ResultObject is replaced with a copy even after a failure, so the caller receives
        ' whatever was read before the error. The DataSet it passed in is no longer the one it
        ' holds.
        ResultObject = src.Copy

        Return result
    End Function

    ''' <summary>
    ''' Reads the engine's response envelope into a DataSet typed by this schema, using the AlveZa
    ''' extension with the host, port, command and 10000. The ObjectData payload is then decoded
    ''' according to ObjectClass.
    ''' </summary>
    Private Function Request_Process(ByVal command As String, ByRef ResultObject As Object) As Boolean
        Dim result As Boolean = True

        Dim src As New DataSet
        src.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        AlveZa.Extensions.ReadBeltadorEngineXML(src, sHost, iPort, command, 10000)

        Try
            ' ResponseStatus 1 means success. The "RESPONSE" lookup finds the schema's "Response"
            ' table because DataTableCollection falls back to a case-insensitive match. A response
            ' with no rows throws at Rows(0) and lands in the Catch as "Request Failed".
            If src.Tables("RESPONSE").Rows(0).Item("ResponseStatus") = 1 Then
                ' DataSet and BeltaDorFile payloads are base64 and are decompressed first when
                ' ObjectCompressed is True. String payloads are returned raw. Any other class name
                ' is shown in a message box, and the function still returns True with ResultObject
                ' unchanged.
                Select Case src.Tables("RESPONSE").Rows(0).Item("ObjectClass") 'Processes a response to determine the command result
                    Case "System.DataSet", "AlveZa.BeltaDorFile"
                        If CBool(src.Tables("RESPONSE").Rows(0).Item("ObjectCompressed")) Then
                            ResultObject = AlveZa.Global.Functions.DeserializeCompressedObjectFromBase64(CStr(src.Tables("RESPONSE").Rows(0).Item("ObjectData")))
                        Else
                            ResultObject = AlveZa.Global.Functions.DeserializeFromBase64(CStr(src.Tables("RESPONSE").Rows(0).Item("ObjectData")))
                        End If
                    Case "System.String"
                        ResultObject = src.Tables("RESPONSE").Rows(0)("ObjectData")
                    Case Else
                        MessageBox.Show(CStr(src.Tables("RESPONSE").Rows(0).Item("ObjectClass")))
                End Select
            Else
                result = False
                ' Any status other than 1 reports ObjectData as the error text and returns False.
                ReportError(String.Format("Bad Response: {0}", src.Tables("RESPONSE").Rows(0)("ObjectData")))
            End If
        Catch Ex As Exception
            result = False
            ReportError(String.Format("Request Failed: {0}", Ex.Message))
        End Try

        Return result
    End Function

#Region "Handler Functions"
    'Handles Any Errors Produced While Performing Functions (error provided via string)
    Private Sub ReportError(ByVal ErrorMessage As String)
        ' Only the text changes here. Whether the label is visible depends on ErrorVisible.
        Me._upd.ErrorText = ErrorMessage
    End Sub
    Private Sub ClearError()
        ' Sets the text to empty and leaves ErrorVisible unchanged.
        Me._upd.ErrorText = ""
    End Sub

    ' Sub Commands(s)
    Private Sub SubmitCommand_Execute(ByVal sender As Object)
        ' The report request runs off the UI thread. An exception it rethrows ends up in the
        ' returned Task, which is not observed here.
        Task.Run(AddressOf Me.Request_OnDemandFileTemplate)
    End Sub

    ' Sub Command(s)
    Private Sub Handler_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        ' Raised on the UI thread whenever InvokePropertyChanged marshalled the notification. The
        ' handler dispatches on the property name.
        If e IsNot Nothing Then
            Select Case e.PropertyName
                Case "DataUnitSerial"
                    If Not String.IsNullOrEmpty(Me._upd.DataUnitSerial) Then
                        ' The search prompt is removed once a non-empty serial has been loaded.
                        ' Nothing in this form adds it back.
                        Me._upd.UserNotices.Remove(Me.userprompt_search)
                    End If

                Case "SelectedTemplate"
                    ' Starts a chain: setting SelectedTemplateDesc raises its own notification,
                    ' which leads to Update_SelectedReportFields.
                    Me.Update_TemplateMappingRows()

                Case "AllTemplates"
                    ' Rebuilds fields for every template as soon as templates arrive, so even
                    ' before any search TABLE sources show "NO DATA".
                    Me.Update_ReportFields()

                Case "SelectedTemplateDesc"
                    Me.Update_SelectedReportFields()

                Case "HistoryData"
                    ' A new history result can change every TABLE-sourced value, so the whole
                    ' field set is recalculated.
                    Me.Update_ReportFields()

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Filters TemplateMapping with an expression such as "FileTemplate_Id=3" to get the chosen
    ''' template's rows. A cleared selection sets the description to "", which makes CanSubmit False
    ''' and SelectedReportFields Nothing.
    ''' </summary>
    Private Sub Update_TemplateMappingRows()
        If Me._upd.SelectedTemplate IsNot Nothing AndAlso Me._upd.SelectedTemplate.Row IsNot Nothing Then
            Dim Mapping As DataRow() = Me._upd.AllTemplates.Tables("TemplateMapping").Select(String.Format("FileTemplate_Id={0}", Me._upd.SelectedTemplate.Row.Item("FileTemplate_Id")))
            Me._upd.TemplateMappings = Mapping

            Me._upd.SelectedTemplateDesc = CStr(Me._upd.SelectedTemplate.Row.Item("Description"))
        Else
            Me._upd.TemplateMappings = Nothing
            Me._upd.SelectedTemplateDesc = ""
        End If
    End Sub

    ''' <summary>
    ''' Ensures one inner dictionary per template Description and one ReportField per
    ''' DestinationIdentifier. Existing ReportField objects are reused and updated in place, so
    ''' bound UI keeps its references, and entries are never removed. IsOverride and IsDsiabled are
    ''' left alone, but Value is recalculated from Source each time.
    ''' </summary>
    Private Sub Update_ReportFields()
        If Me._upd.AllTemplates IsNot Nothing Then
            For Each templateRow As DataRow In Me._upd.AllTemplates.Tables("FileTemplate").Rows
                ' Templates that share a Description share one inner dictionary, so their mappings
                ' merge by identifier.
                If Not Me._upd.ReportFieldCollectionDic.ContainsKey(CStr(templateRow.Item("Description"))) Then
                    Me._upd.ReportFieldCollectionDic.Add(CStr(templateRow.Item("Description")), New ObservableDictionary(Of String, ReportField))
                End If

                Dim Mapping As DataRow() = Me._upd.AllTemplates.Tables("TemplateMapping").Select(String.Format("FileTemplate_Id={0}", templateRow.Item("FileTemplate_Id")))

                For Each TM As DataRow In Mapping
                    If Not Me._upd.ReportFieldCollectionDic(CStr(templateRow.Item("Description"))).ContainsKey(CStr(TM.Item("DestinationIdentifier"))) Then
                        ' The form is passed as parent so the field can marshal its own
                        ' notifications onto the UI thread.
                        Me._upd.ReportFieldCollectionDic(CStr(templateRow.Item("Description"))).Add(CStr(TM.Item("DestinationIdentifier")), New ReportField(Me))
                    End If

                    With Me._upd.ReportFieldCollectionDic(CStr(templateRow.Item("Description"))).Item(CStr(TM.Item("DestinationIdentifier")))
                        .DestinationIdentifier = CStr(TM.Item("DestinationIdentifier"))
                        .CanDisable = CBool(TM.Item("CanDisable"))
                        .CanOverride = CBool(TM.Item("CanUserOverride"))
                        .Value = Me.Parse_ReportFieldValue(CStr(TM.Item("Source")))
                    End With
                Next
            Next
        End If
    End Sub
    Private Sub Update_SelectedReportFields()
        ' Stores an array snapshot of the selected template's fields. Fields added to the
        ' dictionary later appear only after the description changes again, though value updates
        ' still show because the same objects are shared.
        If Me._upd.ReportFieldCollectionDic IsNot Nothing AndAlso Me._upd.ReportFieldCollectionDic.ContainsKey(Me._upd.SelectedTemplateDesc) Then
            Me._upd.SelectedReportFields = Me._upd.ReportFieldCollectionDic(Me._upd.SelectedTemplateDesc).Values.ToArray
        Else
            Me._upd.SelectedReportFields = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Resolves a mapping Source. "USER::x" and "LITERAL::x" yield "x". "TABLE::Units::k::Model"
    ''' yields column Model of the first row of table Units, with parts(2) unused. A string without
    ''' "::" is returned unchanged, and an unrecognised prefix yields "". Prefixes match in any
    ''' case.
    ''' </summary>
    Private Function Parse_ReportFieldValue(ByVal source As String) As String
        Dim result As String = ""

        If source.Contains("::") Then
            Dim parts() As String = source.Split(New String() {"::"}, StringSplitOptions.None)

            Select Case parts(0).ToUpper
                Case "USER".ToUpper, "LITERAL".ToUpper
                    result = parts(1)
                Case "TABLE".ToUpper
                    ' TABLE sources need at least four parts. "NO DATA" is returned when the
                    ' history is absent, the table is missing or empty, or the column does not
                    ' exist.
                    If Me._upd.HistoryData IsNot Nothing AndAlso Me._upd.HistoryData.Tables.Contains(parts(1)) AndAlso Me._upd.HistoryData.Tables(parts(1)).Rows.Count > 0 AndAlso Me._upd.HistoryData.Tables(parts(1)).Columns.Contains(parts(3)) Then
                        result = CStr(Me._upd.HistoryData.Tables(parts(1)).Rows(0).Item(parts(3)))
                    Else
                        result = "NO DATA"
                    End If
            End Select
        Else
            result = source
        End If

        Return result
    End Function

    ' Sub Classes
    Private Class UnitReportData
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Held as Object, so the InvokeRequired and Invoke calls below are late-bound and resolved
        ''' against the form at run time.
        ''' </summary>
        Dim parent As Object = Nothing
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Private Sub NotifyPropertyChanged(ByVal prop As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
        End Sub
        ''' <summary>
        ''' When the parent reports InvokeRequired, the event is raised through Invoke on the UI
        ''' thread, and the background caller waits until the handlers finish. Without a parent, or
        ''' already on that thread, the event is raised directly.
        ''' </summary>
        Private Sub InvokePropertyChanged(ByVal prop As String)
            If parent IsNot Nothing Then
                If CBool(parent.invokerequired) Then
                    parent.invoke(Sub()
                                      Me.NotifyPropertyChanged(prop)
                                  End Sub)
                Else
                    Me.NotifyPropertyChanged(prop)
                End If
            Else
                Me.NotifyPropertyChanged(prop)
            End If
        End Sub


        ''' <summary>
        ''' Backing fields for UI state. The setters raise change notifications only through
        ''' InvokePropertyChanged.
        ''' </summary>
        Private _SearchSerial As String = ""
        Private _ErrorVisible As Boolean = False
        Private _ErrorText As String = ""
        Private _SearchEnabled As Boolean = True

        ' Business Data
        Private _DataUnitSerial As String = ""
        Private _HistoryData As DataSet = Nothing
        Private _SelectedTable As DataTable = Nothing

        Private _AllTemplates As DataSet = Nothing
        Private _SelectedTemplate As DataRowView = Nothing
        Private _SelectedTemplateDesc As String = ""
        Private _TemplateMappings As DataRow() = Nothing

        ''' <summary>
        ''' Outer key is the template Description, and the inner key is the mapping's
        ''' DestinationIdentifier.
        ''' </summary>
        Private _ReportFieldCollectionDic As New ObservableDictionary(Of String, ObservableDictionary(Of String, ReportField))
        Private _SelectedReportFields As ReportField() = Nothing

        ''' <summary>
        ''' Adding or removing items raises ObservableCollection's own events on the calling thread.
        ''' Only replacing the whole collection goes through InvokePropertyChanged.
        ''' </summary>
        Private _UserNotices As New ObservableCollection(Of String)


        ''' <summary>
        ''' An auto-property that raises no notification, so bindings see it only when they first
        ''' evaluate or are refreshed.
        ''' </summary>
        Public Property SubmitCommand As System.Windows.Input.ICommand

        ''' <summary>
        ''' The parent is the form whose Invoke marshals notifications. Passing Nothing makes every
        ''' event fire on the caller's thread.
        ''' </summary>
        Public Sub New(ByVal parent As Object)
            Me.parent = parent
        End Sub

        ' Misc (user interaction with UI)
        Public Property SearchSerial As String
            Get
                Return Me._SearchSerial
            End Get
            Set(value As String)
                Me._SearchSerial = value
                ' Any non-empty search text makes the error label visible, and clearing the text
                ' hides it.
                Me.ErrorVisible = Not String.IsNullOrEmpty(value)
                Me.InvokePropertyChanged("UnitSerial")
            End Set
        End Property
        Public Property ErrorVisible As Boolean
            Get
                Return Me._ErrorVisible
            End Get
            Set(value As Boolean)
                Me._ErrorVisible = value
                Me.InvokePropertyChanged("ErrorVisible")
            End Set
        End Property
        Public Property ErrorText As String
            Get
                Return Me._ErrorText
            End Get
            Set(value As String)
                Me._ErrorText = value
                Me.InvokePropertyChanged("ErrorText")
            End Set
        End Property
        Public Property SearchEnabled As Boolean
            Get
                Return Me._SearchEnabled
            End Get
            Set(value As Boolean)
                Me._SearchEnabled = value
                Me.InvokePropertyChanged("SearchEnabled")
            End Set
        End Property

        ' Business Data
        Public Property HistoryData As DataSet
            Get
                Return Me._HistoryData
            End Get
            Set(value As DataSet)
                Me._HistoryData = value
                ' The form reacts to this notification by recalculating all report field values.
                Me.InvokePropertyChanged("HistoryData")
            End Set
        End Property

        Public Property AllTemplates As DataSet
            Get
                Return Me._AllTemplates
            End Get
            Set(value As DataSet)
                Me._AllTemplates = value
                ' The form reacts to this notification by building the report field dictionaries
                ' for every template.
                Me.InvokePropertyChanged("AllTemplates")
            End Set
        End Property

        Public Property SelectedTable As DataTable
            Get
                Return Me._SelectedTable
            End Get
            Set(value As DataTable)
                Me._SelectedTable = value
                Me.InvokePropertyChanged("SelectedTable")
            End Set
        End Property


        Public Property DataUnitSerial As String
            Get
                Return Me._DataUnitSerial
            End Get
            Set(value As String)
                Me._DataUnitSerial = value
                ' CanSubmit is derived from this value, so its binding is told to re-read as well.
                Me.InvokePropertyChanged("DataUnitSerial")
                Me.InvokePropertyChanged("CanSubmit")
            End Set
        End Property

        Public Property SelectedTemplate As DataRowView
            Get
                Return Me._SelectedTemplate
            End Get
            Set(value As DataRowView)
                ' The form reacts by looking up this template's mappings and its description.
                Me._SelectedTemplate = value
                Me.InvokePropertyChanged("SelectedTemplate")
            End Set
        End Property

        Public Property TemplateMappings As DataRow()
            Get
                Return Me._TemplateMappings
            End Get
            Set(value As DataRow())
                Me._TemplateMappings = value
                Me.InvokePropertyChanged("TemplateMappings")
            End Set
        End Property

        Public Property ReportFieldCollectionDic As ObservableDictionary(Of String, ObservableDictionary(Of String, ReportField))
            Get
                Return Me._ReportFieldCollectionDic
            End Get
            Set(value As ObservableDictionary(Of String, ObservableDictionary(Of String, ReportField)))
                Me._ReportFieldCollectionDic = value
                Me.InvokePropertyChanged("ReportFieldCollectionDic")
            End Set
        End Property

        Public Property SelectedTemplateDesc As String
            Get
                Return Me._SelectedTemplateDesc
            End Get
            Set(value As String)
                Me._SelectedTemplateDesc = value
                ' Drives Update_SelectedReportFields and, through the next line, the CanSubmit
                ' state.
                Me.InvokePropertyChanged("SelectedTemplateDesc")
                Me.InvokePropertyChanged("CanSubmit")
            End Set
        End Property

        Public Property SelectedReportFields As ReportField()
            Get
                Return Me._SelectedReportFields
            End Get
            Set(value As ReportField())
                Me._SelectedReportFields = value
                Me.InvokePropertyChanged("SelectedReportFields")
            End Set
        End Property

        Public Property UserNotices As ObservableCollection(Of String)
            Get
                Return Me._UserNotices
            End Get
            Set(value As ObservableCollection(Of String))
                Me._UserNotices = value
                Me.InvokePropertyChanged("UserNotices")
            End Set
        End Property

        ''' <summary>
        ''' Calculated on every read. For example, serial "SN1" with description "" returns False,
        ''' and only when both are non-empty does it return True.
        ''' </summary>
        Public ReadOnly Property CanSubmit As Boolean
            Get
                Dim result As Boolean = True

                If String.IsNullOrEmpty(Me.DataUnitSerial) Then result = False
                If String.IsNullOrEmpty(Me.SelectedTemplateDesc) Then result = False

                Return result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One entry per template mapping, holding its resolved value plus the user's override and
    ''' disable choices. It reaches the UI thread through the same parent Invoke pattern as
    ''' UnitReportData.
    ''' </summary>
    Private Class ReportField
        Implements INotifyPropertyChanged


        Dim parent As Object = Nothing
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Private Sub NotifyPropertyChanged(ByVal prop As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
        End Sub
        ''' <summary>
        ''' Same marshalling as UnitReportData: notifications go through the parent's Invoke when it
        ''' reports InvokeRequired, and are raised directly otherwise.
        ''' </summary>
        Private Sub InvokePropertyChanged(ByVal prop As String)
            If parent IsNot Nothing Then
                If CBool(parent.InvokeRequired) Then
                    parent.Invoke(Sub()
                                      Me.NotifyPropertyChanged(prop)
                                  End Sub)
                Else
                    Me.NotifyPropertyChanged(prop)
                End If
            Else
                Me.NotifyPropertyChanged(prop)
            End If
        End Sub


        Private _DestinationIdentifier As String = ""
        Private _Value As String = ""
        ''' <summary>
        ''' CanOverride and CanDisable come from the mapping row. IsOverride and IsDsiabled hold
        ''' user choices and survive field rebuilds.
        ''' </summary>
        Private _CanOverride As Boolean = False
        Private _CanDisable As Boolean = False
        Private _IsOverride As Boolean = False
        Private _IsDsiabled As Boolean = False

        Public Sub New(ByVal parent As Object)
            Me.parent = parent
        End Sub

        Public Property Value As String
            Get
                Return Me._Value
            End Get
            Set(value As String)
                ' Overwritten by every Update_ReportFields pass. The current value is sent as
                ' "identifier=value" in the report request.
                Me._Value = value
                Me.InvokePropertyChanged("Value")
            End Set
        End Property

        Public Property CanOverride As Boolean
            Get
                Return Me._CanOverride
            End Get
            Set(value As Boolean)
                Me._CanOverride = value
                Me.InvokePropertyChanged("CanOverride")
            End Set
        End Property
        Public Property CanDisable As Boolean
            Get
                Return Me._CanDisable
            End Get
            Set(value As Boolean)
                Me._CanDisable = value
                Me.InvokePropertyChanged("CanDisable")
            End Set
        End Property

        Public Property IsOverride As Boolean
            Get
                Return Me._IsOverride
            End Get
            Set(value As Boolean)
                Me._IsOverride = value
                Me.InvokePropertyChanged("IsOverride")
            End Set
        End Property

        ''' <summary>
        ''' When True, the field's identifier is included in the comma-joined disabled list sent
        ''' with the report request.
        ''' </summary>
        Public Property IsDsiabled As Boolean
            Get
                Return Me._IsDsiabled
            End Get
            Set(value As Boolean)
                Me._IsDsiabled = value
                Me.InvokePropertyChanged("IsDisabled")
            End Set
        End Property

        Public Property DestinationIdentifier As String
            Get
                Return Me._DestinationIdentifier
            End Get
            Set(value As String)
                ' Used both as the inner dictionary key and as the query parameter name in the
                ' report request.
                Me._DestinationIdentifier = value
                Me.InvokePropertyChanged("DestinationIdentifier")
            End Set
        End Property
    End Class

#End Region

End Class
