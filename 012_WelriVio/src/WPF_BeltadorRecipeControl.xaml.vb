' Holds the state of a WPF UserControl built around recipe data: a DataTable and table object for
' the records, lookup lists, a dictionary of DataSets keyed by string, and buttons, menu items and
' list controls declared WithEvents so Handles clauses can attach to them. It also keeps a
' DispatcherTimer, overlay adorners, and flags and positions that start cleared. Two public events
' and public members for a repository and a message pane are exposed to outside code.
Imports TelraNix
Imports LanvoVo
Imports BeltadorLookup
Imports System.Net.Sockets
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports BeltadorGlobal
Imports System.Collections.ObjectModel

''' <summary>
''' The UserControl for Recipe
''' </summary>
Partial Public Class WPF_BeltadorRecipeControl
    Inherits UserControl

    'for historical recipes
    Dim history As New Dictionary(Of String, DataSet)
    ''' <summary>
    ''' An ObservableCollection raises collection-change notifications, so WPF controls bound to it
    ''' update when strings are added or removed.
    ''' </summary>
    Dim cblist As New ObservableCollection(Of String)
    Private dtRecipe As DataTable
    Private dsTable As AlveZa.FenbeTro.Table
    Private sGridXAML As String
    Private dlLookups As AlveZa.LookupListCollection
    ''' <summary>
    ''' Created with each instance by its field initializer, so the list exists before the
    ''' constructor body or any other member runs.
    ''' </summary>
    Private myColumnResolver As List(Of WPFColumnResolver) = New List(Of WPFColumnResolver)

    Private txtCurrentDataPosition As TextBox


    ''' <summary>
    ''' Because these are WithEvents, assigning a new Button here detaches Handles-clause handlers
    ''' from the old instance and attaches them to the new one.
    ''' </summary>
    Private WithEvents cmdNext As Button
    Private WithEvents cmdPrevious As Button
    Private WithEvents cmdSave As Button
    Private TextEntryArea As TextBox
    Private bTextEntryEnabled As Boolean = False

    Private WithEvents mnuNewRecipe As MenuItem
    Private WithEvents mnuNewRecipe_Context As MenuItem
    Private WithEvents mnuCopyRecipe As MenuItem
    Private WithEvents mnuCopyRecipe_Context As MenuItem
    Private WithEvents mnuDeleteRecipe As MenuItem
    Private WithEvents mnuDeleteRecipe_Context As MenuItem
    Private WithEvents mnuGlobalPreset As MenuItem
    Private WithEvents mnuGlobalPreset_Context As MenuItem
    Private WithEvents mnuUpdateMultiple As MenuItem
    Private WithEvents mnuUpdateMultiple_Context As MenuItem
    Private WithEvents mnuOptionCode As MenuItem
    Private WithEvents mnuOptionCode_Context As MenuItem
    Private WithEvents mnuShowData As MenuItem
    Private WithEvents mnuShowData_Context As MenuItem
    Public Property SnifferRepo As MeldeNor.SnifferTests.SnifferTestRepoBase

    Private WithEvents snifferTestSelector As MeldeNor.SnifferTests.Recipe.SnifferTestSelector

    Private WithEvents cKeyComponents As WPF_KeyComponent_ByRecipe

    Private myLoader As AdornedControl
    Private myLoaderContent As LoadingAnimation
    Private myNoRecipeOverlay As AdornedControl
    Private WithEvents recipeList As ListBox

    Private WithEvents cmdSearch As Button
    Private WithEvents cmdClearSearch As Button
    Private WithEvents txtSearch As TextBox

    Private WithEvents cmdAbortMulti As Button

    ''' <summary>
    ''' These defaults apply until the strings are reassigned, and the port is kept as text rather
    ''' than a number.
    ''' </summary>
    Private sDSEHost As String = "localhost"
    Private sDSEPort As String = "19336"

    ''' <summary>
    ''' Starts at -1, below any zero-based row index, paired with drCurrent starting as Nothing.
    ''' </summary>
    Private iCurrentPosition As Integer = -1
    Private drCurrent As DataRow = Nothing

    Private bNewRow As Boolean = False
    Private grdLoaded As Grid
    ''' <summary>
    ''' A DispatcherTimer raises Tick on the dispatcher of the thread that created it, so its
    ''' handlers may touch this control's elements directly when the control is built on the UI
    ''' thread.
    ''' </summary>
    Private loadTimer As New DispatcherTimer

    Private bMultiUpdateInProgress As Boolean = False

    Public MessageBoxPane As AdornedControl
    Public MessageBoxPaneResult As Integer

    Private OKButton As Button
    Private YesButton As Button
    Private NoButton As Button

    Private dgOutput As System.Windows.Controls.DataGrid
    Private dgLabel As System.Windows.Controls.Label
    Private WithEvents dgCombo As System.Windows.Controls.ComboBox
    Private bFormUpdating As Boolean = False
    Private bBypassValidationInBuildX As Boolean = False

    Public Event InvisibilityDesired As InvisibilityDesiredEventHandler

    Public Event VisibilityDesired As VisibilityDesiredEventHandler

    Private sCurrentUser As String = "default"
    Private bRecipeCopied As Boolean = False
    Private sRecipeCopiedFrom As String = ""
    Private sTheseComments As String = ""
    Private chkApplySister As CheckBox
    Private colSystems As New DorsaTia.NotifiableCollection(Of DorsaTia.DataservSystem)

    Private WithEvents mnuPropagateToSisterSystems As MenuItem

    Private sepSisterSystem As Separator

    Private ParentForm As System.Windows.Forms.Form = Nothing
    Private previouseListIndex As Integer = -1
    ''' <summary>
    ''' A private Object instance gives a lock target that code outside this class cannot reach.
    ''' </summary>
    Private RecipeListLock As New Object

    Private ModelRowDic As Dictionary(Of String, DataRow)

    Private lWorkOrderIds As List(Of String)

    Private itemsLoaded As Object = False

End Class
