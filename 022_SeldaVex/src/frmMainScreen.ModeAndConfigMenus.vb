' Handlers for the main screen's menus, most of which first await LoginScreen.HasPermissions with
' a permission name and then open a window or dialog against host and port. The mode toggle writes
' a key-pair value through DSEConnectionHandler and then queues the screen switch on a thread pool
' thread, which sets the menu text, ModeState and CurrentScreen. Quick-access entries are fetched
' asynchronously and rebuilt under the run-this-model menu, with each row wired to one shared
' click handler. Work orders are opened by name through the WorkOrderHandler singleton.
Imports System.Threading
Imports DataservAnalytics
Imports MeldeNor
Imports BelvaZa
Imports JumpListHelpers

Partial Public Class frmMainScreen
    Inherits JumpListMainFormBase

    ''' <summary>
    ''' The awaited result is discarded, so a failed launch shows no message here, unlike
    ''' OpenWorkOrder.
    ''' </summary>
    Private Shared Async Sub LoadAndShowWorkOrder(pName As String)
        Await WorkOrderHandler.getInstance().ShowWorkOrderAsync(pName, Nothing)
    End Sub

    Private Async Sub OpenWorkOrder(sender As Object, e As EventArgs)
        Dim lMenuItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        ' The menu item's Tag carries the work order name, so a sender that is not a
        ' ToolStripMenuItem, or has no Tag, is ignored without a message.
        If lMenuItem IsNot Nothing AndAlso lMenuItem.Tag IsNot Nothing Then
            Dim lWorkOrderName As String = lMenuItem.Tag.ToString()
            Dim lResult As Boolean = Await WorkOrderHandler.getInstance().ShowWorkOrderAsync(lWorkOrderName, Nothing)
            If Not lResult Then
                MessageBox.Show("Unable to launch Work Order '" & lWorkOrderName & "'.", "Work Order", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    Private Async Sub ToggleMode(sender As System.Object, e As System.EventArgs) Handles ServiceModeToolStripMenuItem.Click
        ' ModeState is compared as a string against ServiceModeValues, so only entering service
        ' mode needs the permission and leaving it does not.
        If Not ServiceModeValues.Contains(ModeState.ToString) Then
            If Await LoginScreen.HasPermissions("EnterServiceMode", getInstance) Then
                Analytics.Instance.Form("View Service Screen")
                ' The tag is written with 1 before the switch is queued, and the switch then runs
                ' on a thread pool thread rather than the UI thread.
                DSEConnectionHandler.Write("GET " & "/Write?WriteStyle=KEYPAIR&" & InServiceModeTag & "=1")
                ThreadPool.QueueUserWorkItem(AddressOf ChangeToServiceMode)
            End If
        Else
            Analytics.Instance.Form("View Run Screen")
            DSEConnectionHandler.Write("GET " & "/Write?WriteStyle=KEYPAIR&" & InServiceModeTag & "=0")
            ThreadPool.QueueUserWorkItem(AddressOf ChangeToRunMode)
        End If
    End Sub

    ''' <summary>
    ''' Shows the service screen at once, as a service value of the run-mode tag does.
    ''' </summary>
    Private Sub ChangeToServiceMode(state As Object)
        SetServiceModeText("Run")
        ' The first ServiceModeValues entry is stored so that the next ToggleMode finds ModeState
        ' in ServiceModeValues and takes the leaving branch.
        ModeState = CInt(ServiceModeValues(0))
        CurrentScreen = sServiceScreenFile
    End Sub

    ''' <summary>
    ''' Shows the run screen at once, as an auto value of the run-mode tag does.
    ''' </summary>
    Private Sub ChangeToRunMode(state As Object)
        SetServiceModeText("Service")
        ' The first AutoModeValues entry is stored, so the next toggle asks for the service
        ' permission again, provided that value is not also in ServiceModeValues.
        ModeState = CInt(AutoModeValues(0))
        CurrentScreen = sRunScreenFile
    End Sub

    Private Async Sub RecipeManager(sender As System.Object, e As System.EventArgs) Handles ViewRecipesToolStripMenuItem.Click
        If Await LoginScreen.HasPermissions("EditRecipe", getInstance) Then
            ' This marshals the window onto the form's thread when the continuation after the
            ' await runs elsewhere.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() ShowRecipeWindow())
            Else
                ShowRecipeWindow()
            End If
        End If
    End Sub

    Private Async Sub EnvironmentConfig(sender As System.Object, e As System.EventArgs) Handles EnvironmentSettingsToolStripMenuItem.Click
        If Await LoginScreen.HasPermissions("EditEnvironment", getInstance) Then
            Analytics.Instance.Form("View Environment")
            ShowEnvironmentWindow()
        End If
    End Sub

    ''' <summary>
    ''' This opens the same environment window as EnvironmentConfig, but under a different
    ''' permission and with no analytics record.
    ''' </summary>
    Private Async Sub IDLookupsConfig(sender As System.Object, e As System.EventArgs)
        If Await LoginScreen.HasPermissions("EditIDLookups", getInstance) Then
            ShowEnvironmentWindow()
        End If
    End Sub

    Private Async Sub CanRunThisModelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        If Await LoginScreen.HasPermissions("CanRunThisModel", getInstance) Then
            Dim rfrm As New StartACycleForm
            rfrm.DisplayDialog(host, port)
        End If
    End Sub

    Private Async Sub KeyComponentstoolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuKeyComponent.Click
        If Await LoginScreen.HasPermissions("EditKeyComponents", getInstance) Then
            Analytics.Instance.Form("View Key Components")
            Dim keywin As New BelvaZa.KeyComponent
            keywin.DisplayForm(host, port, "")
        End If
    End Sub

    Private Async Sub JustLoginToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LoginToolStripMenuItem.Click
        ' The result is ignored, and Nothing is passed instead of getInstance, so the call serves
        ' only to prompt a login.
        Await LoginScreen.HasPermissions("JustLogin", Nothing)
    End Sub

    Private Async Sub ReprintsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuReprints.Click
        Dim LTag As String = "TAGGROUP::Beltador Environment Items::TAG::EnablePrinting_PasswordProtected"

        Dim LEnableByPassword As String = TagHandler.GetValueForTag(LTag)
        Dim LReprint As New frmReprints
        ' Protection is on only for the tag values "-1" or "True", so "-1" requires
        ' CanPrintingReprint, while "0", "False" or Nothing opens the dialog with no check.
        If LEnableByPassword IsNot Nothing AndAlso (LEnableByPassword.Equals("-1") OrElse LEnableByPassword.Equals("True")) Then
            If Await LoginScreen.HasPermissions("CanPrintingReprint", getInstance) Then
                LReprint.DisplayDialog(host, port)
            End If
        Else
            LReprint.DisplayDialog(host, port)
        End If
    End Sub

    Private Async Sub LoadQuickAccessItems()
        Dim _DS As DataSet
        ' When called off the UI thread, the method posts itself to the form's thread and returns,
        ' and the posted call then runs the Else branch.
        If getInstance.InvokeRequired Then
            getInstance.BeginInvoke(Sub() LoadQuickAccessItems())
        Else
            _DS = Await frmRunThisModelNative.LoadQuickAccessItems(host, Integer.Parse(port))
            ' Old entries are cleared before the rebuild so that repeated loads don't duplicate
            ' them, even when no data comes back and the menu is left empty.
            RunThisModelToolStripMenuItem.DropDownItems.Clear()

            ' The header and separator are added only when the first table has at least one row.
            If _DS IsNot Nothing AndAlso _DS.Tables.Count >= 1 AndAlso _DS.Tables(0).Rows.Count >= 1 Then
                Dim lQuickAccessMenuItem As New ToolStripMenuItem("Quick Access")
                RunThisModelToolStripMenuItem.DropDownItems.Add(lQuickAccessMenuItem)
                RunThisModelToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)

                For Each QuickAccessItem As DataRow In _DS.Tables("QuickAccessItem").Rows
                    Dim lHandler As New ToolStripMenuItem(QuickAccessItem("Name").ToString)
                    ' The whole DataRow is kept in Tag for the shared
                    ' RunThisModelToolStripMenuItem_Click handler.
                    lHandler.Tag = QuickAccessItem
                    AddHandler lHandler.Click, AddressOf RunThisModelToolStripMenuItem_Click
                    RunThisModelToolStripMenuItem.DropDownItems.Add(lHandler)
                Next
            End If
        End If
    End Sub

End Class
