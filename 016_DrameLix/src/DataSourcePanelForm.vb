''' <summary>
''' Modal dialog that edits a DataSource by hosting a creation panel chosen from the source's Type.
''' DisplayForm sizes the form around that panel, loads the source into it, and blocks in ShowDialog
''' until Submit or Cancel hides the form. Submit tests the panel's settings and writes them back
''' into the source. It then closes and drops any registered source with the same name, and adds the
''' source again if the datasource limit allows.
''' </summary>
Public Class DataSourcePanelForm
    Dim Source As DataSource = Nothing
    Dim MasterForm As DatasourceConfigForm = Nothing
    Dim CreationPanel As DataSourceCreationPanel = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub DisplayForm(ByRef ds As DataSource, ByRef ConfigForm As DatasourceConfigForm)
        Source = ds
        MasterForm = ConfigForm

        Select Case ds.Type
            Case DataSource.SourceType.DSE2_5
                CreationPanel = New DataSourceDSE2_5CreationPanel()
                AddCreationPanel(CreationPanel)

            Case DataSource.SourceType.MSSQL
                CreationPanel = New DataSourceMSSQLCreationPanel()
                AddCreationPanel(CreationPanel)

            Case DataSource.SourceType.DSE3
                CreationPanel = New DataSourceDSE3CreationPanel()
                AddCreationPanel(CreationPanel)

        End Select

        CreationPanel.LoadSource(ds)

        ' ShowDialog returns once either button calls Hide, so the cleanup below runs after every
        ' way of closing.
        Me.ShowDialog(MasterForm)

        ' Removing the panel keeps a later DisplayForm call from stacking a second panel in
        ' ContainerPanel.
        If Not CreationPanel Is Nothing Then
            ContainerPanel.Controls.Remove(CreationPanel)
            CreationPanel = Nothing
        End If

    End Sub

    Private Sub SubmitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitBtn.Click
        Try

            ' When Test fails, nothing is written and the dialog stays open.
            If CreationPanel.Test() Then
                CreationPanel.UpdateSource(Source)

                ' The old entry is removed before the limit check, so an edited source does not
                ' count against itself.
                If Not DataSourceManager.getInstance().DataSources(Source.Name) Is Nothing Then
                    DataSourceManager.getInstance().DataSources(Source.Name).Close()
                    DataSourceManager.getInstance().DataSources.Remove(Source.Name)
                End If


                If Not DrameLix_Info.getInstance().MainForm Is Nothing Then
                    ' With 3 allowed and 2 others registered, the source is added; with 3 already
                    ' registered, only a log entry is written.
                    If DataSourceManager.getInstance().DataSources.Count < DrameLix_Info.getInstance().MainForm.NumberofAllowedDatasources Then
                        DataSourceManager.getInstance().DataSources.Add(Source)
                    Else
                        DrameLix_Info.getInstance.LogEvent("Could not add datasource, exceds license restriction.", DrameLix_Info.LogLevel.Debug, False)
                    End If

                    Me.Hide()
                Else
                    ' Without a main form, the limit comes from DrameLixNestedHandler, and an
                    ' over-limit source is skipped without logging.
                    If DataSourceManager.getInstance().DataSources.Count < DrameLixNestedHandler.getInstance.NumberofAllowedDatasources Then
                        DataSourceManager.getInstance.DataSources.Add(Source)
                    End If

                    Me.Hide()
                End If

            End If

            If Not DrameLix_Info.getInstance().MainForm Is Nothing Then
                DrameLix_Info.getInstance().MainForm.UpdateDisplay()
            End If

        Catch ex As Exception
            ' Errors from testing, updating or registering are shown to the user and leave the
            ' dialog open.
            System.Windows.Forms.MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub AddCreationPanel(ByVal p As System.Windows.Forms.UserControl)
        Dim containerSize As System.Drawing.Size

        Me.SuspendLayout()

        ' A container 10 px larger than the panel, with the panel at (5,5), leaves a 5 px margin
        ' on every side.
        containerSize.Height = p.Height + 10
        containerSize.Width = p.Width + 10
        ContainerPanel.Size = containerSize

        ContainerPanel.Controls.Add(p)
        p.Location = New System.Drawing.Point(5, 5)

        ' Centres the buttons under the container: a container 400 wide at X 10 with 200-wide
        ' buttons gives X = 100 + 10 = 110.
        ButtonPanel.Location = New System.Drawing.Point(CInt((ContainerPanel.Width - ButtonPanel.Width) / 2 + ContainerPanel.Location.X), ContainerPanel.Location.Y + ContainerPanel.Height + 10)

        If ContainerPanel.Width > ButtonPanel.Width Then
            Me.Width = ContainerPanel.Width + 20
        Else
            Me.Width = ButtonPanel.Width + 20
        End If
        Me.ResumeLayout()

        Me.Height = ButtonPanel.Location.Y() + ButtonPanel.Height + 40

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Hide()
    End Sub

    Private Sub DataSourcePanelForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Places the dialog 10 px right of and below the owning config form.
        Me.Location = MasterForm.Location + New Drawing.Size(10, 10)
    End Sub
End Class
