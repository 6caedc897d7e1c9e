' A form that adds tags to its parent administration object's tag list dataset, either one at a
' time through repeated name prompts or by raising an event that describes a numbered tag array.
' On load it takes the parent's tag list and tag group datasets and fills the group and tag-type
' combos. Finishing the prompt loop, or closing the form, hands both datasets back through the
' parent's RaiseDatasetAccepted.
Imports AlveZa.[Global]
Imports AlveZa.Components.Tags

Public Class MultiTagCreator
    Property dsTaglistDataset As DataSet
    Property dsTagGroupDataset As DataSet
    Private WithEvents admin As AdministrationTag

    Public Event TagArrayAccepted(sender As Object, ByVal e As TagArraySelectedEventArgs)

    ''' <summary>
    ''' The parent must be supplied here, because Load reads its datasets and every save goes back
    ''' through it.
    ''' </summary>
    Public Sub New(parent As AdministrationTag)
        InitializeComponent()
        admin = parent
    End Sub

    Private Sub genbtn_Click(sender As System.Object, e As System.EventArgs) Handles genbtn.Click
        Dim counter As Integer = 0
        ' The loop ends only through Exit Do when the prompt comes back empty, which includes
        ' pressing Cancel.
        Do Until 1 = 2
            Try
                Dim newTagName As String = InputBox("Enter Tag Name", "Tag Generation")
                If newTagName Is Nothing Or String.IsNullOrEmpty(newTagName) Then
                    MsgBox(String.Format("Added {0} new tags!", counter))
                    ' The finished batch is passed back with the configuration data path, whereas
                    ' closing the form uses the parent's own DataPath.
                    admin.RaiseDatasetAccepted(Me, Me.dsTagGroupDataset, Me.dsTaglistDataset, [Global].Configuration.ConfigurationDataPath)
                    admin.SaveData()
                    Me.Dispose()
                    Exit Do
                End If
                ' Any failure while building a row, such as having no group selected, is caught
                ' below and shown, and the prompting carries on.
                Dim newRow As Data.DataRow = dsTaglistDataset.Tables("TAG").NewRow
                newRow.Item("Name") = newTagName
                newRow.Item("GroupName") = CType(Me.groupbox.SelectedItem, ObjectComboItem).Value.ToString
                newRow.Item("Source") = Me.sourcebox.Text
                ' The combo's position is stored, not the selected item itself.
                newRow.Item("TagType") = Me.tagbox.SelectedIndex
                newRow.Item("BitPos") = Me.bitbox.Value
                Me.dsTaglistDataset.Tables("TAG").Rows.Add(newRow)
                counter += 1
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Loop

    End Sub

    Private Sub MultiTagCreator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.dsTaglistDataset = admin.TaglistDataset
        Me.dsTagGroupDataset = admin.TagGroupDataset
        FillObjectCombo(Me.groupbox, Me.dsTagGroupDataset.Tables("TAGGROUP").Select, "")
        FillEnumCombo(Me.tagbox, AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0)
        FillObjectCombo(Me.cboArrayGroups, Me.dsTagGroupDataset.Tables("TAGGROUP").Select, "")
        FillEnumCombo(Me.tagtypes, AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0)
    End Sub

    Private Sub MultiTagCreator_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        admin.RaiseDatasetAccepted(Me, Me.dsTagGroupDataset, Me.dsTaglistDataset, admin.DataPath)
    End Sub

    ''' <summary>
    ''' Nothing is added to the dataset here; listeners of TagArrayAccepted receive the array's base
    ''' name, index range, group and type.
    ''' </summary>
    Private Sub cmdAddArray_Click(sender As Object, e As EventArgs) Handles cmdAddArray.Click
        Dim newargs As New TagArraySelectedEventArgs
        newargs.TagBase = Me.txtBase.Text
        newargs.StartIndex = CType(Me.udStart.Value, Integer)
        newargs.StopIndex = CType(Me.udStop.Value, Integer)
        ' An array group must be selected before the array is added.
        If Me.cboArrayGroups.SelectedItem Is Nothing Then
            MsgBox("Select an array group first.")
            Exit Sub
        End If
        newargs.TagGroup = CType(Me.cboArrayGroups.SelectedItem, ObjectComboItem).Value.ToString
        ' The selected position becomes the tag type.
        newargs.TagType = Me.tagtypes.SelectedIndex
        RaiseEvent TagArrayAccepted(Me, newargs)
    End Sub
End Class

Public Class TagArraySelectedEventArgs
    Inherits EventArgs

    Public TagBase As String
    Public StartIndex As Integer
    Public StopIndex As Integer
    Public TagGroup As String
    Public TagType As Tag.Tag_Type
End Class
