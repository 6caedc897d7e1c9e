''' <summary>
''' A Windows Forms editor that lists serial device definitions read from an XML file and shows the
''' fields of the one picked. On load the type combo is filled, then the file under DataPath is read
''' into a DataSet and a copy of it is kept. Each row that has a DeviceName column becomes a list
''' entry carrying the row in its Tag, so a selection hands the row itself to the detail loaders.
''' The row's table name decides whether only the common serial fields or also the ASCII fields are
''' shown. DataPath must be set before the form loads, since loading reads through it.
''' </summary>
Public Class AdministrationGenericSerialDevice

    Private _sDatapath As String

    Private _dsSerialDevices As DataSet
    ''' <summary>
    ''' Copy taken after each load, so it holds the file contents as read and is not changed by
    ''' later edits to the working set.
    ''' </summary>
    Private _dsSerialDevices_Original As DataSet

    ''' <summary>
    ''' Row shown last; LoadDeviceInfo sets it, and it is passed to CheckForDeviceSave when the
    ''' selection changes.
    ''' </summary>
    Private _previousSelected As DataRow = Nothing

#Region "Initialization"

    Public Property DataPath() As String
        Get
            Return Me._sDatapath
        End Get
        Set(ByVal value As String)
            Me._sDatapath = value
        End Set
    End Property

    Private Sub AdministrationGenericSerialDevice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadComboSelections()
        LoadInfo(True)
    End Sub

#End Region

#Region "Combo Box"
    ''' <summary>
    ''' Value 0 stands for Bytes and 1 for ASCII, the same values tested in CheckForDeviceSave.
    ''' </summary>
    Private Sub LoadComboSelections()
        TypeCB.DisplayMember = "Display"
        TypeCB.ValueMember = "Value"
        TypeCB.Items.Add(New ComboItem("Bytes", 0))
        TypeCB.Items.Add(New ComboItem("ASCII", 1))
    End Sub

#End Region

#Region "Data"

    ''' <summary>
    ''' With Refresh True the file is read again; with False only the list is rebuilt from data
    ''' already held.
    ''' </summary>
    Private Sub LoadInfo(Optional Refresh As Boolean = False)

        If Refresh Then
            LoadData()
        End If

        PopulateDevices()
    End Sub

    Private Sub LoadData()

        If _dsSerialDevices Is Nothing Then
            _dsSerialDevices = New DataSet("GenericSerialDevices")
        Else
            ' Clear removes rows but keeps the tables and their schema, so the next ReadXml fills
            ' the same tables.
            _dsSerialDevices.Clear()
        End If

        ' Only a missing local file falls back: the empty set is written out so the file
        ' exists next time. A URL path that cannot be read throws to the caller.
        If Me.DataPath.StartsWith("HTTP", StringComparison.CurrentCultureIgnoreCase) Then
            ' The file name is appended with no separator, so DataPath must end in one, e.g.
            ' "C:\Data\" gives "C:\Data\GenericSerialDevices.xml".
            _dsSerialDevices.ReadXml(Me.DataPath & "GenericSerialDevices.xml")
        Else
            Try
                _dsSerialDevices.ReadXml(Me.DataPath & "GenericSerialDevices.xml")
            Catch ex As Exception When Not IO.File.Exists(Me.DataPath & "GenericSerialDevices.xml")
                _dsSerialDevices.WriteXml(Me.DataPath & "GenericSerialDevices.xml")
            End Try
        End If

        _dsSerialDevices_Original = _dsSerialDevices.Copy()
    End Sub

    Private Sub PopulateDevices()
        Me.SuspendLayout()
        ListView1.Items.Clear()


        ' Rows from every table go into one list; a table without a DeviceName column adds no
        ' entries.
        For Each dt As DataTable In _dsSerialDevices.Tables
            For Each dr As DataRow In dt.Rows
                If dr.Table.Columns.Contains("DeviceName") Then
                    Dim item As New ListViewItem(dr("DeviceName").ToString)
                    item.Tag = dr
                    ListView1.Items.Add(item)
                End If
            Next
        Next
        Me.ResumeLayout()
    End Sub


#End Region


    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

        CheckForDeviceSave(_previousSelected)

        ' The event also fires when the selection is emptied, so the exit comes only after the
        ' previous row was passed on.
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        LoadDeviceInfo(ListView1.SelectedItems(0).Tag)
    End Sub

    Private Sub CheckForDeviceSave(dr As DataRow)

        If dr Is Nothing Then
            Exit Sub
        End If

        Select Case dr.Table.TableName
            Case "GenericSerialDevice"

                Select Case TypeCB.SelectedValue
                    Case 0 ' Bytes
                    Case 1
                End Select

            Case "ASCIISerialDevice"

                Select Case TypeCB.SelectedValue
                    Case 0 'bytes
                    Case 1
                End Select
        End Select

    End Sub

    Private Sub LoadDeviceInfo(dr As DataRow)
        _previousSelected = dr

        ' Rows from any other table are remembered but fill no fields, so the boxes keep the
        ' previous device's values.
        Select Case dr.Table.TableName
            Case "GenericSerialDevice"
                PopulateGenericInfo(dr)
            Case "ASCIISerialDevice"
                PopulateGenericInfo(dr)
                PopulateAsciiInfo(dr)
        End Select
    End Sub

    Private Sub PopulateGenericInfo(dr As DataRow)
        ' A missing or null column shows as an empty box.
        Try
            DeviceNameTB.Text = ColumnText(dr, "DeviceName")
            PortNameTB.Text = ColumnText(dr, "PortName")
            BaudRateTB.Text = ColumnText(dr, "BaudRate")
            ParityTB.Text = ColumnText(dr, "Parity")
            DataBitsTB.Text = ColumnText(dr, "DataBits")
            StopBitsTB.Text = ColumnText(dr, "StopBits")
            HandshakeTB.Text = ColumnText(dr, "Handshake")
            DelimiterTB.Text = ColumnText(dr, "Delimiter")
            WipeTagTextBox.Text = ColumnText(dr, "WipeTag")
            WipeValueTB.Text = ColumnText(dr, "WipeValue")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PopulateAsciiInfo(dr As DataRow)
        Try
            ' Only "True" or "False" text is read as a flag. Anything else shows unchecked.
            TrimTagCheck.Checked = ColumnFlag(dr, "TrimTag")
            TrimValueCheck.Checked = ColumnFlag(dr, "TrimValue")
            DefaultRegExTB.Text = ColumnText(dr, "DefaultTagRegex")


        Catch ex As Exception
        End Try
    End Sub

    Private Function ColumnText(dr As DataRow, name As String) As String
        ' Testing for the column first avoids the exception an unknown column name raises.
        If dr.Table.Columns.Contains(name) Then
            Return dr(name).ToString()
        End If
        Return ""
    End Function

    Private Function ColumnFlag(dr As DataRow, name As String) As Boolean
        Dim value As Boolean = False
        ' TryParse ignores case and surrounding spaces, so " true " gives True, while "1" or "yes"
        ' gives False.
        Boolean.TryParse(ColumnText(dr, name), value)
        Return value
    End Function
End Class
