' Shared helper routines for a Windows Forms client of a remote tag engine: filling combo boxes,
' backing up and zipping files, converting bytes and strings, binary serialization with
' compression, building special-tag rows from XML configuration files, HTTP queries to the engine,
' and operator-ID validation. Every member is Shared, and the only shared state is a lazily
' created BinaryFormatter. The memory-stream and byte-array serializers both use that formatter,
' so data written by one reads back through the other. Engine calls build a URL from host and
' port, then read an XML response whose Response row carries ResponseStatus, treated as success
' when it equals 1, and ObjectData. They either return that data or put the error text into a
' ByRef message. Save helpers move the current file into a Backup subfolder under a timestamped
' name before writing, then prune that folder down to the five newest copies.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports ClosedXML.Excel
Imports DataservGlobal
Imports DataservSerialization
Imports LZ4
Imports DataType = AlveZa.Components.Tags.Tag.Tag_Type

Namespace [Global]
''' <summary>
''' All members are Shared, so callers use them through the class name and no instance carries state
''' between calls.
''' </summary>
Public Class Functions

    ''' <summary>
    ''' Native byte comparison used by ByteArrayCompare. It reads count bytes from both arrays with
    ''' no bounds check, so the caller must make sure both arrays are at least that long.
    ''' </summary>
    <DllImport("msvcrt.dll", EntryPoint:="memcmp", CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function memcmp(ByVal b1() As Byte, ByVal b2() As Byte, ByVal count As Long) As Integer
    End Function

    ''' <summary>
    ''' Win32 ARP request used by GetMAC. DestIP is an IPv4 address packed into a UInteger, pMacAddr
    ''' receives the hardware address, and PhyAddrLen goes in as the buffer size and comes back as
    ''' the number of bytes written.
    ''' </summary>
    <DllImport("iphlpapi.dll", EntryPoint:="SendARP")>
    Public Shared Function SendARP(ByVal DestIP As UInteger, ByVal SrcIP As UInteger, ByVal pMacAddr() As Byte, ByRef PhyAddrLen As Integer) As Integer
    End Function

    ''' <summary>
    ''' Lists every member of the enum's runtime type; the value argument only chooses which item
    ''' ends up selected. The combo reads the Display and Value properties of each ComboItem through
    ''' DisplayMember and ValueMember.
    ''' </summary>
    Public Shared Sub FillEnumCombo(ByRef cbo As ComboBox, theEnum As [Enum], value As Integer)
        cbo.DisplayMember = "Display"
        cbo.ValueMember = "Value"
        ' Clearing first resets SelectedIndex to -1, so if no member equals value the combo is
        ' left with nothing selected.
        cbo.Items.Clear()
        For Each enumTypeMember In [Enum].GetValues(theEnum.GetType)
            ' CInt on the member requires the enum's underlying values to fit in an Integer. The
            ' shown text comes from the member's Description attribute, or from its name when it
            ' has none.
            Dim index = cbo.Items.Add(New ComboItem(GetEnumDescription(CType(enumTypeMember, [Enum])), CInt(enumTypeMember)))
            ' The selection is re-set for each match, so if two members share one numeric value
            ' the later one in GetValues order stays selected.
            If CType(cbo.Items(index), ComboItem).Value = value Then
                cbo.SelectedIndex = index
            End If
        Next
    End Sub


    Public Shared Function IsProcessOpen(ByVal processName As String) As Boolean
        Return Process.GetProcesses.Any(Function(clsProcess) clsProcess.ProcessName.Contains(processName))
    End Function


    ''' <summary>
    ''' Resolves the display text of an enum value by reflection. ToString gives the member name,
    ''' which must name a single declared field for GetField to find it.
    ''' </summary>
    Public Shared Function GetEnumDescription(ByVal EnumConstant As [Enum]) As String

        Dim fi As FieldInfo = EnumConstant.GetType().GetField(EnumConstant.ToString())

        ' The False argument skips inherited attributes; only a DescriptionAttribute placed
        ' directly on the enum field counts.
        Dim attr As DescriptionAttribute() = CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        ' Falls back to the member name, so an enum with no Description attributes shows its raw
        ' identifiers.
        If attr.Length > 0 Then
            Return attr(0).Description
        Else
            Return EnumConstant.ToString()
        End If

    End Function


    ''' <summary>
    ''' Fills a combo from a mixed array of strings, DataRows and LookupColor objects, and selects
    ''' the entry matching oSelected. Each DataRow gets a display text and a value key that depend
    ''' on the name of the table it belongs to. Rows from tables not listed below, and elements of
    ''' any other type, are skipped.
    ''' </summary>
    Public Shared Sub FillObjectCombo(ByRef cbo As ComboBox, Stuff() As Object, oSelected As Object)
        cbo.DisplayMember = "Display"
        cbo.ValueMember = "Value"
        cbo.Items.Clear()
        ' oSelected.ToString is called in every branch except Table/Field, so those branches need
        ' a non-Nothing oSelected.
        For c As Integer = 0 To Stuff.Count - 1
            Dim ci As Integer
            Dim stuffType As Type = Stuff(c).GetType
            ' The type is compared exactly, so subclasses of DataRow or LookupColor fall through
            ' and are not added.
            If stuffType = GetType(String) Then
                ci = cbo.Items.Add(New ObjectComboItem(Stuff(c).ToString, Stuff(c).ToString))
                If oSelected.ToString = Stuff(c).ToString Then
                    cbo.SelectedIndex = ci
                End If
            ElseIf stuffType = GetType(DataRow) Then
                Dim dr As DataRow = CType(Stuff(c), DataRow)
                ' The table name decides the value key format, and callers compare against that
                ' key to restore a selection. For example, a PLC row named Line1 gets the value
                ' "PLC::Line1".
                Select Case dr.Table.TableName
                    Case "PLC"
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("PLCName")), "PLC::" & dr("PLCName")))
                        If oSelected.ToString = "PLC::" & dr("PLCName") Then
                            cbo.SelectedIndex = ci
                        End If
                    Case "TAGGROUP"
                        ' A GroupName that is DBNull makes the ToString comparison use an empty
                        ' string.
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("GroupName")), dr("GroupName")))
                        If oSelected.ToString = dr("GroupName").ToString Then
                            cbo.SelectedIndex = ci
                        End If
                    Case "TAG"
                        ' For a group named SpecialTags, in any letter case, the value skips the
                        ' TAG segment: group SpecialTags, tag NOW gives
                        ' "TAGGROUP::SpecialTags::NOW", while group Motor, tag Speed gives
                        ' "TAGGROUP::Motor::TAG::Speed". The display text is Group-Name in both
                        ' cases.
                        If dr("GroupName").ToString.ToUpper = "SPECIALTAGS" Then
                            ci = cbo.Items.Add(New ObjectComboItem(dr("GroupName") & "-" & dr("Name"), "TAGGROUP::" & dr("GroupName") & "::" & dr("Name")))
                        Else
                            ci = cbo.Items.Add(New ObjectComboItem(dr("GroupName") & "-" & dr("Name"), "TAGGROUP::" & dr("GroupName") & "::TAG::" & dr("Name")))
                        End If
                        ' The comparison reads the value back from the item just added rather than
                        ' rebuilding the key string, so it matches whichever format the If above
                        ' produced.
                        If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                            cbo.SelectedIndex = ci
                        End If
                    ' This is the only branch that tolerates a Nothing oSelected; the item is
                    ' still added but nothing is selected.
                    Case "Table", "Field"
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("Display")), dr("Name")))
                        If Not oSelected Is Nothing Then
                            If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                                cbo.SelectedIndex = ci
                            End If
                        End If
                    Case "ENVIRONMENTITEM"
                        ' Environment items carry an "ENVIRONMENT::" prefix on the Name, while the
                        ' combo shows the separate Display column.
                        ci = cbo.Items.Add(New ObjectComboItem(dr("Display"), "ENVIRONMENT::" & dr("Name")))
                        If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                            cbo.SelectedIndex = ci
                        End If
                    Case "GROUP"
                        ' Groups are keyed by their GUID column, so oSelected must be the GUID
                        ' text, not the group name.
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("GroupName")), dr("GUID")))
                        If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                            cbo.SelectedIndex = ci
                        End If
                    Case "RecipeField"
                        ' Recipe fields use Destination both as the shown text and as the key.
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("Destination")), dr("Destination")))
                        If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                            cbo.SelectedIndex = ci
                        End If
                    Case "CYCLE", "LAYOUT", "PRINTMAPPING", "LINE", "OUTPUTMAPPING"
                        ' These five tables share one layout, with Name as both the shown text and
                        ' the key.
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("Name")), dr("Name")))
                        If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                            cbo.SelectedIndex = ci
                        End If
                    Case "RECIPE"
                        ' Recipes show Display but are keyed as "RECIPE::" plus Name.
                        ci = cbo.Items.Add(New ObjectComboItem(CStr(dr("Display")), "RECIPE::" & dr("Name")))
                        If oSelected.ToString = CType(cbo.Items(ci), ObjectComboItem).Value.ToString Then
                            cbo.SelectedIndex = ci
                        End If
                End Select
            ElseIf stuffType = GetType(LookupColor) Then
                Dim lc As LookupColor = CType(Stuff(c), LookupColor)
                ' The item value is the LookupColor object itself, not a string key.
                ci = cbo.Items.Add(New ObjectComboItem(lc.Name, lc))
                ' Matches by the pair of colors rather than by object identity, so a copy with the
                ' same foreground and background colors selects the entry. oSelected must be a
                ' LookupColor in this branch.
                If lc.ForegroundColor = CType(oSelected, LookupColor).ForegroundColor And lc.BackgroundColor = CType(oSelected, LookupColor).BackgroundColor Then
                    cbo.SelectedIndex = ci
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' returns true if file is found within 1.5 seconds
    ''' </summary>
    ''' <param name="path">path to a file in a network UNC path</param>
    ''' <returns>true if file is found within 1.5 seconds</returns>
    Public Shared Function UNCFileExists(ByVal path As String) As Boolean
        ' Starts as True and is overwritten by the worker thread when File.Exists completes within
        ' the wait.
        Dim bRet As Boolean = True
        ' The check runs on its own thread so that a network path that does not answer cannot
        ' block the caller beyond the timeout.
        Dim t As New Threading.Thread(Sub() bRet = File.Exists(path))
        t.Start()
        ' Join returns False if the thread has not finished within 1500 ms; in that case the
        ' result is forced to False whatever the check may later return.
        Dim bRes As Boolean = t.Join(1500)

        If Not bRes Then
            'OK so we got nothing back within 1.5 seconds BAIL OUT
            bRet = False
            t.Abort()
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' returns true if directory is found within 1.5 seconds
    ''' </summary>
    ''' <param name="path">path to a dir in a network UNC path</param>
    ''' <returns>true if directory is found within 1.5 seconds</returns>
    Public Shared Function UNCDirectoryExists(ByVal path As String) As Boolean
        ' Same timed pattern as UNCFileExists, but checks for a directory with Directory.Exists.
        Dim bRet As Boolean = True
        Dim t As New Threading.Thread(Sub() bRet = Directory.Exists(path))
        t.Start()
        Dim bRes As Boolean = t.Join(1500)

        If Not bRes Then
            'OK so we got nothing back within 1.5 seconds BAIL OUT
            bRet = False
            t.Abort()
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Fire-and-forget log submission: the call returns immediately, and any network or parse
    ''' failure on the worker thread is swallowed, so the caller never learns whether the log
    ''' arrived.
    ''' </summary>
    Public Shared Sub SubmitRemoteLog(host As String, port As String, sMessage As String, iLevel As Integer)
        Dim sURI As String = ""
        ' The message, machine name and assembly name are concatenated into the query string as
        ' they are. iLevel is sent as the EVENT parameter.
        sURI = "http://" & host & ":" & port & "/LOG?MESSAGE=" & sMessage & " From: '" & My.Computer.Name & "' of '" & My.Application.Info.AssemblyName & "'&EVENT=" & iLevel
        ' Queued on the thread pool so the caller does not wait on the HTTP round trip.
        Threading.ThreadPool.QueueUserWorkItem(Sub(x)
                                                   Try
                                                       Using wc As New Net.WebClient
                                                           ' The response is read into a DataSet only to
                                                           ' consume it; the parsed data is discarded when the
                                                           ' Using block ends.
                                                           Dim stream As Stream = wc.OpenRead(sURI)
                                                           Dim xml As XmlReader = XmlReader.Create(stream)
                                                           Dim ds As New DataSet
                                                           ds.ReadXml(xml)
                                                       End Using
                                                   Catch ex As Exception
                                                   End Try
                                               End Sub)
    End Sub

    ''' <summary>
    ''' Returns True when the two tables differ in column count, column names or column order, or
    ''' when either table holds a row with no matching row in the other. Rows are matched by
    ''' building a DataTable.Select filter from one row's non-empty values and running it against
    ''' the other table. Any exception, such as a filter that fails to parse, is reported as a
    ''' difference.
    ''' </summary>
    Public Shared Function DataTableAreDiff(dtOrig As DataTable, dtNew As DataTable) As Boolean
        Dim bRet As Boolean = False
        '1. test columns.
        Try
            ' Checking the count first keeps the name comparison below simple and returns early
            ' for the commonest change.
            If dtOrig.Columns.Count <> dtNew.Columns.Count Then
                bRet = True
                Return bRet
            End If

            Dim arrOrigColumes As String() = dtOrig.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray
            Dim arrNewColumes As String() = dtNew.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray

            ' SequenceEqual is order-sensitive, so the same columns in a different order count as
            ' a difference.
            If Not arrOrigColumes.SequenceEqual(arrNewColumes) Then
                bRet = True
                Return bRet
            End If

            '2.A test all original rws exist wiht same values in new table
            For Each dr As DataRow In dtOrig.Rows
                ' Null and empty columns are left out of the filter, so they match anything. For a
                ' row with Id 1, Name "A" and Note empty, the filter is "[Id] = '1' AND [Name] =
                ' 'A'". If every column is empty the filter is empty, and Select returns all rows.
                Dim arrItems As String() = dtOrig.Columns.Cast(Of DataColumn).Where(Function(dc) Not IsDBNull(dr(dc.ColumnName)) AndAlso Not String.IsNullOrEmpty(dr(dc.ColumnName))).Select(Function(dc) $"[{dc.ColumnName}] = '{dr(dc.ColumnName)}'").ToArray
                Dim sSelect As String = String.Join(" AND ", arrItems)
                ' Values are compared in the filter as quoted strings, so the match follows
                ' DataTable expression comparison rules for each column's type.
                Dim drExist As DataRow() = dtNew.Select(sSelect)
                If drExist.Count = 0 Then
                    'we didn't find a match so there is a diff.
                    bRet = True
                    Exit For
                End If
            Next
            ' The reverse pass runs only when the forward pass found nothing, so a new table that
            ' adds rows is still detected.
            If Not bRet Then
                '2.B test that no new items were added that did not previously exist

                For Each dr As DataRow In dtNew.Rows
                    Dim arrItems As String() = dtNew.Columns.Cast(Of DataColumn).Where(Function(dc) Not IsDBNull(dr(dc.ColumnName)) AndAlso Not String.IsNullOrEmpty(dr(dc.ColumnName))).Select(Function(dc) $"[{dc.ColumnName}] = '{dr(dc.ColumnName)}'").ToArray
                    Dim sSelect As String = String.Join(" AND ", arrItems)
                    Dim drExist As DataRow() = dtOrig.Select(sSelect)
                    If drExist.Count = 0 Then
                        'we didn't find a match so there is a diff.
                        bRet = True
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            ' Treating failure as a difference means callers that save on difference will save
            ' rather than silently skip.
            bRet = True
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' escpaes the unsave chars that DataTabel.Select cannot handle (e.g. %,*,[,],')
    ''' </summary>
    ''' <param name="source">string that wil be parameter in Datatable.Select command, issues in the string will be escaped with [ ]</param>
    ''' <returns>sanitized string</returns>
    Public Shared Function EscapeDataTableSelect(source As String) As String
        Dim stringbuilder As New StringBuilder()
        For i As Integer = 0 To source.Length - 1
            Select Case source(i)
                Case "%"c, "*"c, "["c, "]"c
                    stringbuilder.Append("[").Append(source(i)).Append("]")
                Case "'"c
                    stringbuilder.Append("'")
                Case Else
                    stringbuilder.Append(source(i))
            End Select
        Next
        Return stringbuilder.ToString()
    End Function

    ''' <summary>
    ''' The folder is a sibling of the startup folder: a startup path of C:\App\bin gives
    ''' C:\App\Data.
    ''' </summary>
    Public Shared Function GetWorkingDataDirectory() As String
        Dim sDataPath As String = IO.Path.Combine(Directory.GetParent(Application.StartupPath).FullName, "Data")
        ' Created on first call and marked hidden; an existing folder keeps whatever attributes it
        ' already has.
        If Not Directory.Exists(sDataPath) Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(sDataPath)
            di.Attributes = FileAttributes.Hidden Or FileAttributes.Directory
        End If
        Return sDataPath
    End Function

    ''' <summary>
    ''' Returns "3.0.0" unless a better version is found. An HTTP data path asks the engine there
    ''' for its status; any other path uses the entry assembly's version. All errors are swallowed
    ''' and the default is returned.
    ''' </summary>
    Public Shared Function GetEngineAssemblyVersionByDataPath(datapath As String) As String
        Dim sVersion As String = "3.0.0"
        If datapath.ToUpper.StartsWith("HTTP") Then
            'we're looking to the dataserv engine instance at this datapath to get the version number as perceived by the engine.
            Dim uri As New Uri(datapath)
            Dim host As String = uri.Host
            ' Uri.Port gives the scheme default when the path has no explicit port, for example 80
            ' for http.
            Dim port As String = uri.Port
            Try
                Dim ds As New DataSet
                ds.ReadBeltadorEngineXML(host, port, "Status?", 0)
                ' The status text is expected as "StatusMessageResponse?" followed by key:value
                ' pairs joined by '&'. For example,
                ' "StatusMessageResponse?AssemblyVersion:4.2.1&State:Run" yields 4.2.1.
                If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                    Dim sData As String = ds.Tables(0).Rows(0)("ObjectData").ToString
                    sData = sData.Replace("StatusMessageResponse?", "")
                    Dim sItems As String() = sData.Split("&")
                    ' Only the text between the first and second colon becomes the value. A pair
                    ' without a colon, or a duplicate key, throws and leaves the default in place.
                    Dim dict As System.Collections.Generic.Dictionary(Of String, String) = sItems.Select(Function(item) item.Split(":")).ToDictionary(Function(s) s(0), Function(s) s(1))
                    If dict.ContainsKey("AssemblyVersion") Then
                        sVersion = dict("AssemblyVersion")
                    End If
                Else
                End If
            Catch ex As Exception
            End Try
        Else
            'we are referencing a file and need to pull the version from the assembly itself. 
            Try
                ' The version is shortened to Major.Minor.Build, so the revision number is
                ' dropped.
                Dim ver As Version = System.Reflection.Assembly.GetEntryAssembly.GetName().Version
                sVersion = String.Format("{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build)
            Catch ex As Exception
            End Try
        End If

        Return sVersion

    End Function

    ''' <summary>
    ''' Builds one LookupList per LOOKUPLIST row. Each list collects its UNKNOWNSTATE and ITEM rows,
    ''' plus the SOURCE rows whose path starts with any of the requested source types. Child tables
    ''' are joined to the parent through the LOOKUPLIST_Id column.
    ''' </summary>
    Public Shared Function CompileLookupListCollectionFromDataset(dsLookups As DataSet, ParamArray sSourceType() As String) As LookupListCollection
        Dim lsCollection As LookupListCollection = New LookupListCollection

        Dim drStates() As DataRow
        Dim drSources() As DataRow = New DataRow() {}
        Dim drItems() As DataRow
        Dim lsSources As LookupSourceCollection = New LookupSourceCollection

        For i As Integer = 0 To dsLookups.Tables("LOOKUPLIST").Rows.Count - 1
            ' Reset for each list so sources never carry over from the previous lookup list.
            drSources = New DataRow() {}
            Dim iKey As Integer = dsLookups.Tables("LOOKUPLIST").Rows(i)("LOOKUPLIST_Id")
            drStates = dsLookups.Tables("UNKNOWNSTATE").Select("LOOKUPLIST_Id=" & iKey.ToString)

            For Each spath As String In sSourceType
                ' Each requested type is uppercased into a prefix pattern: "tag" becomes "path
                ' LIKE 'TAG*'". Union merges the results for the different prefixes and drops rows
                ' already collected, so a row matching two prefixes is added once.
                drSources = dsLookups.Tables("SOURCE").Select("LOOKUPLIST_Id=" & iKey.ToString & " AND path LIKE '" & spath.ToUpper & "*'").Union(drSources).ToArray
            Next

            drItems = dsLookups.Tables("ITEM").Select("LOOKUPLIST_Id=" & iKey.ToString)

            For iSourceIter As Integer = 0 To drSources.Count - 1
                ' Each matched SOURCE row becomes a LookupSource built from its path and its two
                ' parameter columns.
                lsSources.Add(New LookupSource(drSources(iSourceIter)("path"), drSources(iSourceIter)("parameter1"), drSources(iSourceIter)("parameter2")))
            Next
            lsCollection.Add(New LookupList(drStates, drItems, lsSources, dsLookups.Tables("LOOKUPLIST").Rows(i)("description")))
            ' A fresh collection is made after each list is built, so each LookupList keeps its
            ' own sources instead of sharing one collection.
            lsSources = New LookupSourceCollection
        Next

        Return lsCollection

    End Function

    ''' <summary>
    ''' Sets Control Double Buffering On
    ''' </summary>
    ''' <param name="c">Any Control</param>
    Public Shared Sub SetDoubleBuffered(ByVal c As Windows.Forms.Control)

        ' Remote desktop sessions are skipped, and the control keeps its current buffering
        ' setting.
        If Windows.Forms.SystemInformation.TerminalServerSession Then Return
        ' DoubleBuffered is a protected property of Control, so it is reached by reflection with
        ' NonPublic instance binding.
        Dim aProp As Reflection.PropertyInfo = GetType(Windows.Forms.Control).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        aProp.SetValue(c, True, Nothing)

    End Sub

    Public Shared Function GetColorDialog() As ColorDialog
        Dim cD As New ColorDialog
        ' Fills the dialog's custom color slots from the shared palette in Constants, so each
        ' dialog starts with the same swatches.
        cD.CustomColors = Constants.Color_Material_Customs
        cD.AnyColor = True
        Return cD
    End Function


    ''' <summary>
    ''' Adds all files in sPath to the archive and, if requested, recurses into subfolders.
    ''' sPrefixPath is the folder part of the entry names inside the zip, using forward slashes.
    ''' </summary>
    Public Shared Sub AddFilesToZipArchive(ByVal zaArchive As Compression.ZipArchive, sPath As String, sBasePath As String, bSubFolders As Boolean)
        Dim sPrefixPath As String = "" ' this will be nothing or the file part inside the zip path. 

        ' When sBasePath is a well-formed absolute URI found inside sPath, the prefix is the rest
        ' of sPath. Otherwise sBasePath itself becomes the prefix. Starting with an empty base, a
        ' folder's own files get entries like "a.txt", and its Logs subfolder gets "Logs/x.log".
        If sPath.Contains(sBasePath) AndAlso Uri.IsWellFormedUriString(sBasePath, UriKind.Absolute) Then
            sPrefixPath = Replace(Replace(sPath, sBasePath, ""), "\", "/")
        Else
            sPrefixPath = Replace(sBasePath, "\", "/")
        End If

        DoFileScan(zaArchive, sPath, sPrefixPath)
        If bSubFolders Then
            ' Only the top level is listed here; deeper levels are reached through the recursive
            ' call.
            Dim sD() As String = Directory.GetDirectories(sPath)
            For i As Integer = 0 To sD.Length - 1
                Dim sTmpPath As String() = Split(sD(i), "\")
                ' The base passed down gains the subfolder's last path segment and a backslash, so
                ' the prefix grows by one folder per level: "" becomes "Logs\", then "Logs\Old\".
                AddFilesToZipArchive(zaArchive, sD(i), sBasePath & sTmpPath(sTmpPath.Length - 1) & "\", True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds each file directly under sPath, not in subfolders, as an entry named sPrefix plus the
    ''' file name.
    ''' </summary>
    Public Shared Sub DoFileScan(zaArchive As Compression.ZipArchive, sPath As String, sPrefix As String)
        '|-no directory so we scan for files 
        ' Create a new DirectoryInfo object.
        Dim dir As DirectoryInfo = New DirectoryInfo(sPath)

        ' Get an Array of FileInfo objects.
        Dim aryFi As FileInfo() = dir.GetFiles()

        ' Add each file in the Array to the archive.
        For Each fi As FileInfo In aryFi

            Try
                ' Entry names are not checked for duplicates; adding the same name twice creates
                ' two entries.
                zaArchive.CreateEntryFromFile(fi.FullName, sPrefix & fi.Name)
            Catch ex As Exception
                Try
                    ' If the direct add fails, the file's bytes are copied to a file of the same
                    ' name in the temp folder and that copy is added under the original entry
                    ' name. A failure there propagates to the caller.
                    Dim tempLocation As String = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, fi.Name)
                    File.WriteAllBytes(tempLocation, File.ReadAllBytes(fi.FullName))
                    zaArchive.CreateEntryFromFile(tempLocation, sPrefix & fi.Name)
                Catch exInner As Exception
                    Throw exInner
                End Try
            End Try

        Next
    End Sub

    ''' <summary>
    ''' sPath must end with a path separator, because the names are joined by concatenation. The old
    ''' dataset goes to Backup under a timestamped name before the new one overwrites the main file.
    ''' </summary>
    Public Shared Sub WriteDatasetWithBackup(sPath As String, sFile As String, dsNew As DataSet, dsOld As DataSet)
        If Not Directory.Exists(sPath & "Backup\") Then Directory.CreateDirectory(sPath & "Backup")
        dsOld.WriteXml(sPath & "Backup\" & TimeStampFileName(sFile))
        dsNew.WriteXml(sPath & sFile)
        ' Pruning runs last, so the backup just written counts toward the five that are kept.
        PruneBackups(sPath, sFile)
    End Sub

    ''' <summary>
    ''' Writes bytes to a file and keeps the previous content as a timestamped backup. If the write
    ''' fails, the backup is moved back to its original name before the exception is rethrown, and
    ''' no pruning takes place.
    ''' </summary>
    Public Shared Sub WriteFileWithBackup(sDirectory As String, sFileName As String, btFileBytes() As Byte)

        ' The directory is normalised to end with a backslash because every path below is built by
        ' concatenation.
        If Not sDirectory.EndsWith("\") Then
            sDirectory &= "\"
        End If
        Dim sBakDir As String = (sDirectory & "Backup\")
        If Not Directory.Exists(sBakDir) Then
            Directory.CreateDirectory(sBakDir)
        End If

        Dim bFileExists As Boolean = File.Exists(sDirectory & sFileName)
        ' Names look like Config.<yyyy-MM-dd-HH-mm-ss>.xml, so two saves within the same second
        ' produce the same backup name.
        Dim newFileBackupName As String = sBakDir & Functions.TimeStampFileName(sFileName)

        Try
            If bFileExists Then
                ' A backup with the same timestamped name is deleted first, because File.Move does
                ' not overwrite an existing file.
                If File.Exists(newFileBackupName) Then
                    File.Delete(newFileBackupName)
                End If
                ' Moving rather than copying frees the original name, so the write below creates a
                ' fresh file.
                File.Move(sDirectory & sFileName, newFileBackupName)
            End If
        Catch ex As Exception
            ' A failed backup stops the save before the existing file is touched.
            Throw New Exception($"Cannot Create Backup: '{ex.Message}', Aborting Save. See 'DataServ_Global@648'.", ex)
        End Try

        'write new config file
        Try
            File.WriteAllBytes(sDirectory & sFileName, btFileBytes)
        Catch ex As Exception
            'we failed to write the new file so we restore the backup file
            If bFileExists Then
                ' Restores the previous content only when there was a file to back up. Otherwise
                ' the failed write is simply rethrown.
                File.Move(newFileBackupName, sDirectory & sFileName)
            End If

            Throw ex
        End Try

        ' Pruning runs only after a successful write.
        Functions.PruneBackups(sDirectory, sFileName)

    End Sub

    ''' <summary>
    ''' Keeps only the five most recently created backups of a file. A backup belongs to the file
    ''' when its name starts with the file name, uppercased and with any ".XML" removed. With seven
    ''' matching backups, the two oldest are deleted.
    ''' </summary>
    Public Shared Sub PruneBackups(path As String, file As String)
        'prune extra backup files on disk
        Dim di As New DirectoryInfo(path & "Backup\")
        Dim backups As List(Of FileInfo) = di.GetFiles.Where(
            Function(f, b)
                ' Comparison is case-insensitive because both sides are uppercased; other
                ' extensions stay in the prefix.
                Dim sFileCriteria As String = file.ToUpper.Replace(".XML", "")
                If f.Name.ToUpper.StartsWith(sFileCriteria) Then
                    Return True
                Else
                    Return False
                End If
            End Function).ToList
        ' Sorting newest first puts the copies to keep at the front of the list.
        backups = backups.OrderByDescending(Function(f) f.CreationTime).ToList
        If backups.Count > 5 Then
            ' After removing the five kept entries, the list holds only the surplus, and those
            ' files are deleted.
            backups.RemoveRange(0, 5) 'remove the first 5 from the list
            backups.ForEach(
                Sub(f)
                    f.Delete()
                End Sub) 'delete the files remaing in the list
        End If
    End Sub

    ''' <summary>
    ''' Deletes a file, by default moving it into Backup under a timestamped name first. No pruning
    ''' happens here, so backups made by removals stay until a later save prunes them.
    ''' </summary>
    Public Shared Sub RemoveFile(sDirectory As String, sFileName As String, Optional bBackup As Boolean = True)

        If Not sDirectory.EndsWith("\") Then
            sDirectory &= "\"
        End If
        Dim sBakDir As String = (sDirectory & "Backup\")
        If Not Directory.Exists(sBakDir) Then
            Directory.CreateDirectory(sBakDir)
        End If

        Dim bFileExists As Boolean = File.Exists(sDirectory & sFileName)

        ' After the move the original path no longer exists, and File.Delete on a missing file
        ' does nothing, so the delete below is harmless in that case.
        If bFileExists AndAlso bBackup Then
            'copy file to the backup dir
            File.Move(sDirectory & sFileName, sBakDir & Functions.TimeStampFileName(sFileName))
        End If

        'Finally we reamove the file
        File.Delete(sDirectory & sFileName)

    End Sub

    ''' <summary>
    ''' Compares Two Byte Arrays for Content
    ''' </summary>
    ''' <param name="b1">Byt Array to copare</param>
    ''' <param name="b2">Byt Array to copare</param>
    ''' <returns>True if the arrays contain the same items, false otherwise.</returns>
    Public Shared Function ByteArrayCompare(ByVal b1() As Byte, ByVal b2() As Byte) As Boolean
        ' The length test runs first and short-circuits, so memcmp is only called when both arrays
        ' have the same length. Two empty arrays compare equal.
        Return b1.Length = b2.Length AndAlso memcmp(b1, b2, b1.Length) = 0
    End Function

    Public Shared Function BytesToString(ByVal btIn() As Byte) As String
        ' Decodes as UTF-8; invalid byte sequences become replacement characters.
        Return Encoding.UTF8.GetString(btIn)
    End Function

    Public Shared Function BytesToHexString(ByVal btIn() As Byte) As String
        ' Produces "0x" followed by two uppercase hex digits per byte. {10,178} gives "0x0AB2",
        ' and an empty array gives "0x".
        Dim oSB As New StringBuilder("0x")
        For i As Integer = 0 To btIn.Length - 1
            oSB.Append(btIn(i).ToString("X2"))
        Next
        Return oSB.ToString
    End Function

    Public Shared Function BitArrayToByteArray(bits As BitArray) As Byte()
        ' Rounds up to whole bytes: 10 bits give Ceiling(1.25) = 2, so an array with upper bound 1
        ' and length 2.
        Dim ret As Byte() = New Byte(CInt(Math.Ceiling(bits.Length / 8) - 1)) {}
        ' BitArray.CopyTo places bit 0 in the least significant bit of byte 0; unused high bits of
        ' the last byte stay 0.
        bits.CopyTo(ret, 0)
        Return ret
    End Function

    Public Shared Function StringToBytes(ByVal sIn As String) As Byte()
        Return Encoding.UTF8.GetBytes(sIn)
    End Function

    Public Shared Function GetBitValue(ByVal data As Object, ByVal position As Integer) As Boolean
        ' data is late-bound, so the shift and mask follow the runtime numeric type. For data = 6
        ' (binary 110) and position 1, 6 >> 1 = 3 and 3 And 1 = 1, giving True.
        data = data >> position 'shift the desired bit to the start position
        Return data And 1 'convert the first bit to a boolean value
    End Function

    Public Shared Function Dec2Bin(ByVal ival As Object) As String
        ' Byte, Short, Integer and Long go straight to Convert.ToString with base 2; anything else
        ' is first converted with CLng. For example, 5 gives "101", and a Double 5.0 becomes the
        ' Long 5 first.
        If Not (TypeOf (ival) Is Byte Or TypeOf (ival) Is Short Or TypeOf (ival) Is Integer Or TypeOf (ival) Is Long) Then
            Return Convert.ToString(CLng(ival), 2)
        End If
        Return Convert.ToString(ival, 2)
    End Function

    ''' <summary>
    ''' Splits btIn at each occurrence of btDelimiter, keeping the pieces and dropping the
    ''' delimiters. The result array has one slot per match plus one for the tail. An empty tail,
    ''' when the input ends with the delimiter, is removed.
    ''' </summary>
    Public Shared Function ByteSplit(btIn() As Byte, btDelimiter As Byte()) As Array()
        'exmaple use breaks data in byte arrau for each new line in a csv when the browser sends it via multpart form data.
        Dim btIndexes() As Integer = ByteIndexesOf(btIn, btDelimiter)
        ' VB array bounds are upper bounds, so New Array(n) {} has n + 1 slots: one before each
        ' delimiter and one after the last.
        Dim btReturn() As Array = New Array(btIndexes.Length) {}

        Dim lLastEnd As Long = 0
        Dim lLength As Long = 0
        ' Each piece runs from the end of the previous delimiter to the start of the next. For
        ' {9,1,2,8} with delimiter {1,2}, the match at 1 gives piece {9}, and the next piece
        ' starts at 3.
        For i As Integer = 0 To btIndexes.Count - 1
            lLength = btIndexes(i) - lLastEnd
            btReturn(i) = GetSubBytes(btIn, lLastEnd, lLength)
            lLastEnd = btIndexes(i) + btDelimiter.Length
        Next
        ' The tail length is the input length minus the last match index minus the delimiter
        ' length, so the tail starts at lLastEnd. In the example that is 4 - 1 - 2 = 1, giving
        ' {8}.
        lLength = (btIn.Length - btIndexes(btIndexes.Count - 1)) - btDelimiter.Length
        btReturn(btIndexes.Length) = GetSubBytes(btIn, lLastEnd, lLength)
        ' ReDim Preserve to Length - 2 as an upper bound shrinks the array by one slot, dropping
        ' the empty tail.
        If btReturn(btIndexes.Length).Length = 0 Then
            ReDim Preserve btReturn(btReturn.Length - 2)
        End If

        Return btReturn
    End Function

    ''' <summary>
    ''' Finds the first occurrence of btDelimiter at or after iStartAt, or returns -1. The first
    ''' byte is used as a cheap filter before the full compare.
    ''' </summary>
    Public Shared Function ByteIndexOf(btIn() As Byte, btDelimiter As Byte(), Optional iStartAt As Integer = 0) As Integer
        Dim isValid As Boolean = True
        For i As Integer = iStartAt To btIn.Length - 1
            If btDelimiter(0) = btIn(i) Then
                ' A candidate too close to the end cannot hold the whole pattern, and every later
                ' candidate is closer still, so the search stops there.
                If btIn.Length - i < btDelimiter.Length Then Return -1 'we will never find the pattern so we short circuit it and save the loop iterations. 
                isValid = True
                For iD As Integer = 0 To btDelimiter.Length - 1
                    If btIn(i + iD) <> btDelimiter(iD) Then
                        isValid = False
                        Exit For
                    End If
                Next
                If isValid Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the start index of every non-overlapping occurrence of btDelimiter in ascending
    ''' order, or Nothing when there are none. For {1,2,1,2,1} with {1,2} it returns {0,2}.
    ''' </summary>
    Public Shared Function ByteIndexesOf(btIn() As Byte, btDelimiter As Byte()) As Integer()
        Dim bFound() As Integer = Nothing
        Dim isValid As Boolean
        For i As Long = 0 To btIn.Length - 1
            If btDelimiter(0) = btIn(i) Then
                ' Exit For rather than a return, so the matches already found are still returned.
                If btIn.Length - i < btDelimiter.Length Then Exit For 'we will never find the pattern so we short circuit it and save the loop iterations. 
                isValid = True
                ' Starts at 1 because byte 0 was already matched by the test above.
                For iD As Integer = 1 To btDelimiter.Length - 1
                    If btIn(i + iD) <> btDelimiter(iD) Then
                        isValid = False
                        Exit For
                    End If
                Next
                If isValid Then
                    'we add a new index to the array and assign it the value of i
                    If bFound Is Nothing Then
                        ' The array grows by one slot per match with ReDim, starting from Nothing.
                        ReDim bFound(0)
                    Else
                        ReDim Preserve bFound(bFound.Length)
                    End If
                    ' After recording the match, i jumps to the match's last byte and the loop
                    ' step moves it past the match, so matches never overlap: in {1,1,1,1} with
                    ' {1,1} the matches are at 0 and 2.
                    bFound(bFound.Length - 1) = i
                    'now increment i to the character past the end of the match and keep looking from there
                    i = i + (CType(btDelimiter.Length, Integer) - 1)
                End If
            End If
        Next
        Return bFound
    End Function

    Public Shared Function CaseInsensitiveReplace(Original As String, Find As String, ReplaceWith As String) As String
        ' Find is a regular expression, not literal text, so characters such as '.' or '(' act as
        ' regex syntax. ReplaceWith may contain substitutions like $1.
        Return Regex.Replace(Original, Find, ReplaceWith, RegexOptions.IgnoreCase)
    End Function

    Public Shared Function ConcatenateBytes(ByVal FirstArray As Byte(), ByVal SecondArray As Byte()) As Byte()
        ' The upper bound is the total length minus one, giving an array of exactly both lengths;
        ' FirstArray fills the front and SecondArray follows.
        Dim bRet(FirstArray.Length + SecondArray.Length - 1) As Byte
        FirstArray.CopyTo(bRet, 0)
        SecondArray.CopyTo(bRet, FirstArray.Length)
        Return bRet
    End Function

    Public Shared Function GetSubBytes(btIn() As Byte, iStart As Integer, iLength As Integer) As Byte()
        ' A zero length returns an empty array without touching btIn. Otherwise Array.Copy throws
        ' if iStart plus iLength runs past the end.
        If iLength = 0 Then Return New Byte() {}
        Dim btReturnBytes(iLength - 1) As Byte
        Array.Copy(btIn, iStart, btReturnBytes, 0, iLength)
        Return btReturnBytes
    End Function

    ''' <summary>
    ''' Takes a byte string like 0x0AB23421 and returns a byte array representative of b() = {10,178,52,33}
    ''' </summary>
    ''' <param name="bs">7 or 10 char string representing a byte array</param>
    Public Shared Function ByteStringToByteArray(bs As String) As Byte()
        ' Consumes the string two characters at a time and turns each pair into one byte. A
        ' trailing odd character is held in firstChar and ignored. For example, "0AB2" gives
        ' {10,178}.
        Dim bytes As New List(Of Byte)
        Dim iIterator As Integer = 0
        Dim firstChar As Char = Nothing
        For Each c In bs.ToCharArray
            ' firstChar being Nothing (Chr(0)) marks that no first digit of a pair is waiting.
            If firstChar = Nothing Then
                firstChar = c
            Else
                bytes.Add(ByteStringToByte(firstChar & c))
                firstChar = Nothing
            End If
        Next
        Return bytes.ToArray
    End Function

    ''' <summary>
    ''' Converts a two-character hex pair. The first character contributes its value times 16 and
    ''' the second adds its value, so "B2" is 176 + 2 = 178. Letters are read in either case, and
    ''' any other character contributes 0.
    ''' </summary>
    Private Shared Function ByteStringToByte(bs As String) As Byte
        Dim value As Integer = 0
        Select Case bs.ToUpper.ToCharArray()(0)
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                ' String.Format with a Char ignores the D format and yields the digit itself, so
                ' '7' becomes 7 and then 112.
                value = CInt(String.Format("{0:D}", bs.ToCharArray()(0))) * 16
            Case "A"
                value += 160
            Case "B"
                value += 176
            Case "C"
                value += 192
            Case "D"
                value += 208
            Case "E"
                value += 224
            Case "F"
                value += 240
        End Select

        Select Case bs.ToUpper.ToCharArray()(1)
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                value += CInt(String.Format("{0:D}", bs.ToCharArray()(1)))
            Case "A"
                value += 10
            Case "B"
                value += 11
            Case "C"
                value += 12
            Case "D"
                value += 13
            Case "E"
                value += 14
            Case "F"
                value += 15
        End Select

        ' value can be at most 240 + 15 = 255, so it always fits in a Byte.
        Return CType(value, Byte)
    End Function


    ''' <summary>
    ''' Escapes a string of any length by cutting it into blocks of at most 65000 characters,
    ''' escaping each with Uri.EscapeDataString and joining the results. An empty input gives an
    ''' empty string.
    ''' </summary>
    Public Shared Function DataservEscapeDataString(ByVal sIncomming As String) As String
        Dim sOutgoing As String = ""
        Dim liString As New List(Of String)
        Dim iPos As Integer = 1
        Dim iBlockSize As Integer = 65000

        Do While iPos <= sIncomming.Length
            'calculate remaining data
            If iBlockSize > sIncomming.Length - iPos Then iBlockSize = sIncomming.Length - iPos + 1
            liString.Add(sIncomming.Substring(iPos - 1, iBlockSize))
            iPos += iBlockSize
        Loop

        For i As Integer = 0 To liString.Count - 1
            ' Each block is escaped on its own, so the escaped output is simply the blocks'
            ' results joined in order.
            liString(i) = Uri.EscapeDataString(liString(i))
        Next

        Dim sb As New StringBuilder("")
        For i As Integer = 0 To liString.Count - 1
            sb.Append(liString(i))
        Next


        Return sb.ToString
    End Function


    ''' <summary>
    ''' Same 65000-character blocking as DataservEscapeDataString, but uses Uri.EscapeUriString,
    ''' which leaves URI delimiter characters such as '/', '?' and '&amp;' unescaped.
    ''' </summary>
    Public Shared Function DataservEscapeUriString(ByVal sIncomming As String) As String
        Dim sOutgoing As String = ""
        Dim liString As New List(Of String)
        Dim iPos As Integer = 1
        Dim iBlockSize As Integer = 65000

        Do While iPos <= sIncomming.Length
            'calculate remaining data
            If iBlockSize > sIncomming.Length - iPos Then iBlockSize = sIncomming.Length - iPos + 1
            liString.Add(sIncomming.Substring(iPos - 1, iBlockSize))
            iPos += iBlockSize
        Loop

        For i As Integer = 0 To liString.Count - 1
            liString(i) = Uri.EscapeUriString(liString(i))
        Next

        Dim sbuild As New StringBuilder("")
        For i As Integer = 0 To liString.Count - 1
            sbuild.Append(liString(i))
        Next


        Return sbuild.ToString
    End Function


    ''' <summary>
    ''' Reverses the escaping with Uri.UnescapeDataString, block by block, using the same
    ''' 65000-character blocking.
    ''' </summary>
    Public Shared Function DataservUnescapeUriString(ByVal sIncomming As String) As String
        Dim sOutgoing As String = ""
        Dim liString As New List(Of String)
        Dim iPos As Integer = 1
        Dim iBlockSize As Integer = 65000

        Do While iPos <= sIncomming.Length
            'calculate remaining data
            If iBlockSize > sIncomming.Length - iPos Then iBlockSize = sIncomming.Length - iPos + 1
            liString.Add(sIncomming.Substring(iPos - 1, iBlockSize))
            iPos += iBlockSize
        Loop

        For i As Integer = 0 To liString.Count - 1
            liString(i) = Uri.UnescapeDataString(liString(i))
        Next

        Dim sbuild As New StringBuilder("")
        For i As Integer = 0 To liString.Count - 1
            sbuild.Append(liString(i))
        Next

        Return sbuild.ToString
    End Function

    Public Shared Function EscapeXMLString(sIncoming As String) As String
        ' this method 'escapes/encodes' illegal characters in XML element & attribute names to the format "_xFFFF_". RFC is here:https://www.w3.org/TR/REC-xml/#sec-common-syn
        ' for instance a '#' would be translated to "_x0023_" legal characters will
        ' a-z, 0-9, _, ., -
        ' all other characters will need to be escaped, this is a must have for fields that are based on user input like Tag Names, the wrapper method 'UnescapeXMLString' will translate it back.
        ' NOTE: this is not specific to the chatacter '#' it covers most non-alphanumeric characters.
        Dim sLocal As String = System.Xml.XmlConvert.EncodeName(sIncoming)
        ' New String receives the encoded string converted to a character array, so the result is
        ' an equal string.
        Return New String(sLocal)
    End Function

    Public Shared Function UnescapeXMLString(sIncoming As String) As String
        ' XmlConvert.DecodeName turns _xHHHH_ sequences back into their characters, undoing
        ' EscapeXMLString.
        Dim sLocal As String = System.Xml.XmlConvert.DecodeName(sIncoming)
        Return New String(sLocal)
    End Function


    ''' <summary>
    ''' Inserts spaces at word boundaries in camel-case text and turns underscores into spaces. With
    ''' preserveAcronyms, "HTMLParser" becomes "HTML Parser"; without it, a capital after a capital
    ''' gets no space, so it stays "HTMLParser". With numbers, a digit run gets a space before it:
    ''' "Tag12" becomes "Tag 12".
    ''' </summary>
    Public Shared Function AddSpacesToCamelCase(text As String, preserveAcronyms As Boolean, Optional numbers As Boolean = False) As String
        Dim arrSkip As String() = {"_"}
        ' Null, empty and whitespace-only text all return an empty string, which also guarantees
        ' text(0) exists below.
        If String.IsNullOrWhiteSpace(text) Then
            Return String.Empty
        End If
        Dim newText As StringBuilder = New StringBuilder(text.Length * 2)
        newText.Append(text(0))
        For i As Integer = 1 To text.Length - 1
            ' Only the first digit of a run triggers a space, because the next digit sees a digit
            ' before it.
            If numbers And (Char.IsNumber(text(i)) And Not Char.IsNumber(text(i - 1)) And Not text(i - 1) = " "c) Then ' putting spaces were it makes sense when storing encoded names in DB. 
                newText.Append(" "c)
            End If
            If Char.IsUpper(text(i)) Then
                ' AndAlso binds tighter than OrElse, so this is two alternatives. The first is a
                ' capital after a lowercase or other non-capital character that is not a space or
                ' underscore. The second, with preserveAcronyms, is the last capital of an acronym
                ' that is followed by a non-capital, non-digit character. At 'P' in "HTMLParser"
                ' the second alternative holds.
                If text(i - 1) <> " "c AndAlso Not arrSkip.Contains(text(i - 1)) AndAlso Not Char.IsUpper(text(i - 1)) OrElse preserveAcronyms AndAlso Char.IsUpper(text(i - 1)) AndAlso i < text.Length - 1 AndAlso (Not Char.IsUpper(text(i + 1)) AndAlso Not IsNumeric(text(i + 1))) Then
                    newText.Append(" "c)
                End If
            End If
            ' An underscore becomes the space itself, and the capital after it sees '_' as its
            ' predecessor, so "my_Value" gives "my Value" rather than a double space.
            If arrSkip.Contains(text(i)) Then
                newText.Append(" "c)
            Else
                newText.Append(text(i))
            End If
        Next
        Return newText.ToString()
    End Function

    ''' <summary>
    ''' serializes an onject to the give location, SerializedRuntimeType will be stored in the file with the data. 
    ''' </summary>
    Public Shared Sub SerializeToFile(ByVal obj As Object, ByVal sFileName As String)
        ' Serializes to a uniquely named file in the temp folder first, then copies it over the
        ' target. The temp name matches the pattern CleanupTempDir removes.
        Dim sPath As String = IO.Path.GetTempPath()
        Dim sTmpFileName As String = IO.Path.Combine(sPath, String.Format("tmp{0}.tmp", Guid.NewGuid.ToString))
        Using fs As New FileStream(sTmpFileName, FileMode.OpenOrCreate)
            ' Uses a new BinaryFormatter without the binder that the shared formatter below is
            ' given.
            Dim bf As New BinaryFormatter
            bf.Serialize(fs, obj)
            ' The stream is closed inside the Using so the data is flushed before the copy; the
            ' Dispose at End Using is then harmless.
            fs.Close()
            If File.Exists(sFileName) Then
                File.Delete(sFileName)
            End If
            ' The target is deleted and then overwritten from the temp copy; the temp file itself
            ' is removed after the Using closes.
            File.Copy(sTmpFileName, sFileName, True)
            File.SetAttributes(sTmpFileName, FileAttributes.Normal)
        End Using
        File.Delete(sTmpFileName)
    End Sub


    Public Shared Sub CleanupTempDir()
        Dim sPath As String = IO.Path.GetTempPath()
        ' The pattern is "tmp" plus a 36-character GUID in its default hyphenated layout plus
        ' ".tmp", the shape of the names SerializeToFile creates. Files still locked raise
        ' IOException and are left for a later run.
        For Each sFile In IO.Directory.GetFiles(sPath, "tmp????????-????-????-????-????????????.tmp")
            Try
                File.Delete(sFile)
            Catch ex As IOException
            End Try
        Next
    End Sub

    ''' <summary>
    ''' deserlaizes the content of a file to an object
    ''' </summary>
    Public Shared Function DeserializeFromFile(ByVal sFileName As String) As Object
        ' Any read error from File.ReadAllBytes propagates, while deserialization errors are
        ' turned into Nothing by DeserializeFromBytes.
        Return DeserializeFromBytes(File.ReadAllBytes(sFileName))
    End Function

    ''' <summary>
    ''' Returns Nothing for any failure, including corrupt data or an unknown type, so callers
    ''' cannot tell a failed read from a serialized Nothing.
    ''' </summary>
    Public Shared Function DeserializeFromBytes(btBytes As Byte()) As Object
        Try
            Dim ms As New MemoryStream(btBytes)
            ' The shared formatter is created on first use and given the binder once, by whichever
            ' serializer or deserializer runs first.
            If GlobalBinaryFormatter Is Nothing Then
                GlobalBinaryFormatter = New BinaryFormatter
            End If
            If GlobalBinaryFormatter.Binder Is Nothing Then
                GlobalBinaryFormatter.Binder = DataservSerialBinder.GetInstance
            End If
            Return GlobalBinaryFormatter.Deserialize(ms)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function SerializeToBase64(obj As Object) As String
        Dim ms As MemoryStream = Functions.SerializeToMemoryStream(obj)
        ' ToArray copies the whole stream regardless of Position, so the reset done by
        ' SerializeToMemoryStream does not matter here.
        Return Convert.ToBase64String(ms.ToArray)
    End Function

    ''' <summary>
    ''' Returns Nothing if the Base64 decodes but the payload does not deserialize. A string still
    ''' invalid after the retry throws FormatException from the second decode.
    ''' </summary>
    Public Shared Function DeserializeFromBase64(str As String) As Object

        Dim byteArray As Byte()

        Try
            byteArray = Convert.FromBase64String(str)
        Catch

            ' URL form decoding turns '+' into a space. Restoring '+' lets Base64 that travelled
            ' through a query string decode.
            str = Replace(str, " ", "+")
            byteArray = Convert.FromBase64String(str)

        End Try

        Return DeserializeFromBytes(byteArray)

    End Function

    ''' <summary>
    ''' Lazily created formatter shared by every serializer in this class except SerializeToFile.
    ''' Its Binder is set once and then reused for all later calls.
    ''' </summary>
    Private Shared GlobalBinaryFormatter As BinaryFormatter = Nothing
    ''' <summary>
    ''' Returns a stream positioned at 0, ready for DeserializeFromMemoryStream or ToArray.
    ''' </summary>
    Public Shared Function SerializeToMemoryStream(obj As Object) As MemoryStream


        Dim ms As New MemoryStream
        If GlobalBinaryFormatter Is Nothing Then
            GlobalBinaryFormatter = New BinaryFormatter
        End If
        If GlobalBinaryFormatter.Binder Is Nothing Then
            GlobalBinaryFormatter.Binder = DataservSerialBinder.GetInstance
        End If

        GlobalBinaryFormatter.Serialize(ms, obj)
        ' Without resetting the position, a reader starting from the current position would see an
        ' empty stream.
        ms.Position = 0
        Return ms

    End Function

    ''' <summary>
    ''' Reads from the stream's current position and lets exceptions propagate, unlike
    ''' DeserializeFromBytes.
    ''' </summary>
    Public Shared Function DeserializeFromMemoryStream(ms As MemoryStream) As Object


        If GlobalBinaryFormatter Is Nothing Then
            GlobalBinaryFormatter = New BinaryFormatter
        End If
        If GlobalBinaryFormatter.Binder Is Nothing Then
            GlobalBinaryFormatter.Binder = DataservSerialBinder.GetInstance
        End If
        Return GlobalBinaryFormatter.Deserialize(ms)

    End Function

    ''' <summary>
    ''' Deep-copies a serializable object graph by a round trip through the shared formatter.
    ''' Nothing returns Nothing, and a non-serializable type throws.
    ''' </summary>
    Public Shared Function Clone(obj As Object) As Object

        If obj Is Nothing Then
            Return Nothing
        End If

        Dim ms As MemoryStream = Functions.SerializeToMemoryStream(obj)
        Return Functions.DeserializeFromMemoryStream(ms)

    End Function

    ''' <summary>
    ''' Base64 is decoded and then decompressed with GZip or LZ4 according to its header. The result
    ''' is copied out as bytes for DeserializeFromBytes, so a bad payload returns Nothing.
    ''' </summary>
    Public Shared Function DeserializeCompressedObjectFromBase64(ByVal sCompressedBase64ObjectData As String) As Object

        Dim bsa() As Byte = Convert.FromBase64String(sCompressedBase64ObjectData)
        Dim stream As Stream = Decompress(bsa)
        ' Decompress leaves its output stream positioned at the end, so it must be rewound before
        ' CopyTo or nothing would be copied.
        stream.Position = 0
        Dim read As New MemoryStream
        stream.CopyTo(read)
        Return DeserializeFromBytes(read.ToArray)

    End Function

    ''' <summary>
    ''' Detects the format from the first two bytes: 31, 139 (0x1F 0x8B) is the GZip header, and
    ''' anything else is treated as LZ4. The input must hold at least two bytes. The returned
    ''' MemoryStream is positioned at its end.
    ''' </summary>
    Public Shared Function Decompress(input As Byte()) As System.IO.Stream
        Dim output As New MemoryStream()
        Dim stream As MemoryStream = New MemoryStream(input)
        If input(0) = 31 AndAlso input(1) = 139 Then   '|-we received a GZip Compression 

            Dim unzip As New System.IO.Compression.GZipStream(stream, System.IO.Compression.CompressionMode.Decompress)
            unzip.CopyTo(output)

        Else

            ' The LZ4 block size of 1048576 bytes (1 MiB) matches the one Compress uses, so the
            ' two stay compatible.
            Dim uncompressedStream As New LZ4Stream(stream, LZ4StreamMode.Decompress, LZ4StreamFlags.None, 1048576)
            uncompressedStream.CopyTo(output)

        End If

        Return output
    End Function

    ''' <summary>
    ''' GZip by default, LZ4 when requested. The whole input stream is compressed whatever its
    ''' current position, because ToArray ignores Position.
    ''' </summary>
    Public Shared Function Compress(input As MemoryStream, Optional lz4 As Boolean = False) As Byte()
        Dim output As New MemoryStream()
        Dim osStream As Stream

        If lz4 Then '|- use LZ4 compression
            osStream = New LZ4Stream(output, LZ4StreamMode.Compress, LZ4StreamFlags.None, 1048576)
        Else '|- use GZip
            osStream = New System.IO.Compression.GZipStream(output, System.IO.Compression.CompressionMode.Compress)
        End If

        osStream.Write(input.ToArray, 0, input.Length)
        ' Closing the compressor flushes its final block into output; reading output before this
        ' would return truncated data.
        osStream.Close()
        Return output.ToArray
    End Function


    ''' <summary>
    ''' Appends pseudo-tag rows to drTags: five fixed SPECIAL:: tags, then rows derived from the
    ''' cycle, scanner, circuit, recipe and stream-sampling XML files under sDataPath. drTags is
    ''' ByRef because each ReDim Preserve replaces the array with a larger one.
    ''' </summary>
    Public Shared Sub AppendSpecialTags(ByRef drTags() As DataRow, sDataPath As String)
        ' Later steps take the schema from drTags(0).Table, so without a first row there is no
        ' table to build new rows from.
        If drTags Is Nothing OrElse drTags.Length = 0 Then Return ' No Rows No Point, this happens when building Scope Doc from Dataset
        Dim drNew As DataRow = Nothing
        ' NewRow gives a row with the tag table's columns, which must include Name, GroupName,
        ' Source, TagType and BitPos. The row is only placed in the array and is never added to
        ' the table.
        drNew = drTags(0).Table.NewRow
        drNew("Name") = "SPECIAL::CONFIGURATIONDATAPATH"
        drNew("GroupName") = "SpecialTags"
        drNew("Source") = ""
        drNew("TagType") = DataType.STR
        drNew("BitPos") = 0
        ' ReDim Preserve with the current length as the upper bound adds exactly one slot at the
        ' end for the new row.
        ReDim Preserve drTags(drTags.Length)
        drTags(drTags.Length - 1) = drNew

        drNew = drTags(0).Table.NewRow
        drNew("Name") = "SPECIAL::NOW.TICKS"
        drNew("GroupName") = "SpecialTags"
        drNew("Source") = ""
        drNew("TagType") = DataType.STR
        drNew("BitPos") = 0
        ReDim Preserve drTags(drTags.Length)
        drTags(drTags.Length - 1) = drNew

        drNew = drTags(0).Table.NewRow
        drNew("Name") = "SPECIAL::NOW.SHORT"
        drNew("GroupName") = "SpecialTags"
        drNew("Source") = ""
        drNew("TagType") = DataType.STR
        drNew("BitPos") = 0
        ReDim Preserve drTags(drTags.Length)
        drTags(drTags.Length - 1) = drNew

        drNew = drTags(0).Table.NewRow
        drNew("Name") = "SPECIAL::NOW"
        drNew("GroupName") = "SpecialTags"
        drNew("Source") = ""
        drNew("TagType") = DataType.STR
        drNew("BitPos") = 0
        ReDim Preserve drTags(drTags.Length)
        drTags(drTags.Length - 1) = drNew

        drNew = drTags(0).Table.NewRow
        drNew("Name") = "SPECIAL::COMPUTERNAME"
        drNew("GroupName") = "SpecialTags"
        drNew("Source") = ""
        drNew("TagType") = DataType.STR
        drNew("BitPos") = 0
        ReDim Preserve drTags(drTags.Length)
        drTags(drTags.Length - 1) = drNew

        ' The three sub-steps run in this order, so scan-item tags come before circuit tags, and
        ' stream-sampling tags come last.
        AddScanItemSpecialTags(drTags, sDataPath)

        AddCircuitSpecialTags(drTags, sDataPath)

        AddStreamSampleSpecialTags(drTags, sDataPath)

    End Sub

    ''' <summary>
    ''' Adds two tags per stream-sampling definition. sDataPath must end with a path separator,
    ''' because the file name is appended directly.
    ''' </summary>
    Private Shared Sub AddStreamSampleSpecialTags(ByRef drTags() As DataRow, sDataPath As String)
        Dim sStreamSamplingSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""STREAMSAMPLINGS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""SAMPLING"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""TriggerTag"" type=""xs:string"" />" &
            "              <xs:element name=""TriggerValue"" type=""xs:string"" />" &
            "              <xs:element name=""IndexingTag"" type=""xs:string"" />" &
            "              <xs:element name=""SampleType"" type=""xs:int"" />" &
            "              <xs:element name=""SampleInterval"" type=""xs:int"" />" &
            "              <xs:element name=""OUTPUTMAPPING"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"
        ' Loading the schema first guarantees a SAMPLING table exists even when the file is
        ' missing, in which case the loop below runs zero times.
        Dim dsStreamSampling As New DataSet
        dsStreamSampling.ReadXmlSchema(New System.IO.StringReader(sStreamSamplingSchema))
        If File.Exists(sDataPath & "StreamSampling.xml") Then
            dsStreamSampling.ReadXml(sDataPath & "StreamSampling.xml")
        End If

        For iStreamSamplingIter As Integer = 0 To dsStreamSampling.Tables("SAMPLING").Rows.Count - 1
            Dim drStreamSampling As DataRow = dsStreamSampling.Tables("SAMPLING").Rows(iStreamSamplingIter)
            Dim drNew As DataRow = drTags(0).Table.NewRow
            ' A sampling named Oven gives STREAMSAMPLING::Oven::SAMPLEITEM::SampleIndex and,
            ' below, STREAMSAMPLING::Oven::SAMPLEITEM::SampleTime.
            drNew("Name") = "STREAMSAMPLING::" & drStreamSampling("Name") & "::SAMPLEITEM::SampleIndex"
            drNew("GroupName") = "SpecialTags"
            drNew("Source") = ""
            drNew("TagType") = DataType.STR
            drNew("BitPos") = 0
            ReDim Preserve drTags(drTags.Length)
            drTags(drTags.Length - 1) = drNew

            drNew = drTags(0).Table.NewRow
            drNew("Name") = "STREAMSAMPLING::" & drStreamSampling("Name") & "::SAMPLEITEM::SampleTime"
            drNew("GroupName") = "SpecialTags"
            drNew("Source") = ""
            drNew("TagType") = DataType.STR
            drNew("BitPos") = 0
            ReDim Preserve drTags(drTags.Length)
            drTags(drTags.Length - 1) = drNew

        Next

    End Sub

    ''' <summary>
    ''' For each circuit, adds a start-time tag and a circuit-ID tag. When the circuit's recipe is
    ''' found, it also adds one tag per field of that recipe.
    ''' </summary>
    Private Shared Sub AddCircuitSpecialTags(ByRef drTags() As DataRow, sDataPath As String)
        Dim sCircuitSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""CIRCUITS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""CIRCUIT"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Cycle"" type=""xs:string"" />" &
            "              <xs:element name=""StartOn"" type=""xs:string"" />" &
            "              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />" &
            "              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />" &
            "              <xs:element name=""StepNumberTag"" type=""xs:string"" />" &
            "              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />" &
            "              <xs:element name=""Recipe"" type=""xs:string"" />" &
            "              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />" &
            "              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />" &
            "              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""PRINTLINK"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""name"" type=""xs:string"" />" &
            "                    <xs:element name=""PRINTCONDITION"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""condition"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""FILETEMPLATE"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""name"" type=""xs:string"" />" &
            "                    <xs:element name=""FILESAVECONDITION"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""condition"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""SpawnStyle"" type=""xs:int"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//CIRCUIT"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element>" &
            "</xs:schema>"

        ' The schema's unique constraint on CIRCUIT Name makes ReadXml throw if the file lists a
        ' circuit name twice.
        Dim dsCircuits As New DataSet
        dsCircuits.ReadXmlSchema(New System.IO.StringReader(sCircuitSchema))
        ' Without Circuit.xml the CIRCUIT table stays empty and no circuit tags are added.
        If File.Exists(sDataPath & "Circuit.xml") Then
            dsCircuits.ReadXml(sDataPath & "Circuit.xml")
        End If

        Dim sRecipeSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""RECIPES"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""RECIPE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Display"" type=""xs:string"" />" &
            "              <xs:element name=""ShowToUser"" type=""xs:boolean"" />" &
            "              <xs:element name=""SourceTable"" type=""xs:string"" />" &
            "              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />" &
            "              <xs:element name=""LookupField"" type=""xs:string"" />" &
            "              <xs:element name=""XAMLFile"" type=""xs:string"" />" &
            "              <xs:element name=""TriggerField"" type=""xs:string"" />" &
            "              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />" &
            "              <xs:element name=""RecipeField"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Source"" type=""xs:string"" />" &
            "                    <xs:element name=""Destination"" type=""xs:string"" />" &
            "                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">
            <xs:selector xpath="".//RECIPE"" />
            <xs:field xpath=""Name"" />
            </xs:unique>  </xs:element>" &
            "</xs:schema>"

        Dim dsRecipes As New DataSet
        ' Reading the nested schema makes the DataSet create a RECIPE_Id key that links each
        ' RecipeField row to its RECIPE row; the lookup below relies on it.
        dsRecipes.ReadXmlSchema(New System.IO.StringReader(sRecipeSchema))
        If File.Exists(sDataPath & "Recipe.xml") Then
            dsRecipes.ReadXml(sDataPath & "Recipe.xml")
        End If

        For iCircuitIter As Integer = 0 To dsCircuits.Tables("CIRCUIT").Rows.Count - 1
            Dim drCircuit As DataRow = dsCircuits.Tables("CIRCUIT").Rows(iCircuitIter)
            Dim drNew As DataRow = drTags(0).Table.NewRow
            ' Circuit C1 gives RUNNINGCIRCUIT::C1::SPECIAL::CircuitStartTime here and
            ' RUNNINGCIRCUIT::C1::SPECIAL::CIRCUITID next.
            drNew("Name") = "RUNNINGCIRCUIT::" & drCircuit("Name") & "::SPECIAL::CircuitStartTime"
            drNew("GroupName") = "SpecialTags"
            drNew("Source") = ""
            drNew("TagType") = DataType.STR
            drNew("BitPos") = 0
            ReDim Preserve drTags(drTags.Length)
            drTags(drTags.Length - 1) = drNew

            drNew = drTags(0).Table.NewRow
            drNew("Name") = "RUNNINGCIRCUIT::" & drCircuit("Name") & "::SPECIAL::CIRCUITID"
            drNew("GroupName") = "SpecialTags"
            drNew("Source") = ""
            drNew("TagType") = DataType.STR
            drNew("BitPos") = 0
            ReDim Preserve drTags(drTags.Length)
            drTags(drTags.Length - 1) = drNew

            ' The circuit stores its recipe as "RECIPE::" plus the name, the same key
            ' FillObjectCombo builds. The prefix is stripped to match the recipe's plain Name.
            Dim drRecipe() As DataRow = dsRecipes.Tables("RECIPE").Select("Name='" & Replace(drCircuit("Recipe"), "RECIPE::", "") & "'")
            ' Recipe tags are added only when exactly one recipe matches; no match, or more than
            ' one, adds none.
            If drRecipe.Length = 1 Then
                Dim drRecipeFields() As DataRow = dsRecipes.Tables("RecipeField").Select("RECIPE_Id=" & drRecipe(0)("RECIPE_Id").ToString)
                For iRecipeFieldsIter As Integer = 0 To drRecipeFields.Length - 1
                    drNew = drTags(0).Table.NewRow
                    ' With recipe fields whose Source is Speed and Temp, circuit C1 gets
                    ' RUNNINGCIRCUIT::C1::ACTIVERECIPE::Speed and
                    ' RUNNINGCIRCUIT::C1::ACTIVERECIPE::Temp.
                    drNew("Name") = "RUNNINGCIRCUIT::" & drCircuit("Name") & "::ACTIVERECIPE::" & drRecipeFields(iRecipeFieldsIter)("Source")
                    drNew("GroupName") = "SpecialTags"
                    drNew("Source") = ""
                    drNew("TagType") = DataType.STR
                    drNew("BitPos") = 0
                    ReDim Preserve drTags(drTags.Length)
                    drTags(drTags.Length - 1) = drNew
                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds one tag for each pair of a cycle and an outgoing scan item: two cycles and three
    ''' outgoing items give six rows.
    ''' </summary>
    Private Shared Sub AddScanItemSpecialTags(ByRef drTags() As DataRow, sDataPath As String)
        Dim sCycleSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""CYCLES"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""CYCLE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""StringModeTag"" type=""xs:string"" />" &
            "              <xs:element name=""NumericModeTag"" type=""xs:string"" />" &
            "              <xs:element name=""BarcodePermissionTag"" type=""xs:string"" />" &
            "              <xs:element name=""StartCycleIdentity"" type=""xs:string"" />" &
            "              <xs:element name=""WATCHDOGRULE"" maxOccurs=""unbounded"" minOccurs=""0"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""Action"" type=""xs:int"" />" &
            "                    <xs:element name=""Prompt"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""AUTOSTART"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "             <xs:element name=""DATASERVINFICON"" maxOccurs=""unbounded"" minOccurs=""0"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//CYCLE"" />
              <xs:field xpath=""Name"" />
              </xs:unique>  </xs:element>" &
            "</xs:schema>"

        ' Reading the schema before the file keeps the CYCLE table defined when Cycle.xml is
        ' absent, and its unique Name constraint rejects duplicate cycle names.
        Dim dsCycle As New DataSet
        dsCycle.ReadXmlSchema(New System.IO.StringReader(sCycleSchema))
        If File.Exists(sDataPath & "Cycle.xml") Then
            dsCycle.ReadXml(sDataPath & "Cycle.xml")
        End If

        Dim sScannerConfSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""SCANNERCONFIG"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element maxOccurs=""unbounded"" name=""ScanItem"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Display"" default="""" type=""xs:string"" />" &
            "              <xs:element name=""Type"" type=""xs:string"" />" &
            "              <xs:element name=""SubstringType"" minOccurs=""0"" type=""xs:int""/>" &
            "              <xs:element name=""BranchConditional"" minOccurs=""0"" type=""xs:string""/>" &
            "              <xs:element name=""Source"" />" &
            "              <xs:element name=""Start"" type=""xs:string"" />" &
            "              <xs:element name=""Stop"" />" &
            "              <xs:element name=""Length"" />" &
            "              <xs:element name=""ShowManual"" type=""xs:boolean"" />" &
            "              <xs:element name=""EarlyScan"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element minOccurs=""0"" name=""Validation"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Rule"" type=""xs:string"" />" &
            "                    <xs:element name=""Action"" type=""xs:int"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"

        Dim dsScannerConfig As New DataSet
        dsScannerConfig.ReadXmlSchema(New System.IO.StringReader(sScannerConfSchema))
        If File.Exists(sDataPath & "ScannerConfig.xml") Then
            dsScannerConfig.ReadXml(sDataPath & "ScannerConfig.xml")
        End If

        ' Only scan items whose Type is exactly 'Outgoing' take part.
        Dim drOutgoingScanItems() As DataRow = dsScannerConfig.Tables("ScanItem").Select("Type='Outgoing'")

        ' Tables("Cycle") finds the CYCLE table because DataSet table lookup falls back to a
        ' case-insensitive match when the name is unique.
        For iCycleIter As Integer = 0 To dsCycle.Tables("Cycle").Rows.Count - 1
            For iOutGoingIter As Integer = 0 To drOutgoingScanItems.Count - 1
                Dim drNew As DataRow = drTags(0).Table.NewRow
                ' Cycle Main with scan item Serial gives RunningCycle.Main.SCANITEM.Serial, in the
                ' separate SpecialStreams group and dotted rather than "::"-separated.
                drNew("Name") = "RunningCycle." & dsCycle.Tables("Cycle").Rows(iCycleIter)("Name") & ".SCANITEM." & drOutgoingScanItems(iOutGoingIter)("Name")
                drNew("GroupName") = "SpecialStreams"
                drNew("Source") = ""
                drNew("TagType") = DataType.STR
                drNew("BitPos") = 0
                ReDim Preserve drTags(drTags.Length)
                drTags(drTags.Length - 1) = drNew
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the tag value text, or Nothing with sMessage set to the engine's reply or the
    ''' exception text. Callers must check for Nothing rather than for an empty string.
    ''' </summary>
    Public Shared Function GetSingleTagValueFromDataservEngine(host As String, port As String, fulltagname As String, ByRef sMessage As String) As String

        '|-  Reads the value of a single tag from the remote dataserv tag engine.
        '|-  On failure sMessage holds the reason and Nothing is returned.

        Dim tagds As New DataSet
        Try
            ' The schema types ResponseStatus as int and ObjectData as string, so the comparisons
            ' and returns below work on typed columns.
            tagds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
                 "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                 "  <xs:element name=""DataServ_Response"">" &
                 "    <xs:complexType>" &
                 "      <xs:sequence>" &
                 "        <xs:element name=""Response"">" &
                 "          <xs:complexType>" &
                 "            <xs:sequence>" &
                 "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                 "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                 "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                 "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                 "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                 "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                 "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                 "            </xs:sequence>" &
                 "          </xs:complexType>" &
                 "        </xs:element>" &
                 "      </xs:sequence>" &
                 "    </xs:complexType>" &
                 "  </xs:element>" &
                 "</xs:schema>"))
            ' fulltagname goes into the query as it is, in the form TAGGROUP::Group::TAG::Name
            ' used elsewhere in this class.
            tagds.ReadBeltadorEngineXML(String.Format("http://{0}:{1}/Read?TagScope=TAG&VALUEONLY=True&TagName={2}", host, port, fulltagname))

            ' Tables(0) is the Response table, the only table the schema defines.
            If tagds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                Return tagds.Tables(0).Rows(0)("ObjectData")
            Else
                ' On a non-success status the engine's ObjectData carries the reason.
                sMessage = tagds.Tables(0).Rows(0)("ObjectData")
                Return Nothing
            End If
        Catch ex As Exception
            ' Covers network errors, malformed XML and an empty response, where Rows(0) does not
            ' exist.
            sMessage = ex.Message
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' myGetDataCommand is used as the XML source for ReadXml, so callers pass a full request URL.
    ''' The reply's ObjectData holds a serialized DataSet in Base64, compressed or not. Nothing is
    ''' returned on any failure, with sMessage explaining why.
    ''' </summary>
    Public Shared Function GetTableDataFromDataservEngine(myGetDataCommand As String, ByRef sMessage As String) As DataSet '|-  The DataServ Command data sting " TableName@Criteria" passed by the calling procedure

        '|-  we are getting the LookupSource from an external request from a Table
        '|-  Set the SOURCE to: "FROMEXTERNALTABLESOURCEPATH:TableName@Criteria"
        Dim OutgoingData As New DataSet
        Dim dsGetData As DataSet = Nothing

        OutgoingData.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
                             "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                             "  <xs:element name=""DataServ_Response"">" &
                             "    <xs:complexType>" &
                             "      <xs:sequence>" &
                             "        <xs:element name=""Response"">" &
                             "          <xs:complexType>" &
                             "            <xs:sequence>" &
                             "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                             "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                             "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                             "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                             "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                             "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                             "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                             "            </xs:sequence>" &
                             "          </xs:complexType>" &
                             "        </xs:element>" &
                             "      </xs:sequence>" &
                             "    </xs:complexType>" &
                             "  </xs:element>" &
                             "</xs:schema>"))
        Try

            ' ReadXml is called before the Try can catch schema problems, but the schema itself
            ' was loaded above and outside it.
            OutgoingData.ReadXml(myGetDataCommand)

            If OutgoingData.Tables("Response").Rows(0)("ResponseStatus") = 1 Then

                ' ObjectCompressed picks the decoder: compressed payloads go through the GZip/LZ4
                ' detection, and plain ones decode directly.
                If CBool(OutgoingData.Tables("Response").Rows(0)("ObjectCompressed")) Then
                    dsGetData = DeserializeCompressedObjectFromBase64(OutgoingData.Tables("Response").Rows(0)("ObjectData"))
                Else
                    dsGetData = DeserializeFromBase64(OutgoingData.Tables("Response").Rows(0)("ObjectData"))
                End If
            Else
                ' The engine's ObjectData text is quoted in the message so callers can show it to
                ' the user.
                sMessage = "Failed to get Data from Dataserv Engine: '" & OutgoingData.Tables("Response").Rows(0)("ObjectData") & "'"
            End If

        Catch ex As Exception
            ' The stack trace is included, so this message is meant for logs more than for users.
            sMessage = "Failed to get Data from Dataserv Engine." & vbNewLine & ex.Message & vbNewLine & ex.StackTrace
        End Try

        ' Also Nothing when deserialization failed silently, in which case sMessage may still be
        ' empty.
        Return dsGetData

    End Function

    ''' <summary>
    ''' Gets Row Count for given table.
    ''' </summary>
    ''' <param name="sHost">Dataserv Engine Host</param>
    ''' <param name="sPort">Dataserv Engine Port</param>
    ''' <param name="sTableName">Dataserv Lookup Table</param>
    ''' <returns>the row count, or -1 on failure</returns>
    Public Shared Function GetRowCount(sHost As String, sPort As String, sTableName As String) As Integer
        ' The table name is appended as it is. The endpoint replies with the count as ObjectData
        ' text.
        Dim sURI As String = "http://" & sHost & ":" & sPort & "/GetRowCount?Table=" & sTableName
        Dim dsResponse As New DataSet

        Try
            dsResponse.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
                                     "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                                     "  <xs:element name=""DataServ_Response"">" &
                                     "    <xs:complexType>" &
                                     "      <xs:sequence>" &
                                     "        <xs:element name=""Response"">" &
                                     "          <xs:complexType>" &
                                     "            <xs:sequence>" &
                                     "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                                     "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                                     "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                                     "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                                     "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                                     "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                                     "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                                     "            </xs:sequence>" &
                                     "          </xs:complexType>" &
                                     "        </xs:element>" &
                                     "      </xs:sequence>" &
                                     "    </xs:complexType>" &
                                     "  </xs:element>" &
                                     "</xs:schema>"))
            ' ReadXml with a URI string fetches the document over HTTP itself.
            dsResponse.ReadXml(sURI)
            ' The count is converted from ObjectData text; a non-numeric reply throws and is
            ' turned into -1 by the catch.
            If dsResponse.Tables("Response").Rows(0)("ResponseStatus") = 1 Then
                ' all is good
                Return CType(dsResponse.Tables("Response").Rows(0)("ObjectData"), Integer)
            Else
                ' -1 is the single failure value, whether for a non-success status, network errors
                ' or parse errors.
                Return -1
            End If
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Downloads a whole table page by page and merges the pages into one DataTable. Nothing is
    ''' returned if the row count cannot be read, if the table is empty, or if any page fails. In
    ''' those cases sMessage holds the reason, or stays as it was for an empty table.
    ''' </summary>
    Public Shared Function GetPagedRemoteData(sHost As String, sPort As String, sTableName As String, iRowsPerPage As Integer, ByRef sMessage As String) As DataTable

        Dim sGetRowCountURI As String = "http://" & sHost & ":" & sPort & "/GetData?Table=" & sTableName & "&SortField=&SortDirection=ASC&Criteria=&RowsPerPage=" & iRowsPerPage.ToString
        Dim dtRet As DataTable = Nothing
        ' The count is fetched first because the number of pages to request is derived from it.
        Dim iRowCount As Integer = GetRowCount(sHost, sPort, sTableName)
        If iRowCount > -1 Then
            'Get totla pages
            Dim iPageCount As Integer = Math.Ceiling(iRowCount / iRowsPerPage)

            ' Pages are numbered from 1. For 250 rows at 100 per page the ceiling is 3, so pages
            ' 1, 2 and 3 are requested. Zero rows means no request at all.
            For iPageIter As Integer = 1 To iPageCount
                ' Cleared before each page so a message left by an earlier page does not survive a
                ' later success.
                sMessage = ""
                Dim sURI As String = sGetRowCountURI & "&PageNumber=" & iPageIter.ToString
                Dim dsResponse As DataSet = GetTableDataFromDataservEngine(sURI, sMessage)
                ' A single failed page discards everything gathered so far, so the caller never
                ' receives a partial table.
                If dsResponse Is Nothing Then
                    dtRet = Nothing
                    Exit For
                Else
                    If iPageIter = 1 Then
                        ' The first page is copied with its schema, which gives later pages a
                        ' table with matching columns to import into.
                        dtRet = dsResponse.Tables(0).Copy
                    Else
                        ' ImportRow copies each row with its values and row state into dtRet,
                        ' which is separate from the response's table.
                        For Each dr As DataRow In dsResponse.Tables(0).Rows
                            dtRet.ImportRow(dr)
                        Next
                    End If
                End If
            Next
        Else
            'we failed to retrieve toal rows.
            sMessage = "Failed to retrieve total rows from Engine."
        End If
        Return dtRet
    End Function

    ''' <summary>
    ''' Returns True when validation is off or the supplied operator ID passes the configured check,
    ''' and False otherwise. ResultOPID starts as the supplied ID and is replaced only by a
    ''' successful ONQUERY lookup. Configuration comes from three engine tags, read through
    ''' GetSingleTagValueFromDataservEngine.
    ''' </summary>
    Public Shared Function OperatorIDValidationCheck(host As String, port As String, SuppliedOPID As String, Optional ByRef ResultOPID As String = "") As Boolean

        'This routine is intended to validate a supplied operator ID against any control mechanisms that have been put in place by
        'the application deployment. This is done with a number of dataserv tags hosted in the "CalveVel Items" Tag Group.
        '
        'The first is EnableOPIDValidation which can be -1 or True to enable the validation. Any other value disables it
        'and the function will return true.
        '
        'The Second tag we look to is OPIDValidationParameter.
        '   It holds a prefix and an argument separated by ':'.
        '   With the prefix "REGEX:" the argument is a regex rule that is processed against the SuppliedOPID.
        '   Otherwise the argument is a query that is run against the database named in OPIDValidationConnectionString.

        ResultOPID = SuppliedOPID 'Copy the Supplied OPID into the Result OPID regardless of the situation we will return something in this field.


        Dim OPIDValidationFeatureEnabled As Boolean = True
        Dim OPIDValidationTagName As String = "TAGGROUP::CalveVel Items::TAG::EnableOPIDValidation"
        Dim OPIDValidationParameterTagName As String = "TAGGROUP::CalveVel Items::TAG::OPIDValidationParameter"
        Dim OPIDValidationConnectionString As String = "TAGGROUP::CalveVel Items::TAG::OPIDValidationConnectionString"
        Dim sMess As String = ""

        ' Validation is on only for the exact strings "-1" or "True". A missing tag, an
        ' unreachable engine or any other value leaves it off, and the method returns True.
        Dim OPIDValidationFeatureEnabledValueString As String = GetSingleTagValueFromDataservEngine(host, port, OPIDValidationTagName, sMess)
        'first we get the data we need.
        If Not OPIDValidationFeatureEnabledValueString Is Nothing AndAlso (OPIDValidationFeatureEnabledValueString.Equals("-1") OrElse OPIDValidationFeatureEnabledValueString.Equals("True")) Then

            'Then we need to determine if the parameters are set such that we can perform the validation operation
            Dim OPIDValidationParameterString As String = GetSingleTagValueFromDataservEngine(host, port, OPIDValidationParameterTagName, sMess)
            ' A blank parameter with validation on fails closed: the method logs and returns False
            ' instead of letting everyone through.
            If OPIDValidationParameterString Is Nothing OrElse (OPIDValidationParameterString.Trim.Equals("")) Then
                SubmitRemoteLog(host, port, "EnableOPIDValidation is True, but OPIDValidationParameter is Not Set Correctly.", 87)
                Return False 'OPID Validation Failed
            Else

                'now we have a real Validation Parameter Setting we can validate based on it.
                '    so we will parse that string now.
                '    then we will preform the check of the supplied OPID by its criteria.

                Dim sValidationType As String = ""
                Dim sValidationParameter As String = ""

                'Split the prefix off
                Dim Options As String() = OPIDValidationParameterString.Split(New Char() {":"c}, 2)
                'Assign the prefix that denotes teh method of parameterization for the checking of the supplied operator ID
                sValidationType = Options(0)
                ' The split keeps everything after the first colon, so a pattern that itself
                ' contains colons stays whole. "REGEX:^\d{4}$" gives the type REGEX and the
                ' pattern ^\d{4}$.
                sValidationParameter = Options(1)

                'perform a regex check
                If sValidationType.Equals("REGEX", StringComparison.CurrentCultureIgnoreCase) Then

                    ' Regex.Match succeeds on a match anywhere in the text, so a pattern passes or
                    ' fails whole IDs only if it is anchored. "\d" accepts "A1", while "^\d{4}$"
                    ' accepts only four digits.
                    Dim MyRegexMatches As Match = Regex.Match(SuppliedOPID, sValidationParameter, RegexOptions.IgnoreCase)

                    ' A regex pass falls through to the final Return True, leaving ResultOPID
                    ' unchanged.
                    If Not MyRegexMatches.Success Then
                        Return False
                    End If

                Else
                    'This portion is used to perform a check of the given OPID against a database resident list of IDs.
                    ' Thi method has two sub methods
                    '   QUERY: passes if the query returns rows and one of them has the supplied OPID in its field named OPID.
                    '
                    '   ONQUERY: works like QUERY, and in addition the value of the field named ResultOPID of the matching record
                    '       replaces the originally supplied operator ID. the idea here is that you can do things like a badge
                    '       swipe into your workstation without typing in any specific user credentials.

                    ' The connection string for the query is held in a tag.

                    Dim connectionString As String = GetSingleTagValueFromDataservEngine(host, port, OPIDValidationConnectionString, sMess)

                    ' Any prefix other than REGEX is handled as a query, so this connection-string
                    ' tag is needed for QUERY, ONQUERY and anything else.
                    If connectionString Is Nothing OrElse String.IsNullOrEmpty(connectionString) Then
                        SubmitRemoteLog(host, port, "EnableOPIDValidation is True, but OPIDValidationParameter is Not Set Correctly.", 87)
                        Return False 'OPID Validation Failed
                    End If

                    ' in this method we will get a resultset by making a database call and pulling the query.
                    Dim OPIDValidationCheckDataSet As New DataSet()

                    ' first look into this as a sql conenction string to sql.
                    Using connection = New SqlConnection(connectionString)

                        ' The SQL text is the parameter after the colon. It runs against the
                        ' connection string held in the tag.
                        Dim cmd As New SqlCommand()
                        cmd.Connection = connection
                        cmd.CommandText = sValidationParameter
                        cmd.CommandType = CommandType.Text

                        Dim AdapterSelect As SqlDataAdapter = New SqlDataAdapter(cmd)
                        Try
                            ' Fill opens and closes the connection itself, so no explicit Open is
                            ' needed. A failure is logged and turned into a Nothing dataset, which
                            ' fails the check below.
                            AdapterSelect.Fill(OPIDValidationCheckDataSet)
                        Catch Excp As Exception
                            SubmitRemoteLog(host, port, $"QUERY OPID Validation Failed To Execute Query. Query: '{sValidationParameter}' Message: '{Excp.Message}", 87)
                            OPIDValidationCheckDataSet = Nothing
                        End Try
                    End Using

                    ' Check to see if we have anything in our dataset
                    'if we do not then ther we go this check fails. 
                    If OPIDValidationCheckDataSet Is Nothing OrElse OPIDValidationCheckDataSet.Tables.Count <= 0 Then
                        ' A query that runs but returns no rows still yields one table, so it
                        ' passes this test and fails at the OPID lookup instead.
                        SubmitRemoteLog(host, port, $"QUERY OPID Validation, Query Result was Nothing or Had No Data. Query: '{sValidationParameter}", 87)
                        Return False ' query load failed we will now fail.
                    End If

                    'AT this point we have received data so we are ready to do the comparison and return what we need.

                    ' Lets see if we can find a record in the data based on the surrounding criteria. (supplied operator ID)
                    Dim RowsMatchingCriteria() As DataRow = OPIDValidationCheckDataSet.Tables(0).Select("OPID = '" & Replace(SuppliedOPID, "'", "''") & "'")

                    'do we have any rows in the data that match based on our criteria
                    If RowsMatchingCriteria.Count > 0 Then
                        'the comparison was successful,

                        'which operation did we request, QUERY or ONQUERY?
                        If sValidationType.Equals("ONQUERY", StringComparison.CurrentCultureIgnoreCase) Then
                            'we need to query for a result in the table and attempt to set the result opid with that data.
                            ResultOPID = RowsMatchingCriteria.First()("ResultOPID")
                        End If

                        ' For QUERY the ID passes unchanged. For ONQUERY, ResultOPID was just
                        ' replaced with the ResultOPID column of the first matching row.
                        Return True ' query load worked.

                    Else
                        'the comparison was not successful
                        Return False

                    End If

                End If

            End If
        End If

        'the validation is disabled or passed.
        Return True

    End Function

    ''' <summary>
    ''' Replaces the directive %n in sPercentString with sValue, where n is iParameterNumber. An
    ''' optional form %n.d formats a numeric value with d decimals. The offsets below assume n is a
    ''' single digit.
    ''' </summary>
    Public Shared Function ReplacePercent(ByVal sPercentString As String, sValue As String, iParameterNumber As Integer) As String

        Dim iNumberedFormat As Integer = -1
        Dim sDirective As String = "%" & iParameterNumber.ToString
        ' Only the first occurrence is inspected for a format suffix; Replace at the end
        ' substitutes every occurrence of the final directive.
        Dim iPos As Integer = sPercentString.IndexOf(sDirective)
        If iPos > -1 Then 'directive found
            'check for %x.y formating
            If Mid(sPercentString, iPos + 3, 1) = "." Then
                'found number format
                iNumberedFormat = CType(Mid(sPercentString, iPos + 4, 1), Integer)
                ' For "Weight %1.2 kg", IndexOf gives 7, Mid at 10 (1-based) is ".", and Mid at 11
                ' is "2". The directive becomes "%1.2".
                sDirective &= "." & iNumberedFormat.ToString
            End If
        End If

        '//If the type of PI parameter is usually a number and we havfe specified a format then format it appriopriately
        If iNumberedFormat > -1 AndAlso IsNumeric(sValue) Then
            ' FormatNumber uses the current culture, so 3.14159 with 2 decimals gives "3.14", and
            ' large values gain group separators. A non-numeric value is inserted unformatted.
            sValue = FormatNumber(sValue, iNumberedFormat)
        End If

        ' "Weight %1.2 kg" with 3.14159 therefore becomes "Weight 3.14 kg".
        Return Replace(sPercentString, sDirective, sValue)
    End Function


    ''' <summary>
    ''' Left-pads with zeros to at least iLength characters: 7 with length 3 gives "007". Values
    ''' already that long or longer are returned unchanged.
    ''' </summary>
    Public Shared Function MakeLength(ByVal iValue As Integer, ByVal iLength As Integer) As String

        Dim sValue As String = iValue.ToString
        Do While sValue.Length < iLength
            sValue = "0" & sValue
        Loop
        Return sValue

    End Function

    Public Shared Function TimeStampFileName(ByVal sFile As String) As String
        'takes a filename string and adds a sort date to the name before the file extension.
        Dim sParsed() As String = Split(sFile, ".")
        ' Inserts the timestamp after the first dot-separated part. "Tags.xml" becomes
        ' "Tags.<yyyy-MM-dd-HH-mm-ss>.xml", and only the first two parts of the name are used.
        Return sParsed(0) & "." & SortDate() & "." & sParsed(1)
    End Function

    Public Shared Function SortDate() As String
        ' A fixed-width timestamp down to the second, whose text order matches time order. It uses
        ' local time.
        Return Now.ToString("yyyy-MM-dd-HH-mm-ss")
    End Function

    ''' <summary>
    ''' Looks up the Content Type value under the extension's key in HKEY_CLASSES_ROOT, falling back
    ''' to text/html. When the file does not exist, sFile itself is used as the key name, so passing
    ''' ".pdf" also works.
    ''' </summary>
    Public Shared Function GetMimeType(ByVal sFile As String) As String
        Dim myFile As IO.FileInfo = Nothing
        If IO.File.Exists(sFile) Then
            myFile = New IO.FileInfo(sFile)
        End If
        Dim regroot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
        ' The root key is closed right after opening the subkey; the subkey handle stays usable
        ' and is closed at the end.
        Dim regext As Microsoft.Win32.RegistryKey = regroot.OpenSubKey(If(myFile Is Nothing, sFile, myFile.Extension))
        regroot.Close()
        Dim sContentType As String
        If regext Is Nothing Then
            sContentType = "text/html"
        Else
            sContentType = regext.GetValue("Content Type")
            ' GetValue returns Nothing when the value is absent, and VB treats Nothing = "" as
            ' True, so a missing value also falls back to text/html.
            If sContentType = "" Then
                sContentType = "text/html"
            Else
            End If
        End If
        If Not regext Is Nothing Then regext.Close()
        Return sContentType
    End Function

    Public Shared Function PingAddress(ByVal sAddress As String) As System.Net.NetworkInformation.PingReply
        Dim ping As New System.Net.NetworkInformation.Ping
        ' A synchronous ping that blocks the caller until a reply or the default timeout. An
        ' unresolvable address throws rather than returning a reply.
        Return ping.Send(sAddress)
    End Function

    ''' <summary>
    ''' Builds a plain-text report with one block per network interface: description, status,
    ''' unicast addresses, type with the DHCP flag when IPv4 is present, and MAC address.
    ''' </summary>
    Public Shared Function GetNetworkInfo() As String


        Dim networkInterfaces As Net.NetworkInformation.NetworkInterface() = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim sBuild As New System.Text.StringBuilder(String.Format("Network Configuration for '{0}'", System.Environment.MachineName))
        sBuild.Append(vbNewLine)
        For Each ni In networkInterfaces
            ' Errors are caught per interface, so one failing interface does not stop the report.
            ' Lines appended for it before the failure stay in the text.
            Try
                Dim properties As Net.NetworkInformation.IPInterfaceProperties = ni.GetIPProperties()
                sBuild.Append(String.Format(" - {0}", ni.Description))
                sBuild.Append(vbNewLine)
                sBuild.Append(String.Format("   - {0}", ni.OperationalStatus.ToString()))
                sBuild.Append(vbNewLine)
                sBuild.Append(String.Format("   - {0}", String.Join(";", properties.UnicastAddresses.Select(Function(x) x.Address.ToString()))))
                sBuild.Append(vbNewLine)
                ' Only the IPv4 branch reports DHCP; the IPv6 and fallback branches print just the
                ' interface type.
                If properties.GetIPv4Properties IsNot Nothing Then
                    sBuild.Append(String.Format("   - {0} - DHCP: {1}", ni.NetworkInterfaceType.ToString(), properties.GetIPv4Properties.IsDhcpEnabled))
                ElseIf properties.GetIPv6Properties IsNot Nothing Then
                    sBuild.Append(String.Format("   - {0}", ni.NetworkInterfaceType.ToString()))
                Else
                    sBuild.Append(String.Format("   - {0}", ni.NetworkInterfaceType.ToString()))
                End If
                sBuild.Append(vbNewLine)
                ' PhysicalAddress.ToString gives the hex digits without separators.
                sBuild.Append(String.Format("   - {0}", ni.GetPhysicalAddress().ToString()))
                sBuild.Append(vbNewLine)
                sBuild.Append(vbNewLine)
            Catch ex As Exception

            End Try

        Next

        Return sBuild.ToString

    End Function

    ''' <summary>
    ''' Resolves a MAC address for an IPv4 address with an ARP request and returns it as
    ''' hyphen-separated hex pairs, one per byte reported.
    ''' </summary>
    Public Shared Function GetMAC(ip As String) As String

        Dim addr As IPAddress = IPAddress.Parse(ip)
        ' The buffer has 7 slots because of VB's upper-bound declaration; length starts at the
        ' buffer size and SendARP updates it.
        Dim mac(6) As Byte, length As Integer = mac.Length
        ' IPAddress.Address holds the IPv4 bytes in the order SendARP expects for DestIP. The
        ' source address 0 lets the system choose the interface.
        SendARP(CType(addr.Address, UInteger), 0, mac, length)
        ' Only the number of bytes SendARP reported is formatted, so a six-byte address gives six
        ' hex pairs joined by hyphens.
        Dim sMAC As String = BitConverter.ToString(mac, 0, length)
        Return sMAC

    End Function

    ''' <summary>
    ''' Safley splits a connection string with a pos shadow against similar key issues. this is a sql server because they would allow for duplicate keys in the connection string and use the last one as the shiny one. 
    ''' </summary>
    Public Shared Function SplitSQLConnectionString(connectionString As String) As Dictionary(Of String, String)
        ' Splits a connection string into a dictionary with uppercased keys. The first value for a
        ' key wins and later duplicates are ignored. A key without '=' gets the value "True". For
        ' "Server=a;Integrated Security;server=b" the result is SERVER = a and INTEGRATED SECURITY
        ' = True.
        Dim dictionary As New Dictionary(Of String, String)()

        ' /** Split Connection String parameters into key/value pairs */
        Dim keyValuePairs() As String = connectionString.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)

        For Each keyValuePair As String In keyValuePairs
            ' /** Split key/value pair to key and value */
            Dim keyValueArray() As String = keyValuePair.Split(New String() {"="}, StringSplitOptions.RemoveEmptyEntries)
            ' With RemoveEmptyEntries on both splits, the ";;" gaps are already dropped, and this
            ' guard covers a segment that splits to nothing.
            If keyValueArray.Count = 0 Then
                ' /** there is nothing in the scalar, this should never happen but if it does just continue */
                Continue For
            End If

            ' Keys are compared uppercased but not trimmed, so " Server" and "Server" are
            ' different keys.
            If dictionary.ContainsKey(keyValueArray(0).ToUpper()) Then
                'we do no overwrite the first value of a key. 
                Continue For
            End If

            ' /** Add key value to dictionary */
            Dim value As String = ""
            ' A lone key is stored as "True", which treats flag-style entries as switched on.
            If keyValueArray.Count = 1 Then
                value = "True"
            ElseIf keyValueArray.Count >= 2 Then
                value = keyValueArray(1)
            End If

            ' Only the text between the first and second '=' is kept as the value.
            dictionary.Add(keyValueArray(0).ToUpper(), value)

        Next

        ' /** Return dictionary for use latter */
        Return dictionary
    End Function

End Class
End Namespace
