' Lists the data sources held by the DataSourceManager singleton and lets the user add, edit and
' delete them. UpdateDisplay rebuilds the list from the manager and runs on Load and after each
' action. Adding and editing both go through one reused DataSourcePanelForm, with the chosen
' DataSource passed in. Adding and closing save through the manager. Closing by the user only
' hides the window, so the instance can be shown again.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Public Class DatasourceConfigForm

#Region "Member Variables"
    Private dspf As DataSourcePanelForm
#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' The combo box holds the enum values themselves, which AddBtn_Click matches against
        ' directly.
        For Each SourceTypeX As DataSource.SourceType In System.Enum.GetValues(GetType(DataSource.SourceType))
            DataSourceTypeCB.Items.Add(SourceTypeX)
        Next

        If Me.DataSourceTypeCB.Items.Count > 0 Then
            DataSourceTypeCB.SelectedIndex = 0
        End If

        UpdateDisplay()

        ' One panel form serves every add and edit for the life of this window.
        dspf = New DataSourcePanelForm

    End Sub

    ''' <summary>
    ''' The form is shown, owned by the main window and offset 10,10 from it, only when a main
    ''' window exists.
    ''' </summary>
    Public Sub DisplayForm()
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.Show(DrameLix_Info.getInstance().MainForm)
        End If
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.Location = DrameLix_Info.getInstance().MainForm.Location + New Point(10, 10)
        End If
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Shows the form without an owner and without repositioning it.
    ''' </summary>
    Public Sub DisplayFormDSE3()
        MyBase.Show()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Columns are name, Enabled and Connected. The Tag keeps the DataSource object so Edit and
    ''' Delete can recover it. An exception stops the rebuild partway.
    ''' </summary>
    Public Sub UpdateDisplay() Handles Me.Load
        Try
            Me.lvDataSources.Items.Clear()
            For Each ds As DataSource In DataSourceManager.getInstance().DataSources
                Dim dsItem As New ListViewItem(ds.Name)
                dsItem.SubItems.Add(ds.Enabled)
                dsItem.SubItems.Add(ds.Connected)
                dsItem.Tag = ds
                Me.lvDataSources.Items.Add(dsItem)
            Next

            If lvDataSources.Items.Count > 0 Then
                ' Selecting the first row gives Edit and Delete a default target.
                lvDataSources.Items(0).Selected = True
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Add"
    Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        Dim newDS As DataSource = Nothing

        ' Each enum member is mapped to its own DataSource subclass.
        Select Case Me.DataSourceTypeCB.SelectedItem
            Case DataSource.SourceType.DSE2_5
                newDS = New DataSourceDSE2_5

            Case DataSource.SourceType.MSSQL
                newDS = New DataSourceMSSQL

            Case DataSource.SourceType.DSE3
                newDS = New DataSourceDSE3

        End Select
        Me.dspf.DisplayForm(newDS, Me)
        UpdateDisplay()
        Call DataSourceManager.getInstance().Save()
    End Sub
#End Region

#Region "Display the panel for a given datasource"

    ''' <summary>
    ''' Also handles FormClosing. A close by the user is cancelled and the form only hidden, so this instance
    ''' and its dspf are reused. Saving comes first, so closing by the title bar saves too.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click, Me.FormClosing
        Call DataSourceManager.getInstance().Save()
        Me.Hide()
        ' Only a user close is cancelled. Other close reasons, such as application exit, let the
        ' form close.
        If TypeOf e Is FormClosingEventArgs AndAlso DirectCast(e, FormClosingEventArgs).CloseReason = CloseReason.UserClosing Then
            DirectCast(e, FormClosingEventArgs).Cancel = True
        End If
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            DrameLix_Info.getInstance().MainForm.BringToFront()
        End If
    End Sub

    Private Sub EditBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBtn.Click, lvDataSources.DoubleClick
        If lvDataSources.SelectedItems.Count > 0 Then
            With lvDataSources.SelectedItems(0)
                Dim ds As DataSource = CType(.Tag, DataSource)
                Me.dspf.DisplayForm(ds, Me)
                .Tag = ds
            End With
        End If
        UpdateDisplay()
    End Sub

#End Region

#Region "Delete"
    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        If lvDataSources.SelectedItems.Count > 0 Then
            Dim ds As DataSource = DirectCast(lvDataSources.SelectedItems(0).Tag, DataSource)
            ' The source is closed before it is removed from the manager's collection, which is
            ' keyed by name. Deletion is persisted by the next Save, on Add, Done or close.
            ds.Close()
            DataSourceManager.getInstance().DataSources.Remove(ds.Name)
        End If
        UpdateDisplay()
    End Sub
#End Region

End Class
