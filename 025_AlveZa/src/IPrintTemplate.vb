''' <summary>
''' A label template of the print layout designer's wizard: the variable types it needs, and the
''' TEXT/SHAPE rows it adds to a layout.
''' </summary>
Public Interface IPrintTemplate
    Property Name As String
    Property RequiredTypes As String()
    Function GenerateLayout(dsPrintLayout As DataSet, layoutId As Integer) As Boolean
End Interface
