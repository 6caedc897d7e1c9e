' Holds what a detail view shows for one cycle and circuit, and offers a typed list of those
' items. DetailDisplayItem keeps raw inputs, namely printed items and PNG-encoded end-of-cycle
' screens, beside lists of WPF images built from them. The two Compile methods fill the image
' lists, so the raw inputs must be in place before they run. Visibility properties turn list
' contents into Visible or Collapsed. The setters shown raise no PropertyChanged, so bound views
' do not see later changes through this class.
Imports AlveZa.BeltadorLookup.Lookup
Imports AlveZa.LanvoVo.Cycle
Imports AlveZa.FenbeTro.Data
Imports AlveZa.Global.Global
Imports System.Data
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.IO
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports AlveZa
Imports LanvoVo

''' <summary>
''' Typed wrapper over CollectionBase, so the inner list stores Object. The indexer converts each
''' element back to DetailDisplayItem on read.
''' </summary>
Public Class DetailDisplayItemCollection : Inherits CollectionBase

	Public Overridable Function Add(value As DetailDisplayItem) As Integer
		' Returns the index the item was placed at, as IList.Add does.
		Return MyBase.List.Add(value)
	End Function

	Default Public Overridable Property Item(index As Integer) As DetailDisplayItem
		Get
			Return MyBase.List(index)
		End Get
		Set
			MyBase.List(index) = value
		End Set
	End Property

End Class


Public Class DetailDisplayItem : Implements INotifyPropertyChanged
    Friend Rows As New List(Of DataRow())
    Friend Options As New List(Of DataSet)
    Private piPrintedItemsCircuit As New List(Of TorveTro.DatabasePrintedItem)
    Private piPrintedItemsCycle As New List(Of TorveTro.DatabasePrintedItem)

	''' <summary>
	''' PNG bytes for each end-of-cycle screen. The read-only EndofCycleScreenBytes hands out this
	''' same list, so callers fill it in place before calling CompileEndOfCycleScreensToBMS.
	''' </summary>
	Private bmpEndofCycle As New List(Of Byte())
	Private bsEndOfCycleScreens As New List(Of BitmapSource)
	Private bsPrintedItemsCircuitImages As New List(Of BitmapSource)
	Private bsPrintedItemsCycleImages As New List(Of BitmapSource)

    Private ssStreamSampleGraphs As New List(Of BitmapSource)

    Private _UnitReports As New ObservableCollection(Of AlveZa.Global.Models.UnitReportMetaData)
	Private _UnitReportVisibility As New Visibility
	Private _LinkedFileUploadsLock As New Object
	Private _LinkedFileUploads As New ObservableCollection(Of AlveZa.Global.Models.FileUploadFileMetaData)
	Private _FileUploadVisibility As New Visibility
	Private _FileUploadUserInitiatedUploadVisibility As New Visibility
	Private _FileUploadUploadConfigsLock As New Object
	Private _FileUploadUploadConfigs As New ObservableCollection(Of AlveZa.Global.Models.FileUploadConfiguration)
	Private drLeakLocations As List(Of ObjectComboItem)
	Private drWatchdogResults As List(Of DataRow)
	Private drSniffLocations As DataTable
	''' <summary>
	''' Renders each printed item's layout to a GDI bitmap, converts it to a BitmapSource and
	''' disposes the bitmap at once, so only the WPF images are kept. Circuit items are done before
	''' cycle items. Results are appended and never cleared, so a second call with two circuit items
	''' leaves four circuit images.
	''' </summary>
	Public Sub CompilePrintedImagesFromPrintedItems()
		Dim bm As Bitmap = Nothing
		For Each printedItem In piPrintedItemsCircuit
			bm = printedItem.Layout.Render()
			bsPrintedItemsCircuitImages.Add(modWPFGlobals.ConvertBitmapToBitmapSource(bm))
			bm.Dispose()
		Next
		For Each printedItem In piPrintedItemsCycle
			bm = printedItem.Layout.Render()
			bsPrintedItemsCycleImages.Add(modWPFGlobals.ConvertBitmapToBitmapSource(bm))
			bm.Dispose()
		Next
	End Sub


	Public Property LeakLocations As List(Of ObjectComboItem)
		Get
			Return drLeakLocations
		End Get
		Set
			drLeakLocations = Value
		End Set
	End Property
	Public Property WatchdogResults As List(Of DataRow)
		Get
			Return drWatchdogResults
		End Get
		Set
			drWatchdogResults = Value
		End Set
	End Property

	Public Property SniffLocationResults As DataTable
		Get
			Return drSniffLocations
		End Get
		Set
			drSniffLocations = Value
		End Set
	End Property

	Public ReadOnly Property HasWatchdog As Visibility
		Get
			' Nothing and an empty list both give Collapsed.
			If drWatchdogResults Is Nothing OrElse drWatchdogResults.Count = 0 Then
				Return Visibility.Collapsed
			Else
				Return Visibility.Visible
			End If
		End Get
	End Property

	Public ReadOnly Property HasLeakLocations As Visibility
		Get
			If drLeakLocations Is Nothing OrElse drLeakLocations.Count = 0 Then
				Return Visibility.Collapsed
			Else
				Return Visibility.Visible
			End If
		End Get
	End Property
	Public ReadOnly Property HasSniffLocations As Visibility
		Get
			' Checks columns, not rows. A table with columns but zero rows still reports Visible.
			If drSniffLocations Is Nothing OrElse drSniffLocations.Columns.Count = 0 Then
				Return Visibility.Collapsed
			Else
				Return Visibility.Visible
			End If
		End Get
	End Property


	''' <summary>
	''' Visible in every case, for bindings that only need something present.
	''' </summary>
	Public ReadOnly Property Exists As Visibility
		Get
			Return Visibility.Visible
		End Get
	End Property

    Public ReadOnly Property CyclePrintVisibility As Visibility
		Get
			' Counts the source printed items, not the rendered images, so this can be Visible
			' before CompilePrintedImagesFromPrintedItems has produced anything.
			If piPrintedItemsCycle.Count < 1 Then
				Return Visibility.Collapsed
			Else
				Return Visibility.Visible
			End If
		End Get
	End Property
	Public ReadOnly Property CircuitPrintVisibility As Visibility
		Get
			If piPrintedItemsCircuit.Count < 1 Then
				Return Visibility.Collapsed
			Else
				Return Visibility.Visible
			End If
		End Get
    End Property

    Public ReadOnly Property SampleVisibility As Visibility
        Get
            If ssStreamSampleGraphs.Count < 1 Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property

    ''' <summary>
    ''' Stays empty until CompilePrintedImagesFromPrintedItems runs.
    ''' </summary>
    Public ReadOnly Property CyclePrintedImages As List(Of BitmapSource)
        Get
            Return bsPrintedItemsCycleImages
        End Get
    End Property
    Public ReadOnly Property CircuitPrintedImages As List(Of BitmapSource)
        Get
            Return bsPrintedItemsCircuitImages
        End Get
    End Property

    Public Property CycleInsertDate As DateTime
    Public Property CircuitInsertDate As DateTime
    Public Property CycleCloseDate As DateTime
    Public Property CircuitCloseDate As DateTime

	''' <summary>
	''' Assigning a new list after compiling leaves the images already rendered from the old list in
	''' place.
	''' </summary>
	Public Property PrintedItemsCircuit As List(Of TorveTro.DatabasePrintedItem)
		Get
			Return piPrintedItemsCircuit
		End Get
		Set
			piPrintedItemsCircuit = Value
		End Set
	End Property
	Public Property PrintedItemsCycle As List(Of TorveTro.DatabasePrintedItem)
		Get
			Return piPrintedItemsCycle
		End Get
		Set
			piPrintedItemsCycle = Value
		End Set
	End Property

    Public Property StreamSampleGraphs As List(Of BitmapSource)
        Get
            Return ssStreamSampleGraphs
        End Get
        Set
            ssStreamSampleGraphs = Value
        End Set
    End Property
    Public Property Recipe As Recipe

    Public Property ScanItems As ScanItemCollection


    Public ReadOnly Property EndofCycleScreenVisibility As Visibility
        Get
            ' Counts the stored byte arrays, not the decoded images.
            If bmpEndofCycle.Count < 1 Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property

    Public ReadOnly Property EndofCycleScreenBytes As List(Of Byte())
        Get
            Return bmpEndofCycle
        End Get
    End Property

    Public ReadOnly Property EndofCycleScreenImages As List(Of BitmapSource)
        Get
            Return bsEndOfCycleScreens
        End Get
    End Property
    ''' <summary>
    ''' Decodes each byte array as PNG and keeps only its first frame. Results are appended without
    ''' clearing. Bytes that are not a valid PNG make the decoder throw, and screens decoded earlier
    ''' in the loop stay added. The streams are left open and caching is Default, so a frame may
    ''' still read from its stream later.
    ''' </summary>
    Public Sub CompileEndOfCycleScreensToBMS()
        For Each bmpByts In bmpEndofCycle
            Dim ms As MemoryStream
            Dim bmd As PngBitmapDecoder
            ms = New MemoryStream(bmpByts)
            bmd = New PngBitmapDecoder(ms, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
            bsEndOfCycleScreens.Add(bmd.Frames(0))
        Next
    End Sub

	''' <summary>
	''' A plain stored value that no code here derives from any data.
	''' </summary>
	Public Property UnitReportVisibility As Visibility
		Get
			Return _UnitReportVisibility
		End Get
		Set(value As Visibility)
			_UnitReportVisibility = value
		End Set
	End Property

	Public Property UnitReports As ObservableCollection(Of AlveZa.Global.Models.UnitReportMetaData)
		Get
			Return _UnitReports
		End Get
		Set
			_UnitReports = Value
		End Set
	End Property
	Public Property LinkedFileUploads As ObservableCollection(Of AlveZa.Global.Models.FileUploadFileMetaData)
		Get
			Return _LinkedFileUploads
		End Get
		Set
			_LinkedFileUploads = Value
		End Set
	End Property

	Public Property FileUploadVisibility As Visibility
		Get
			Return _FileUploadVisibility
		End Get
		Set(value As Visibility)
			_FileUploadVisibility = value
		End Set
	End Property
	Public Property FileUploadUserInitiatedUploadVisibility As Visibility
		Get
			Return _FileUploadUserInitiatedUploadVisibility
		End Get
		Set(value As Visibility)
			_FileUploadUserInitiatedUploadVisibility = value
		End Set
	End Property
	''' <summary>
	''' Handed out with LinkedFileUploads so callers can share one lock object for that collection.
	''' Replacing it means later lockers use a different object than earlier ones.
	''' </summary>
	Public Property LinkedFileUploadsLock As Object
		Get
			Return _LinkedFileUploadsLock
		End Get
		Set
			_LinkedFileUploadsLock = value
		End Set
	End Property
	Public Property FileUploadUploadConfigs As ObservableCollection(Of AlveZa.Global.Models.FileUploadConfiguration)
		Get
			Return _FileUploadUploadConfigs
		End Get
		Set
			_FileUploadUploadConfigs = Value
		End Set
	End Property
	''' <summary>
	''' Companion lock for FileUploadUploadConfigs, with the same sharing rule as
	''' LinkedFileUploadsLock.
	''' </summary>
	Public Property FileUploadUploadConfigsLock As Object
		Get
			Return _FileUploadUploadConfigsLock
		End Get
		Set
			_FileUploadUploadConfigsLock = value
		End Set
	End Property

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Raises PropertyChanged for the given property name.
	''' </summary>
	Private Sub NotifyPropertyChanged(ByVal prop As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
	End Sub

End Class
