' Declares part of the main application form, which derives from a jump-list form base and is
' marked as designer-generated. It binds three Windows API functions: one sets the thread
' execution state so the system and display can be kept from idling, and two read a window's
' screen rectangle and render a window into a device context. The remaining fields hold the form's
' handler objects, credential strings, toggle-style customization menu items, a cancellation
' source for screen loading, and the designer's menu and label controls.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports AlveZa
Imports BeltadorTag
Imports FontAwesome.Sharp
Imports JumpListHelpers
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

#Region "Disable Screen Blanking"

    ''' <summary>
    ''' The body stays empty because the runtime routes calls to the kernel32 export. Flags combine
    ''' with Or, and the return value is the prior state, or zero on failure. SetLastError lets
    ''' Marshal.GetLastWin32Error report why a call failed.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetThreadExecutionState(ByVal esFlags As EXECUTION_STATE) As EXECUTION_STATE

    End Function

#End Region

    ''' <summary>
    ''' The Win32 RECT holds left, top, right and bottom, so the Rectangle's Width and Height fields
    ''' receive the right and bottom coordinates. For example, a window spanning x 100 to 900 yields
    ''' Width 900, and its real width is Width minus X, which is 800.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As Rectangle) As Boolean

    End Function

    ''' <summary>
    ''' Draws the window into the device context hdcBlt, which must already be large enough to hold
    ''' it. An nFlags of zero captures the whole window, and a return of False signals failure.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function PrintWindow(ByVal hWnd As IntPtr, ByVal hdcBlt As IntPtr, ByVal nFlags As Integer) As Boolean

    End Function

    Private ControlHandler As ControlHandler
    Private DSEConnectionHandler As DSEConnectionHandler
    Private FileHandler As FileHandler
    Private SecurityPreviousUser As String

    Private eicEnvironmentItemCollection As AlveZa.CalveVelItemCollection

    Private DynamicWorkOrdersMenu As ToolStripMenuItem
    Private _workOrderTagValueHooked As Boolean
    Private _workOrderCatalogRefreshBusy As Boolean

    Private SecurityStaticUsername As String
    Private SecurityStaticPass As String

    Public GalvezaCustomForm As Customizations.CoilScanForm

    ' The customization menu items that show their on/off state as a toggle icon.
    Private OptionCodeByPass_MenuItem As IconMenuItem
    Private SolleRix_MenuItem As IconMenuItem
    Private QUANOTO_PilotMode_MenuItem As IconMenuItem
    ''' <summary>
    ''' A CancellationTokenSource cannot be reset once cancelled, so a fresh one must be created
    ''' before it can be reused.
    ''' </summary>
    Private ScreenLoadCancelTokenSource As CancellationTokenSource
    Private loadpanel As Form
    Private _HmiName As String

    Private parentMenu As ToolStripMenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach their handlers automatically whenever one of these
    ''' fields is assigned.
    ''' </summary>
    Friend WithEvents PropogateAllOptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContentAlignmentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CSSStyleNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewRecipesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewRevisionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FindReplaceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents CreateCircuitPanelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AllStyleToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ServiceModeGeneratorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ProcessSwitchGeneratorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportControlsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportControlsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents mnuSnifferTestEditor As ToolStripMenuItem
    Friend WithEvents MoveToScreen As ToolStripMenuItem
    Friend WithEvents SnifferHistoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FileUploadTestToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LimitedIcon As FontAwesome.Sharp.IconPictureBox
    Friend WithEvents LimitedText As Label
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuFluidCalibration As ToolStripMenuItem
    Friend WithEvents CaptureDataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SpaceEvenly As ToolStripMenuItem
    Friend WithEvents ParentalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectiveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem1 As ToolStripMenuItem

End Class
