''' <summary>
''' Edits a controller row of PLC.xml: its name, processor and driver type, and address.
''' </summary>
Public Class DetailPLC
    Inherits DetailRowForm

    Public Event PLC_Updated(ByVal sender As Object, ByVal dr As DataRow)

    Public Sub DisplayDialog(ByVal dr As DataRow)
        Row = dr
        Text = "PLC"
        SetChoices("PLCType", [Enum].GetValues(GetType(CytaLio.PLC.PLC_Type)))
        SetChoices("DriverType", [Enum].GetValues(GetType(CytaLio.PLC.Driver_Type)))
        ShowDialog()
    End Sub

    Protected Overrides Sub OnSaved()
        RaiseEvent PLC_Updated(Me, Row)
    End Sub
End Class
