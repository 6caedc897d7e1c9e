''' <summary>
''' A task's action panel (ManualFunction, PLCWrite): AdministrationTask hands it the selected task row.
''' </summary>
Public Interface ITaskAction
    Sub SetParentRow(ByVal data As System.Data.DataRow)
    Function GetResultRows() As System.Data.DataRow()
End Interface
