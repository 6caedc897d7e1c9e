' Deletes the selected recipe row on the remote data service and then in the local table. The menu
' handler asks for confirmation and, when the recipe needs revision logs, sets sTheseComments
' before it calls DeleteRecipe. DeleteRecipe builds one GET URL from the columns of drCurrent and
' reads the reply into a one-row response table. A ResponseStatus of 1 removes the row locally,
' refills the list and moves the position back by one. Any other status shows the reply's
' ObjectData to the user.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data
Imports System.Windows.Threading
Imports AlveZa

Partial Public Class WPF_BeltadorRecipeControl

    Private Async Sub MenuDeleteRecipe(sender As Object, e As RoutedEventArgs) Handles mnuDeleteRecipe.Click, mnuDeleteRecipe_Context.Click
        ' With no row selected, only a message is shown and no request is sent.
        If drCurrent IsNot Nothing Then
            Dim ans = Await ShowMessageBox("Delete recipe for model '" & drCurrent.Item(rcpRecipe.LookupField) & "'?", "YESNO", "Confirm Deleteion", 0, 0, 0)
            If ans = MessageBoxResult.Yes Then
                ' Cleared so an earlier change's comments are not sent with this delete.
                sTheseComments = ""
                ' Comments are collected only for recipes that require revision logs.
                If Me.rcpRecipe.RequiresRevisionLogs Then
                    ''present a dialog to fill out comments for this item
                    If TextEntryArea Is Nothing Then
                        ' Closing the comments window without comments cancels the delete.
                        sTheseComments = New RecipeRevisionNotes().AskComments(sCurrentUser)
                        If sTheseComments = "" Then Exit Sub
                    Else
                        Await ShowMessageBox("Please enter required Revision Comments for this recipe change. (500 character max)", "OK", "Revision Notes Required", 200, 300, 500)
                    End If
                End If
                ' DeleteRecipe is an Async Sub called without Await, so this handler returns
                ' before the server has answered.
                DeleteRecipe()
            End If
        Else
            Await ShowMessageBox("No Recipe is Selected.", "OK", "Nothing To Delete", 0, 0, 0)
        End If
    End Sub

    Private Async Sub DeleteRecipe()
        Dim sColVal As String = ""
        Dim sColName As String = ""
        ' Host, port and source table form the base URL, and every column value is appended to it
        ' as a query parameter.
        Dim sDeleteUrl As String = "http://" & Me.sDSEHost & ":" & Me.sDSEPort & "/DeleteData?Table=" & Me.rcpRecipe.SourceTable
        ''build request URL
        For Each dc As DataColumn In drCurrent.Table.Columns
            ' DateTime columns are not sent with the request.
            If dc.DataType = System.Type.GetType("System.DateTime") Then Continue For 'for now lets skip over datetime kind of values
            ''for any other value, adding column value pairs
            sColName = dc.ColumnName & "_OLD"
            ' DBNull is sent as the literal text "[NULL]". Escaping keeps a value such as "A&B"
            ' from splitting the query, because it is sent as "A%26B".
            sColVal = Uri.EscapeDataString(If(drCurrent.Item(dc.ColumnName) Is DBNull.Value, "[NULL]", drCurrent.Item(dc.ColumnName).ToString))
            sDeleteUrl = sDeleteUrl & "&" & sColName & "=" & sColVal
        Next
        If Me.rcpRecipe.RequiresRevisionLogs Then
            ' The logged revision is one past the row's current RevNum, so a RevNum of 3 sends 4.
            sDeleteUrl = sDeleteUrl & RevisionLogParameters(Now.ToString("yyy-MM-ddTHH:mm:ss.ffffffzzz"), drCurrent("RevNum") + 1)
        End If
        Dim xmlResponse As New DataSet
        ' The schema gives one Response table, so Tables(0).Rows(0) holds ResponseStatus and
        ' ObjectData.
        xmlResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        xmlResponse.ReadBeltadorEngineXML(sDeleteUrl)

        ' Only a status of 1 counts as success; any other value falls to the failure message.
        If xmlResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
            'this is the success case
            Me.dtRecipe.Rows.Remove(Me.drCurrent)
            ' AcceptChanges commits the removal, so the table keeps no pending row state.
            Me.dtRecipe.AcceptChanges()
            ' bFormUpdating stays true while the list is refilled and drCurrent is cleared.
            Me.bFormUpdating = True
            FillListView("")
            Me.drCurrent = Nothing
            Me.bFormUpdating = False
            ' The position moves back one, so deleting the row at position 5 leaves position 4
            ' selected.
            UpdatePosition(Me.iCurrentPosition - 1, False)
        Else
            Await ShowMessageBox("Failed to Delete Data: " & xmlResponse.Tables(0).Rows(0)("ObjectData"), "OK", "Database Failure", 0, 0, 0)
        End If
    End Sub

End Class
