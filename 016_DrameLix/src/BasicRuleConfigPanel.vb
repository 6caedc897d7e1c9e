''' <summary>
''' Shows one rule's enabled flag, name and description, and hosts an option editor chosen by the
''' rule's BasicOptionType. Assigning Rule rebuilds the display with the checkbox handler detached,
''' so loading a rule is never treated as a user toggle. Edits from the checkbox or the hosted
''' option control are first checked against the current user's permissions. A denied edit is
''' reverted in the UI. An allowed edit is written into the rule, which is then pushed to
''' DataSourceManager by removing any rule of the same name and adding this one again.
''' </summary>
Public Class BasicRuleConfigPanel
    Private DisplayedRule As DrameLixRule = Nothing
    Friend WithEvents OptionControl As RuleOptionInterface = Nothing

    Public Property Rule() As DrameLixRule
        Get
            Return DisplayedRule
        End Get
        Set(ByVal value As DrameLixRule)
            ' The checkbox handler is detached around UpdateDisplay so that setting Checked for
            ' the new rule does not run EnableRuleCheckBox_CheckedChanged and save it again.
            DisplayedRule = value
            DisableHandlers()
            UpdateDisplay()
            EnableHandlers()
        End Set
    End Property

    Private Sub UpdateDisplay()
        If DisplayedRule IsNot Nothing Then
            EnableRuleCheckBox.Checked = DisplayedRule.Enabled
            NameLabel.Text = DisplayedRule.Name
            DescriptionLabel.Text = DisplayedRule.Description

            'add the option control
            If OptionControl IsNot Nothing Then
                ' Unhook the old editor before it is disposed, so that it can no longer write into
                ' the rule now displayed.
                RemoveHandler OptionControl.OptionUpdated, AddressOf OptionUpdated
            End If
            ' Clear only detaches the controls from the panel, so this copy keeps references for
            ' disposing them afterwards. With no controls the array is empty and the loop does
            ' nothing.
            Dim oldControls(OptionPanel.Controls.Count - 1) As Control
            OptionPanel.Controls.CopyTo(oldControls, 0)
            OptionPanel.Controls.Clear()
            For Each oldControl As Control In oldControls
                oldControl.Dispose()
            Next
            OptionControl = Nothing

            Select Case DisplayedRule.BasicOptionType
                Case DrameLixRule.BasicRuleOptions.None
                    'nothing

                Case DrameLixRule.BasicRuleOptions.Number_Out_Of_Number
                    OptionControl = New BasicRule_Option_NumberOutOfNumber
                    OptionControl.SetOptionInfo(Rule.BasicOptionValue)

                Case DrameLixRule.BasicRuleOptions.Replacement
                    ' The replacement editor builds its text boxes from the rule text first,
                    ' because SetOptionInfo only fills boxes that already exist.
                    OptionControl = New BasicRule_Option_Replacement(Rule)
                    OptionControl.SetOptionInfo(Rule.BasicOptionValue)
            End Select

            If OptionControl IsNot Nothing Then
                OptionPanel.Controls.Add(OptionControl)
                ' The panel subscribes only after SetOptionInfo has loaded the stored value, so
                ' that load is not saved back.
                OptionControl.ReBalance()
                AddHandler OptionControl.OptionUpdated, AddressOf OptionUpdated
            End If
        End If
    End Sub

    Private Sub OptionUpdated()
        ' On denial the editor is reset from the rule's stored value, so the UI matches what is
        ' kept.
        If Not TormeMex.SecurityManager.getInstance.CurrentUser.ChallengePermissions("UpdateBasicRuleOption") Then
            OptionControl.SetOptionInfo(DisplayedRule.BasicOptionValue)
            Exit Sub
        End If

        ' The editor returns its own serialized form, e.g. "NumberOutOfNumber:3:5:".
        DisplayedRule.BasicOptionValue = OptionControl.GetOptionInfo()

        If DataSourceManager.getInstance.Rules.Item(DisplayedRule.Name) Is Nothing Then
            DataSourceManager.getInstance.AddRule(DisplayedRule)
        Else
            DataSourceManager.getInstance.RemoveRule(DisplayedRule.Name)
            DataSourceManager.getInstance.AddRule(DisplayedRule)

        End If
    End Sub

    Public Sub New(ByRef rule As DrameLixRule)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DisplayedRule = rule
        UpdateDisplay()
        ' The handler is attached only after the first UpdateDisplay, so the initial Checked
        ' assignment is not saved.
        EnableHandlers()


    End Sub

    Private Sub EnableRuleCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not TormeMex.SecurityManager.getInstance.CurrentUser.ChallengePermissions("BasicRuleEnabledToggle") Then
            DisableHandlers()
            ' The flip back is done with the handler detached; otherwise the revert would re-enter
            ' this method and challenge again.
            EnableRuleCheckBox.Checked = Not EnableRuleCheckBox.Checked
            EnableHandlers()
            Exit Sub
        End If

        DisplayedRule.Enabled = EnableRuleCheckBox.Checked
        If DataSourceManager.getInstance.Rules.Item(DisplayedRule.Name) Is Nothing Then
            DataSourceManager.getInstance.AddRule(DisplayedRule)

        Else
            DataSourceManager.getInstance.RemoveRule(DisplayedRule.Name)
            DataSourceManager.getInstance.AddRule(DisplayedRule)

        End If
    End Sub

    ''' <summary>
    ''' Calls to this method and DisableHandlers must stay paired, because attaching twice would run
    ''' the handler twice per change.
    ''' </summary>
    Private Sub EnableHandlers()
        AddHandler EnableRuleCheckBox.CheckedChanged, AddressOf EnableRuleCheckBox_CheckedChanged
    End Sub
    Private Sub DisableHandlers()
        RemoveHandler EnableRuleCheckBox.CheckedChanged, AddressOf EnableRuleCheckBox_CheckedChanged
    End Sub

End Class
