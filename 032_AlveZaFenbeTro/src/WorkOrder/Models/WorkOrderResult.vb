' Describes the XML that XmlSerializer reads or writes for a completed work order: a
' WorkOrderResult root naming the work order and session, with one Field element per id and its
' string value.
Imports System.Xml.Serialization

Namespace WorkOrder.Models

    <XmlRoot(ElementName:="WorkOrderResult")>
    Public Class WorkOrderResult
        <XmlAttribute("workOrderId")>
        Public Property WorkOrderId As String
        <XmlAttribute("sessionId")>
        Public Property SessionId As String
        <XmlElement("Field")>
        Public Property Fields As New List(Of WorkOrderResultField)
    End Class

    Public Class WorkOrderResultField
        <XmlAttribute("id")>
        Public Property Id As String
        <XmlAttribute("value")>
        Public Property Value As String
    End Class
End Namespace
