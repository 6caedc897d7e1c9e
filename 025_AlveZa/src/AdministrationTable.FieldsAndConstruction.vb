Imports BeltadorScanning
Imports BeltadorGlobal
Imports BeltadorDataClasses
Imports BeltadorExtensions

''' <summary>
''' The AdministrationTable form performs the following focused functions:
'''   - Administration of Tables (based on the DatasetTable dataset)
'''   - This is the parent table administration:
'''     - LayoutTables
'''     - DefinitionsTable
'''   - Helps with initial configuration of tables (initial field discovery)
'''   - Field administration within tables
'''   - Table-to-tag maintenance (bind to tags)
''' 
'''   This is a service form. Service forms are started when the service is started and do not close
'''       until the service is stopped. See gService.vb for more information
''' </summary>
''' <remarks>DO NOT CLOSE THIS FORM</remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AdministrationTable
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before anything touches a control field. Every WithEvents field
    ''' below stays Nothing until it runs, and no Handles-bound event can fire before the controls
    ''' exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Mono's text box puts up its own edit menu while it has one, in place of ContextMenuStrip.
        txtConnectionString.ContextMenu = Nothing
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Dispose still runs if disposing the component
        ' container throws. Without it the window handle and the base form resources could be left
        ' behind.
        Try
            ' Managed objects are only touched when disposing is True, which is the explicit
            ' Dispose path. On the finalizer path they may already be gone. The container is
            ' Nothing when the designer added no components that need one, and the guard avoids a
            ' NullReferenceException in that case.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call comes last so the form's own components are released before the
            ' underlying window is torn down.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class bind to these controls. If one of
    ''' these fields is assigned a new control, the handlers move to the new instance and detach
    ''' from the old one.
    ''' </summary>
    Friend WithEvents lvTable As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvFields As System.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboStorageType As System.Windows.Forms.ComboBox
    Friend WithEvents cboAppendMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdAddTable As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteTable As System.Windows.Forms.Button
    Friend WithEvents cmdEditField As System.Windows.Forms.Button
    Friend WithEvents cmdAddField As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteField As System.Windows.Forms.Button
    Friend WithEvents lblTest As System.Windows.Forms.Label
    Friend WithEvents lblDiscovery As System.Windows.Forms.Label
    Friend WithEvents mnuDiscovery As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDiscoverSQL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDiscoverXML As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDiscoverOracle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtIdentity As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboCommandType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblImport As System.Windows.Forms.Label
    Friend WithEvents mnuTaglist As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTagGroups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuField As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFieldUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFieldDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMoveTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMoveBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblGenSQL As System.Windows.Forms.Label
    Friend WithEvents mnuFieldDataType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents CopyAsRemoteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ChangeUnitsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label19 As Label
    Friend WithEvents cboLocalCache As ComboBox
    Friend WithEvents cboCacheStyle As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents cboFailoverType As ComboBox
    Friend WithEvents Label21 As Label
    Friend WithEvents AnnotationsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents DisableTableProcessingCheckBox As CheckBox
    Friend WithEvents Label22 As Label
    Friend WithEvents AutoLoadCheck As CheckBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    ''' <summary>
    ''' A NumericUpDown keeps Value between Minimum and Maximum, and setting it outside that range
    ''' throws. Value is a Decimal, so it needs converting before use as an integer count.
    ''' </summary>
    Friend WithEvents LoadRangeNumeric As NumericUpDown
    Friend WithEvents Button2 As Button
    Friend WithEvents UseUTCCB As CheckBox
    Friend WithEvents DropAfterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RegisterTableAsOutputEnvironmentToolStripMenuItem As ToolStripMenuItem

#Region "Module-Level Variables"
    Private sDataPath As String             'Holds the application path

    'Need to have three primary datasets here:
    Private dsTableDataset As DataSet       'This is the dataset being administered AND used by
    Private dsTableDataset_Original As DataSet  'This is the original dataset - once saved, transfer dsTabledataset to dsTableDataset_Original
    Private dsIdtable As DataSet            'This is the dataset for the special _ID table
    Private bChangingForm As Boolean = False

    ''' <summary>
    ''' The HashSet ignores duplicates, so adding the same table name twice is harmless. The default
    ''' string comparer is case-sensitive, so "Tab" and "tab" are held as two separate entries.
    ''' </summary>
    Private UpdatedTables As New HashSet(Of String)
    Private _DropAfterUnderscore As Boolean = False

    Private _storageChangedShouldPrompt = True
    Private _changesFromForm = False

    Public Delegate Sub Table_Dataset_AcceptedEventHandler(ByVal sender As Object, ByVal dsTableDataset As DataSet, ByVal sDataPath As String)
    Public Event Table_Dataset_Accepted As Table_Dataset_AcceptedEventHandler

    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(value As String)
            sDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the dataset also takes the copy that SaveData compares against.
    ''' </summary>
    Public Property TableDataset() As DataSet
        Get
            Return dsTableDataset
        End Get
        Set(value As DataSet)
            dsTableDataset = value
            dsTableDataset_Original = dsTableDataset.Copy()
        End Set
    End Property

#End Region
End Class
