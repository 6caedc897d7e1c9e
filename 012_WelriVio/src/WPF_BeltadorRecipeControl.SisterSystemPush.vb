' Asks the data service to copy this system's recipe table to its sister systems. After a Yes
' answer, the loader overlay is shown if one exists. The request then runs on a background thread
' through Task.Run. A failure is recorded in two locals, either from a ResponseStatus other than 1
' or from an exception thrown by the task. After the await, a failure message is shown through the
' Dispatcher, and the overlay is hidden in either case.
Option Explicit On
Imports System.Windows.Controls.Primitives
Imports PriveTra.OptionCodes
Imports BeltadorScanning
Imports AlveZa
Imports System.Text
Imports System.Windows.Media.Animation
Imports System.IO
Imports System.Windows
Partial Public Class WPF_BeltadorRecipeControl
        Private Async Sub PropagateToSisterSystems() Handles mnuPropagateToSisterSystems.Click
            Dim mbr = Await ShowMessageBox("You are about to take the current systems recipe information and force apply it to other systems. This is mostly to be used if a Sister System was down during last up date. Verify that This System's Recipes are fully up-to-date before proceeding. Continue with Push?", "YESNO", "Verify Push To Sister Systems", 0, 0, 0)
            If mbr = MessageBoxResult.Yes Then
                ' The overlay is optional; with no loader the push runs without a waiting
                ' indicator.
                If myLoader IsNot Nothing Then
                    myLoaderContent.WaitingMessage = "Pushing..."
                    myLoader.IsAdornerVisible = True
                End If
                Dim bSuccess As Boolean = True
                Dim sFailureMessage As String = ""
                Try
                ' The lambda writes bSuccess and sFailureMessage, and the code reads them only
                ' after the Await has finished, so the task's results are in place by then.
                Await Task.Run(Sub()
                                   Dim dsXMLReturn As New DataSet
                                   ' Only the table name is inserted into the request, through the
                                   ' {0} placeholder.
                                   Const command = "GET /ReplicateTableDataToSisterSystems?TableToSync={0}"
                                   Dim cmd As String = String.Format(command, rcpRecipe.SourceTable)
                                   dsXMLReturn.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                                   ' The port string is converted with CInt, so a port that is not
                                   ' a number throws inside the task and is caught below.
                                   dsXMLReturn.ReadBeltadorEngineXML(sDSEHost, CInt(sDSEPort), cmd, 0)
                                   ' Any status other than 1 is treated as failure, and the
                                   ' server's ObjectData becomes the reason shown.
                                   If dsXMLReturn.Tables(0).Rows(0)("ResponseStatus") <> 1 Then
                                       bSuccess = False
                                       sFailureMessage = $"Syncing to Sister Systems Failed. Reason: {dsXMLReturn.Tables(0).Rows(0)("ObjectData")}"
                                   End If
                               End Sub)
                Catch ex As Exception
                    ' Exceptions raised inside Task.Run come back at the Await and are caught
                    ' here, the same as a failed status.
                    bSuccess = False
                    sFailureMessage = $"Syncing to Sister Systems Failed. Reason: {ex.Message}"
                End Try

                If Not bSuccess Then
                    ' Dispatcher.Invoke runs the message box on the UI thread that owns this
                    ' control.
                    Dispatcher.Invoke(Sub()
                                          ShowMessageBox(sFailureMessage, "OK", "Failure Updating Sister System", 0, 0, 0)
                                      End Sub)
                End If
                ' The overlay is hidden after both success and failure.
                If myLoader IsNot Nothing Then
                    myLoader.IsAdornerVisible = False
                End If
            End If
        End Sub

    End Class
