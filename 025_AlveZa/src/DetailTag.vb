' Edits one tag DataRow in a form. DisplayDialog must run first: it keeps the row and the lookup
' datasets, fills the controls and shows the form, and cmdOK later writes the controls back into
' the same row and raises Tag_Updated. The tools button swaps a temporary drop-down of TAG sources
' over the source text box, and SetSource copies the chosen source and removes that drop-down. The
' type selection sets a flag that limits those choices to paths listed in the Source lookup table.
' The nested WatermarkTextBox shows a gray prompt while it is empty.
Imports AlveZa.Global
Imports AlveZa.Components.Tags

Public Class DetailTag

#Region "Declarations"
    Dim CallingForm As System.Windows.Forms.Form

    Private drTag As DataRow
    Dim dsIDLookups As DataSet = Nothing
    Dim dsGroup As DataSet
    Dim bFilterLookupSources As Boolean = False
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised by cmdOK with the row already updated, so listeners can save or refresh it; the form
    ''' stays open.
    ''' </summary>
    Public Event Tag_Updated(ByVal sender As Object, ByVal dr As System.Data.DataRow)
#End Region

    Public Sub DisplayDialog(ByVal dr As DataRow, ByVal dsTagGroup As DataSet, ByVal dsIdLookups As DataSet, ByVal frmCaller As Form)
        CallingForm = frmCaller
        drTag = dr
        Me.dsGroup = dsTagGroup
        Me.dsIDLookups = dsIdLookups

        txtName.Text = drTag("Name")

        Dim tagType As Tag.Tag_Type
        Dim bit As Object

        'Lay out the drop-down lists
        FillObjectCombo(cboGroup, dsGroup.Tables("TAGGROUP").Select(), drTag("GroupName"))
        txtSource.Text = dr("Source")

        tagType = DirectCast(dr("TagType"), Tag.Tag_Type)
        FillEnumCombo(cboType, tagType, CType(dr("TagType"), Integer))

        ' NumericUpDown.Value throws when set outside Minimum..Maximum, so an out-of-range stored
        ' value is clamped, e.g. a value above Maximum shows as Maximum.
        bit = dr("BitPos")
        If bit < udBit.Minimum Then
            udBit.Value = udBit.Minimum
        ElseIf bit > udBit.Maximum Then
            udBit.Value = udBit.Maximum
        Else
            udBit.Value = CType(bit, Decimal)
        End If

        ' Rows whose table has no Alias column, or a null alias, show "N/A" instead.
        If dr.Table.Columns.Contains("Alias") AndAlso Not IsDBNull(dr("Alias")) Then
            txtAlias.Text = dr("Alias")
        Else
            txtAlias.Text = "N/A"
        End If

        'display as Dialog if MDI Parent is null, otherwise show as MDI child
        If Application.OpenForms(0).IsMdiContainer Then
            Me.MdiParent = Application.OpenForms(0)
            Me.Show()
        Else
            Me.ShowDialog()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        drTag("Name") = txtName.Text.Trim()
        drTag("GroupName") = (CType(cboGroup.SelectedItem, ObjectComboItem)).Value
        drTag("Source") = txtSource.Text
        drTag("TagType") = (CType(cboType.SelectedItem, ComboItem)).Value
        drTag("BitPos") = udBit.Value
        ' When the text begins with "Leave Blank", as the WatermarkTextBox prompt does,
        ' InitialValue keeps its old value.
        If Not TextBox1.Text.StartsWith("Leave Blank") Then
            drTag("InitialValue") = TextBox1.Text
        End If
        If drTag.Table.Columns.Contains("Alias") Then
            drTag("Alias") = txtAlias.Text
        End If

        RaiseEvent Tag_Updated(Me, drTag)
    End Sub

    ''' <summary>
    ''' The button caption holds the toggle state: "--&gt;" means no picker is shown, "&lt;--" means
    ''' the picker is open.
    ''' </summary>
    Private Sub cmdTools_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTools.Click
        If cmdTools.Text = "-->" Then
            cmdTools.Text = "<--"
            Dim cboNew As New ComboBox
            cboNew.DropDownStyle = ComboBoxStyle.DropDownList
            ' The fixed name lets the closing branch find this combo again through Me.Controls.
            cboNew.Name = "cboTest"
            cboNew.TabIndex = 6

            ' The current source text is passed as the value to select in the list.
            FillObjectCombo(cboNew, drTag.Table.DataSet.Tables("TAG").Select(), txtSource.Text)

            If bFilterLookupSources AndAlso dsIDLookups IsNot Nothing Then
            ' Walks backwards so RemoveAt does not shift items that have not been checked yet.
            For I As Integer = cboNew.Items.Count - 1 To 0 Step -1
                Dim sPath As String = CType(DirectCast(cboNew.Items(I), ObjectComboItem).Value, String)

                ' Doubles single quotes for the DataTable.Select filter, e.g. O'Brien becomes
                ' path='O''Brien'.
                If dsIDLookups.Tables("Source").Select("path='" & If(sPath, "").Replace("'", "''") & "'").Length = 0 Then
                    cboNew.Items.RemoveAt(I)
                End If
            Next
            End If
            ' Placed exactly over the source text box and brought to the front so it covers it.
            cboNew.Location = txtSource.Location
            cboNew.Size = txtSource.Size
            AddHandler CType(cboNew, ComboBox).SelectedIndexChanged, AddressOf SetSource
            Me.Controls.Add(cboNew)
            cboNew.BringToFront()
        Else
            cmdTools.Text = "-->"
            ' Any exception while removing the picker is ignored; the caption has already been
            ' reset.
            Try
                Dim cboOld As ComboBox = CType(Me.Controls("cboTest"), ComboBox)
                If cboOld IsNot Nothing Then
                    RemoveHandler cboOld.SelectedIndexChanged, AddressOf SetSource
                    Me.Controls.Remove(cboOld)
                    cboOld.Dispose()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs only for the temporary picker; an empty selection (-1) leaves everything as it is.
    ''' </summary>
    Private Sub SetSource(ByVal sender As Object, ByVal e As System.EventArgs)
        If CType(sender, System.Windows.Forms.ComboBox).SelectedIndex > -1 Then
            txtSource.Text = Trim(CType(CType(sender, System.Windows.Forms.ComboBox).SelectedItem, ObjectComboItem).Value.ToString())
            Dim cboDone As ComboBox = CType(sender, System.Windows.Forms.ComboBox)
            RemoveHandler cboDone.SelectedIndexChanged, AddressOf SetSource
            Me.Controls.Remove(sender)
            ' Disposal is deferred with BeginInvoke because the combo is still raising this event.
            Me.BeginInvoke(New MethodInvoker(AddressOf cboDone.Dispose))
            cmdTools.Text = "-->"
        End If
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        ' Only type value 8 turns on source filtering, which cmdTools applies the next time the
        ' picker opens.
        If CType(cboType.SelectedItem, ComboItem).Value = 8 Then
            bFilterLookupSources = True
        Else
            bFilterLookupSources = False
        End If
    End Sub


    ''' <summary>
    ''' A TextBox that shows WatermarkText in gray while empty and clears it on focus.
    ''' </summary>
    Public Class WatermarkTextBox
        Inherits TextBox

        Public Property WatermarkText As String = "Leave Blank for Default"

        Public Property WatermarkActive As Boolean = True

        Public Sub New()
            MyBase.New()

            WatermarkActive = True
            Text = WatermarkText
            Me.ForeColor = System.Drawing.Color.Gray
            AddHandler Me.GotFocus, AddressOf [remove]
            AddHandler Me.LostFocus, AddressOf add

        End Sub

        Public Sub add(ByVal source As Object, ByVal e As Object)
            ApplyWatermark()
        End Sub

        Public Sub [remove](ByVal source As Object, ByVal e As Object)
            RemoveWatermark()
        End Sub

        Public Sub RemoveWatermark()
            If WatermarkActive = True Then
                WatermarkActive = False
                Text = ""
                Me.ForeColor = System.Drawing.Color.Black
            End If
        End Sub

        Public Sub ApplyWatermark()
            ' Restores the prompt when the box was left empty after editing, or when it is still
            ' gray, which also updates the prompt text after a change.
            If (WatermarkActive = False AndAlso String.IsNullOrEmpty(Text)) OrElse (Me.ForeColor = System.Drawing.Color.Gray) Then
                WatermarkActive = True
                Text = WatermarkText
                Me.ForeColor = System.Drawing.Color.Gray
            End If
        End Sub

        ''' <summary>
        ''' Sets a new prompt and applies it right away if the box is empty or still gray.
        ''' </summary>
        Public Sub ApplyWatermark(ByVal newText As String)
            WatermarkText = newText
            ApplyWatermark()
        End Sub

    End Class
End Class
