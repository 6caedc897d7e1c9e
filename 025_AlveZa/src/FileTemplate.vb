Namespace BeltadorFileTemplate
    ''' <summary>
    ''' A file template's kind, as stored in the TemplateType column of FileTemplate.xml.
    ''' </summary>
    Public Class FileTemplate
        Public Enum TemplateType
            XML
            DOCX
            DOCM
        End Enum
    End Class
End Namespace
