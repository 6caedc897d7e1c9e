''' <summary>
''' A form that loads an XML data file, or an XSD schema file, into a DataSet according to the load
''' mode picked in ComboBox1. It then lists the resulting table names in lvTable. The two browse
''' buttons only fill the path text boxes, and the scan button reads those paths. Each scan replaces
''' dsScan, which the select button later reads. Selecting a table raises TableSelected with that
''' DataTable, the data path and, in external-schema mode only, the schema path.
''' </summary>
Public Class XMLDiscovery
    ''' <summary>
    ''' Set by each scan; cmdSelectTable_Click looks up the chosen table by name in this DataSet, so
    ''' a scan has to come before a selection.
    ''' </summary>
    Dim dsScan As DataSet

    ''' <summary>
    ''' The schema argument is the external XSD path in mode 4 and an empty string in every other
    ''' mode.
    ''' </summary>
    Event TableSelected(dt As DataTable, sConnectionString As String, sSchemaString As String)
    Private Sub cmdDataFile_Click(sender As Object, e As EventArgs) Handles cmdDataFile.Click
        Dim ofdSelectDatafile As New OpenFileDialog
        ofdSelectDatafile.Multiselect = False
        ofdSelectDatafile.Filter = "XML Data Files (*.xml)|*.xml"

        If ofdSelectDatafile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDataFile.Text = ofdSelectDatafile.FileName
        End If
    End Sub
    Private Sub cmdSchemaFile_Click(sender As Object, e As EventArgs) Handles cmdSchemaFile.Click
        Dim ofdSelectDatafile As New OpenFileDialog
        ofdSelectDatafile.Multiselect = False
        ofdSelectDatafile.Filter = "XML Schema Files (*.xsd)|*.xsd"

        If ofdSelectDatafile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtSchemaFile.Text = ofdSelectDatafile.FileName
        End If
    End Sub
    ''' <summary>
    ''' Rejects an empty data path, builds a fresh DataSet, loads the file by the mode index, then
    ''' lists every table the load produced.
    ''' </summary>
    Private Sub cmdScan_Click(sender As Object, e As EventArgs) Handles cmdScan.Click
        'Check to make sure that a datafile has been chosen.
        If txtDataFile.Text = "" Then
            MsgBox("Please pick a data file.", MsgBoxStyle.Exclamation, "No Data File Chosen")
            Return
        End If


        ' A new DataSet on each scan keeps tables from an earlier file out of the list.
        dsScan = New DataSet

        lvTable.Items.Clear()

        ' Mode indexes, per the case comments: 0 no schema, 1 infer, 2 inline schema, 3 schema
        ' only, 4 external schema. ReadXmlSchema in mode 3 builds tables without loading any rows.
        Select Case ComboBox1.SelectedIndex
            Case 0, 1 ' No Schema or Infer Schema selected
                ' The path is upper-cased first, so "data.Xsd" also matches. If the user answers
                ' No, nothing is read and the table list stays empty.
                If txtDataFile.Text.ToUpper.EndsWith("XSD") Then  'If this is in fact an XSD file.
                    If MsgBox("Would you like to attempt to load this XSD file an XML Data File?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "This Might Not Work") = MsgBoxResult.Yes Then
                        Try
                            If ComboBox1.SelectedIndex = 0 Then
                                dsScan.ReadXml(txtDataFile.Text, XmlReadMode.InferSchema)
                            Else
                                dsScan.ReadXml(txtDataFile.Text, XmlReadMode.InferSchema)
                            End If
                        Catch ex As Exception
                            MsgBox("Could not load File: " + ex.Message, MsgBoxStyle.Exclamation, "Try 'Load as Schema Only'")
                            Return
                        End Try

                    End If
                Else
                    Try
                        If ComboBox1.SelectedIndex = 0 Then
                            dsScan.ReadXml(txtDataFile.Text, XmlReadMode.InferSchema)
                        Else
                            dsScan.ReadXml(txtDataFile.Text, XmlReadMode.InferSchema)
                        End If
                    Catch ex As Exception
                        MsgBox("Could not load File: " + ex.Message, MsgBoxStyle.Exclamation, "File Corrupt or Settings Incorrect")
                        Return
                    End Try
                End If
            Case 2, 3 'Schema Included

                ' Only mode 3 with an .xml path asks first; mode 2 with an .xml path goes straight
                ' to the Else branch.
                If txtDataFile.Text.ToUpper.EndsWith("XML") And ComboBox1.SelectedIndex = 3 Then
                    If MsgBox("Would you like to attempt to load this XML file an XML Schema File?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "This Might Not Work") = MsgBoxResult.Yes Then
                        Try
                            If ComboBox1.SelectedIndex = 2 Then
                                dsScan.ReadXml(txtDataFile.Text, XmlReadMode.ReadSchema)
                            Else
                                dsScan.ReadXmlSchema(txtDataFile.Text)
                            End If
                        Catch ex As Exception
                            MsgBox("Could not load File: " + ex.Message, MsgBoxStyle.Exclamation, "Try 'Load Inline Schema'")
                            Return
                        End Try

                    End If
                Else
                    Try
                        If ComboBox1.SelectedIndex = 2 Then
                            dsScan.ReadXml(txtDataFile.Text, XmlReadMode.ReadSchema)
                        Else
                            dsScan.ReadXmlSchema(txtDataFile.Text)
                        End If
                    Catch ex As Exception
                        MsgBox("Could not load File: " + ex.Message, MsgBoxStyle.Exclamation, "File Corrupt or Settings Incorrect")
                        Return
                    End Try
                End If
            Case 4  'External Schema Selected
                Try
                    ' The schema is read before the data, so the tables defined by the XSD exist
                    ' when ReadXml fills them. An empty schema path fails here, and the Catch
                    ' reports it.
                    dsScan.ReadXmlSchema(txtSchemaFile.Text)
                    dsScan.ReadXml(txtDataFile.Text)
                Catch ex As Exception
                    MsgBox("Could not load File: " + ex.Message, MsgBoxStyle.Exclamation, "File Corrupt or Settings Incorrect")
                    Return
                End Try

        End Select

        For Each oTable As DataTable In dsScan.Tables
            ' The table name shown here is the key that cmdSelectTable_Click uses to find the
            ' table again.
            lvTable.Items.Add(oTable.TableName)
        Next

    End Sub

    Private Sub cmdSelectTable_Click(sender As Object, e As EventArgs) Handles cmdSelectTable.Click
        ' The event is raised only when exactly one item is selected; with none selected nothing
        ' happens.
        If lvTable.SelectedItems.Count = 1 Then
            RaiseEvent TableSelected(dsScan.Tables(lvTable.SelectedItems(0).Text), txtDataFile.Text, If(ComboBox1.SelectedIndex = 4, txtSchemaFile.Text, ""))
        End If
    End Sub

    Private Sub XMLDiscovery_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starting at index 0 means a scan always matches one of the Select Case branches.
        ComboBox1.SelectedIndex = 0
    End Sub

End Class
