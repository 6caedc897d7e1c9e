' Defines the object model that XmlSerializer maps to and from a work order document. A WorkOrder
' root carries id, title and trigger attributes and holds Page elements. Each page carries a
' mixed, ordered sequence of text, image, input, checkbox, select and button items. Every
' attribute is kept as a string, so numbers and flags such as min, max or required are left for
' consuming code to interpret.
Imports System.Xml.Serialization

Namespace WorkOrder.Models
    <XmlRoot(ElementName:="WorkOrder")>
    Public Class WorkOrderDefinition

        <XmlAttribute("id")> Public Property Id As String
        <XmlAttribute("title")> Public Property Title As String
        <XmlAttribute("triggerTag")> Public Property TriggerTag As String
        <XmlAttribute("triggerValue")> Public Property TriggerValue As String
        ''' <summary>
        ''' With no wrapper element, each Page sits directly under WorkOrder. The list starts empty,
        ''' so a document without pages still yields a usable list.
        ''' </summary>
        <XmlElement("Page")> Public Property Pages As New List(Of WorkOrderPage)

    End Class

    Public Class WorkOrderPage
        <XmlAttribute("number")> Public Property Number As Integer
        <XmlAttribute("title")> Public Property Title As String
        ''' <summary>
        ''' Each tag name picks the concrete class, and all items share one list in document order.
        ''' A new item kind needs an entry here and a matching XmlInclude on the base class, since
        ''' tags not listed are skipped when reading.
        ''' </summary>
        <XmlElement("Text", GetType(TextElement))>
        <XmlElement("Image", GetType(ImageElement))>
        <XmlElement("Input", GetType(InputElement))>
        <XmlElement("Checkbox", GetType(CheckboxElement))>
        <XmlElement("Select", GetType(SelectElement))>
        <XmlElement("Button", GetType(ButtonElement))>
        Public Property Elements As New List(Of WorkOrderElementBase)

    End Class

    <XmlInclude(GetType(TextElement))>
    <XmlInclude(GetType(ImageElement))>
    <XmlInclude(GetType(InputElement))>
    <XmlInclude(GetType(CheckboxElement))>
    <XmlInclude(GetType(SelectElement))>
    <XmlInclude(GetType(ButtonElement))>
    Public MustInherit Class WorkOrderElementBase
    End Class

    Public Class TextElement
        Inherits WorkOrderElementBase
        <XmlAttribute("id")> Public Property Id As String
        ''' <summary>
        ''' XmlText takes the element's inner text, so &lt;Text id="a"&gt;Hello&lt;/Text&gt; gives
        ''' Content "Hello".
        ''' </summary>
        <XmlText> Public Property Content As String
    End Class

    Public Class ImageElement
        Inherits WorkOrderElementBase
        <XmlAttribute("src")> Public Property Src As String
    End Class

    Public Class InputElement
        Inherits WorkOrderElementBase
        <XmlAttribute("id")> Public Property Id As String
        <XmlAttribute("label")> Public Property Label As String
        <XmlAttribute("inputType")> Public Property InputType As String
        <XmlAttribute("min")> Public Property Min As String
        <XmlAttribute("max")> Public Property Max As String
        <XmlAttribute("required")> Public Property Required As String
    End Class

    Public Class CheckboxElement
        Inherits WorkOrderElementBase
        <XmlAttribute("id")> Public Property Id As String
        <XmlAttribute("label")> Public Property Label As String
        <XmlAttribute("requireAckToProceed")> Public Property RequireAckToProceed As String
    End Class

    Public Class SelectElement
        Inherits WorkOrderElementBase
        <XmlAttribute("id")> Public Property Id As String
        <XmlAttribute("label")> Public Property Label As String
        <XmlAttribute("required")> Public Property Required As String
        <XmlAttribute("lookupList")> Public Property LookupList As String
        ''' <summary>
        ''' Option elements sit directly inside Select, each becoming one SelectOption, alongside
        ''' the lookupList attribute.
        ''' </summary>
        <XmlElement("Option")> Public Property Options As New List(Of SelectOption)
    End Class

    Public Class SelectOption
        <XmlAttribute("value")> Public Property Value As String
    End Class

    Public Class ButtonElement
        Inherits WorkOrderElementBase
        <XmlAttribute("id")> Public Property Id As String
        <XmlAttribute("label")> Public Property Label As String
        <XmlAttribute("action")> Public Property Action As String
    End Class

End Namespace
