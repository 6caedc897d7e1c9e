''' <summary>
''' One change a user made on the screen (where, what, how), written to the HMI's log with the name
''' of the user logged in.
''' </summary>
Public Class UserLog

    Private ReadOnly sArea As String
    Private ReadOnly sAction As String
    Private ReadOnly sDescription As String

    Private Sub New(area As String, action As String, description As String)
        sArea = area
        sAction = action
        sDescription = description
    End Sub

    Public Shared Function CreateUserLog(area As String, action As String, description As String) As UserLog
        Return New UserLog(area, action, description)
    End Function

    Public Sub LogUserChange()
        Dim user As String = If(TormeMex.SecurityManager.Exists, TormeMex.SecurityManager.getInstance().LoggedInUserName, "")
        AlveZa.Log.GetInstance().AddLogItem($"{sArea} - {sAction}: {sDescription} (User: {user})", AlveZa.LogItem.BeltadorEvents.Checkpoint, AlveZa.LogLevel.Info)
    End Sub

End Class
