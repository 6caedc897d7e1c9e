Partial Public Class WPF_BeltadorDocumentationUpdateControl

#Region " Properties "


#End Region


#Region " UI Events "


#End Region


End Class
