' Takes serializable snapshots of drives, folders and files. Each constructor reads the live
' System.IO object once and copies its values into private fields, so later reads return the
' captured state rather than the disk's current state. BeltadorDrive builds a
' BeltadorDirectoryInfo for its root when the drive is ready. That folder builds BeltadorFileInfo
' entries for its files and one level of child folders. BeltaDorFile pairs a BeltadorFileInfo with
' the file's bytes and can write both back with Save, while the four collection classes are
' lock-guarded typed lists for these types.
Imports System.IO
''' <summary>
''' Typed list over CollectionBase. Only Add, Item and Remove take objSyncLock; inherited members
''' such as Count, RemoveAt, Clear and enumeration do not. CollectionBase validation rejects Nothing
''' with ArgumentNullException.
''' </summary>
<Serializable()> Public Class BeltadorDirectoryInfoCollection
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' One lock object per collection instance, shared by Add, Item and Remove.
    ''' </summary>
    Private objSyncLock As New Object

    ''' <summary>
    ''' Returns the index the value was stored at, for example 0 for the first entry.
    ''' </summary>
    Public Overridable Function Add(ByVal value As BeltadorDirectoryInfo) As Integer
        SyncLock objSyncLock
            Return List.Add(value)
        End SyncLock
    End Function

    Public Overridable Property Item(ByVal index As Integer) As BeltadorDirectoryInfo
        Get
            SyncLock objSyncLock
                Return CType(List(index), BeltadorDirectoryInfo)
            End SyncLock
        End Get
        Set(ByVal value As BeltadorDirectoryInfo)
            SyncLock objSyncLock
                List(index) = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Removes the first matching entry; none of these classes override Equals, so matching is by
    ''' reference. CollectionBase throws ArgumentException when the value is not in the list.
    ''' </summary>
    Public Overridable Sub Remove(ByVal value As BeltadorDirectoryInfo)
        SyncLock objSyncLock
            List.Remove(value)
        End SyncLock
    End Sub
End Class

<Serializable()> Public Class BeltadorDirectoryInfo
    Private sFullName As String
    Private sName As String
    Private dtCreationTime As DateTime
    ''' <summary>
    ''' A value of -1 means the file list could not be read for lack of access, while 0 means the
    ''' folder really has no files.
    ''' </summary>
    Private lFileCount As Long = 0

    ''' <summary>
    ''' Stays Nothing when subfolders were not requested, which is the case for every child folder.
    ''' </summary>
    Private diGetDirectories() As BeltadorDirectoryInfo
    ''' <summary>
    ''' Nothing when listing or reading any file failed; one failing file discards the whole array.
    ''' </summary>
    Private diGetFiles() As BeltadorFileInfo
    ''' <summary>
    ''' With the default True the snapshot holds the folder plus its direct children. Children are
    ''' built with False, so the tree stops at depth one. Exceptions from
    ''' DirectoryInfo.GetDirectories are not caught and leave the constructor.
    ''' </summary>
    Public Sub New(ByVal sPath As String, Optional ByVal bGetSubDirectories As Boolean = True)
        Dim di As New IO.DirectoryInfo(sPath)
        sFullName = di.FullName
        ' Both names are made to end with a backslash: C:\Temp gives FullName C:\Temp\ and Name
        ' Temp\.
        If sFullName.EndsWith("\") = False Then sFullName &= "\"
        sName = di.Name
        If sName.EndsWith("\") = False Then sName &= "\"
        dtCreationTime = di.CreationTime
        Try
            ' Only UnauthorizedAccessException is caught here; any other error propagates out of
            ' the constructor.
            lFileCount = di.GetFiles.Length
        Catch ex As System.UnauthorizedAccessException
            lFileCount = -1
        End Try
        Try
            ' The folder is listed a second time. Any exception, including one from a single
            ' BeltadorFileInfo, leaves diGetFiles as Nothing rather than a partial array.
            Dim fis() As IO.FileInfo = di.GetFiles
            ' For an empty folder Count is 0, so ReDim to -1 yields an empty array, not Nothing.
            ReDim diGetFiles(fis.Count - 1)
            For iFor As Integer = 0 To fis.Count - 1
                diGetFiles(iFor) = New BeltadorFileInfo(fis(iFor).FullName)
            Next
        Catch ex As System.Exception
            diGetFiles = Nothing
        End Try
        If bGetSubDirectories = True Then
            Dim dis() As IO.DirectoryInfo = di.GetDirectories
            ReDim diGetDirectories(dis.Count - 1)
            For iFor As Integer = 0 To dis.Count - 1
                ' Passing False stops recursion, so each child's GetDirectories returns Nothing.
                diGetDirectories(iFor) = New BeltadorDirectoryInfo(dis(iFor).FullName, False)
            Next
        End If
    End Sub
    Public ReadOnly Property FileCount() As Long
        Get
            Return lFileCount
        End Get
    End Property

    Public ReadOnly Property CreationTime() As DateTime
        Get
            Return dtCreationTime
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return sName
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return sFullName
        End Get
    End Property

    ''' <summary>
    ''' Hands out the internal array itself, so changes a caller makes to its elements show in this
    ''' snapshot.
    ''' </summary>
    Public ReadOnly Property GetDirectories() As BeltadorDirectoryInfo()
        Get
            Return diGetDirectories
        End Get
    End Property

    Public ReadOnly Property GetFiles() As BeltadorFileInfo()
        Get
            Return diGetFiles
        End Get
    End Property


End Class

''' <summary>
''' Same locked typed list as BeltadorDirectoryInfoCollection, holding BeltadorDrive entries.
''' </summary>
<Serializable()> Public Class BeltadorDriveCollection
    Inherits System.Collections.CollectionBase
    Private objSyncLock As New Object

    Public Overridable Function Add(ByVal value As BeltadorDrive) As Integer
        SyncLock objSyncLock
            Return List.Add(value)
        End SyncLock
    End Function

    Public Overridable Property Item(ByVal index As Integer) As BeltadorDrive
        Get
            SyncLock objSyncLock
                Return CType(List(index), BeltadorDrive)
            End SyncLock
        End Get
        Set(ByVal value As BeltadorDrive)
            SyncLock objSyncLock
                List(index) = value
            End SyncLock
        End Set
    End Property

    Public Overridable Sub Remove(ByVal value As BeltadorDrive)
        SyncLock objSyncLock
            List.Remove(value)
        End SyncLock
    End Sub
End Class

<Serializable()> Public Class BeltadorDrive
    Private lAvailableFreeSpace As Long
    Private lTotalFreeSpace As Long
    Private lTotalSize As Long
    Private sName As String
    Private ddRootDirectory As BeltadorDirectoryInfo
    Private bIsReady As Boolean
    Private sDriveFormat As String
    Private dtDriveType As IO.DriveType
    Private sVolumeLabel As String
    ''' <summary>
    ''' When the drive is not ready, only Name, DriveType and IsReady are filled. The sizes stay 0,
    ''' and DriveFormat, VolumeLable and RootDirectory stay Nothing.
    ''' </summary>
    Public Sub New(ByVal di As System.IO.DriveInfo)
        sName = di.Name
        dtDriveType = di.DriveType
        bIsReady = di.IsReady
        If bIsReady = True Then
            ' AvailableFreeSpace accounts for per-user disk quotas, so it can be lower than
            ' TotalFreeSpace.
            lAvailableFreeSpace = di.AvailableFreeSpace
            lTotalFreeSpace = di.TotalFreeSpace
            lTotalSize = di.TotalSize
            sDriveFormat = di.DriveFormat
            sVolumeLabel = di.VolumeLabel
            ' The root snapshot covers the root's files and its direct subfolders, following the
            ' depth rule in BeltadorDirectoryInfo.
            ddRootDirectory = New BeltadorDirectoryInfo(sName)
        End If
    End Sub

    Public ReadOnly Property VolumeLable() As String
        Get
            Return sVolumeLabel
        End Get
    End Property

    Public ReadOnly Property DriveType() As IO.DriveType
        Get
            Return dtDriveType
        End Get
    End Property


    Public ReadOnly Property DriveFormat() As String
        Get
            Return sDriveFormat
        End Get
    End Property
    Public ReadOnly Property IsReady() As Boolean
        Get
            Return bIsReady
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the drive was not ready at construction.
    ''' </summary>
    Public ReadOnly Property RootDirectory() As BeltadorDirectoryInfo
        Get
            Return ddRootDirectory
        End Get
    End Property


    Public ReadOnly Property Name() As String
        Get
            Return sName
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Long
        Get
            Return lTotalSize
        End Get
    End Property

    Public ReadOnly Property TotalFreeSpace() As Long
        Get
            Return lTotalFreeSpace
        End Get
    End Property

    Public ReadOnly Property AvailableFreeSpace() As Long
        Get
            Return lAvailableFreeSpace
        End Get
    End Property
End Class

''' <summary>
''' Same locked typed list pattern, holding BeltaDorFile entries with their bytes.
''' </summary>
<Serializable()> Public Class BeltadorFileCollection
    Inherits System.Collections.CollectionBase
    Private objSyncLock As New Object

    Public Overridable Function Add(ByVal value As BeltaDorFile) As Integer
        SyncLock objSyncLock
            Return List.Add(value)
        End SyncLock
    End Function

    Public Overridable Property Item(ByVal index As Integer) As BeltaDorFile
        Get
            SyncLock objSyncLock
                Return CType(List(index), BeltaDorFile)
            End SyncLock
        End Get
        Set(ByVal value As BeltaDorFile)
            SyncLock objSyncLock
                List(index) = value
            End SyncLock
        End Set
    End Property

    Public Overridable Sub Remove(ByVal value As BeltaDorFile)
        SyncLock objSyncLock
            List.Remove(value)
        End SyncLock
    End Sub
End Class

''' <summary>
''' The whole file is read into memory at construction, so each instance holds as many bytes as the
''' file's length.
''' </summary>
<Serializable()> Public Class BeltaDorFile
    Implements IDisposable
    Private fiFileInfo As BeltadorFileInfo = Nothing
    Private btFileBytes() As Byte = Nothing
    ''' <summary>
    ''' LastWriteTime returns this value only while bUseNewTime is True, which SetLastWriteTimeToNow
    ''' sets.
    ''' </summary>
    Private newFileWriteTime As DateTime
    Private bUseNewTime As Boolean = False
    ''' <summary>
    ''' Creates any missing parent folders, then File.Create replaces an existing file's content
    ''' with btFileBytes.
    ''' </summary>
    Public Sub Save(ByVal sPath As String)
        Dim fi As New System.IO.FileInfo(sPath)
        If fi.Directory.Exists = False Then
            IO.Directory.CreateDirectory(fi.Directory.FullName)
        End If
        Dim fs As System.IO.FileStream = System.IO.File.Create(sPath)
        Try
            fs.Write(btFileBytes, 0, btFileBytes.Count)
            fs.Flush()
        Finally
            fs.Close()
        End Try
        ' The dates are applied after closing because writing and closing the file would otherwise
        ' overwrite them.
        System.IO.File.SetCreationTime(sPath, Me.CreationTime)
        System.IO.File.SetLastAccessTime(sPath, Me.LastAccessTime)
        System.IO.File.SetLastWriteTime(sPath, Me.LastWriteTime)
        ' SetAttributes replaces the attribute set with ReadOnly alone; a non-read-only snapshot
        ' leaves the new file's default attributes.
        If Me.IsReadOnly = True Then
            System.IO.File.SetAttributes(sPath, FileAttributes.ReadOnly)
        End If
    End Sub
    Public Sub New(ByVal sPath As String)
        ' Strips one leading and one trailing double quote, so a quoted path such as "C:\a.txt"
        ' becomes C:\a.txt.
        If sPath.StartsWith("""") = True Then sPath = sPath.Substring(1)
        If sPath.EndsWith("""") = True Then sPath = sPath.Substring(0, sPath.Length - 1)
        ' Metadata is captured before the bytes are read, and both reads need the file to exist.
        fiFileInfo = New BeltadorFileInfo(sPath)
        btFileBytes = IO.File.ReadAllBytes(sPath)
    End Sub
    Public Property FileBytes() As Byte()
        Get
            Return btFileBytes
        End Get
        Set(ByVal value As Byte())
            btFileBytes = value
        End Set
    End Property
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Me.fiFileInfo.IsReadOnly
        End Get
    End Property

    Public ReadOnly Property Length() As Long
        Get
            Return Me.fiFileInfo.Length
        End Get
    End Property

    Public ReadOnly Property LastAccessTime() As DateTime
        Get
            Return Me.fiFileInfo.LastAccessTime
        End Get
    End Property

    Public ReadOnly Property CreationTime() As DateTime
        Get
            Return Me.fiFileInfo.CreationTime
        End Get
    End Property

    Public ReadOnly Property LastWriteTime() As DateTime
        Get
            If Me.bUseNewTime = True Then
                Return Me.newFileWriteTime
            Else
                Return Me.fiFileInfo.LastWriteTime
            End If
        End Get
    End Property

    Public ReadOnly Property DirectoryName() As String
        Get
            Return Me.fiFileInfo.DirectoryName
        End Get
    End Property

    ''' <summary>
    ''' Setting Name changes only the snapshot's Name; FullName and DirectoryName keep their
    ''' original values.
    ''' </summary>
    Public Property Name() As String
        Get
            Return Me.fiFileInfo.Name
        End Get
        Set(ByVal value As String)
            Me.fiFileInfo.Name = value
        End Set
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return Me.fiFileInfo.FullName
        End Get
    End Property
    ''' <summary>
    ''' The time is fixed when this is called, not when Save runs, and Save then stamps the written
    ''' file with it.
    ''' </summary>
    Public Sub SetLastWriteTimeToNow()
        Me.newFileWriteTime = Now
        Me.bUseNewTime = True
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean     ' To detect redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not (Me.disposedValue) Then
            If (disposing) Then
                btFileBytes = Nothing
                bUseNewTime = False
                fiFileInfo = Nothing
                newFileWriteTime = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region
End Class

''' <summary>
''' Same locked typed list pattern, holding metadata-only BeltadorFileInfo entries.
''' </summary>
<Serializable()> Public Class BeltadorFileInfoCollection
    Inherits System.Collections.CollectionBase
    Private objSyncLock As New Object

    Public Overridable Function Add(ByVal value As BeltadorFileInfo) As Integer
        SyncLock objSyncLock
            Return List.Add(value)
        End SyncLock
    End Function

    Public Overridable Property Item(ByVal index As Integer) As BeltadorFileInfo
        Get
            SyncLock objSyncLock
                Return CType(List(index), BeltadorFileInfo)
            End SyncLock
        End Get
        Set(ByVal value As BeltadorFileInfo)
            SyncLock objSyncLock
                List(index) = value
            End SyncLock
        End Set
    End Property

    Public Overridable Sub Remove(ByVal value As BeltadorFileInfo)
        SyncLock objSyncLock
            List.Remove(value)
        End SyncLock
    End Sub
End Class

<Serializable()> Public Class BeltadorFileInfo
    Private sFullName As String
    Private sName As String
    Private sDirectoryName As String
    Private sExtension As String
    Private dtLastWriteTime As DateTime
    Private dtCreationTime As DateTime
    Private dtLastAccessTime As DateTime
    Private lLength As Long
    Private bIsReadOnly As Boolean
    ''' <summary>
    ''' FileInfo.Length throws FileNotFoundException for a missing path, so this constructor needs
    ''' an existing file.
    ''' </summary>
    Public Sub New(ByVal sPath As String)
        Dim fiShadow As New System.IO.FileInfo(sPath)
        Me.sFullName = fiShadow.FullName
        Me.sName = fiShadow.Name
        Me.sDirectoryName = fiShadow.DirectoryName
        ' DirectoryName always ends in a backslash, which matches the folder names in
        ' BeltadorDirectoryInfo.
        If Me.sDirectoryName.EndsWith("\") = False Then Me.sDirectoryName &= "\"
        Me.sExtension = fiShadow.Extension
        Me.dtLastAccessTime = fiShadow.LastAccessTime
        Me.dtCreationTime = fiShadow.CreationTime
        Me.dtLastWriteTime = fiShadow.LastWriteTime
        Me.lLength = fiShadow.Length
        Me.bIsReadOnly = fiShadow.IsReadOnly
    End Sub
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Me.bIsReadOnly
        End Get
    End Property

    Public ReadOnly Property Length() As Long
        Get
            Return Me.lLength
        End Get
    End Property

    Public ReadOnly Property LastAccessTime() As DateTime
        Get
            Return Me.dtLastAccessTime
        End Get
    End Property

    Public ReadOnly Property CreationTime() As DateTime
        Get
            Return Me.dtCreationTime
        End Get
    End Property

    Public ReadOnly Property LastWriteTime() As DateTime
        Get
            Return Me.dtLastWriteTime
        End Get
    End Property

    Public ReadOnly Property DirectoryName() As String
        Get
            Return Me.sDirectoryName
        End Get
    End Property
    ''' <summary>
    ''' The setter changes only sName; FullName and DirectoryName still describe the original file.
    ''' </summary>
    Public Property Name() As String
        Get
            Return Me.sName
        End Get
        Set(ByVal value As String)
            Me.sName = value
        End Set
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return Me.sFullName
        End Get
    End Property
    ''' <summary>
    ''' Returns the text after the last dot of Name, without the dot. For example, a.tar.gz gives
    ''' gz, and a name with no dot returns the whole name.
    ''' </summary>
    Public ReadOnly Property Extension() As String
        Get
            Dim sParts() As String = Split(Me.sName, ".")
            Return sParts(sParts.Length - 1)
        End Get
    End Property
End Class
