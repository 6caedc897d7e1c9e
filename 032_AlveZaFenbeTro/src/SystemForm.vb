' Modal dialog for editing the Display, SIQSerial, HostName and IP columns of one DataRow.
' DisplayDialog keeps the row, copies each non-DBNull value into its text box and shows the form
' modally. Save writes the values back and raises SystemAccepted, while Cancel closes without
' touching the row.
Imports System.ComponentModel.Container
Imports System.Data.SqlClient

Imports BeltadorGlobal

Imports BeltadorLog.Log

Public Class SystemForm
    Dim drSystem As DataRow = Nothing

    Public Event SystemAccepted(ByVal sender As Object, ByVal dr As DataRow)

    Public Sub DisplayDialog(ByVal dr As DataRow)
        drSystem = dr
        If dr("Display") IsNot DBNull.Value Then
            Me.txtDisplay.Text = dr("Display")
        End If
        If dr("SIQSerial") IsNot DBNull.Value Then
            Me.txtSIQSerial.Text = dr("SIQSerial")
        End If
        If dr("HostName") IsNot DBNull.Value Then
            Me.txtHostName.Text = dr("HostName")
        End If
        If dr("IP") IsNot DBNull.Value Then
            Me.txtIP.Text = dr("IP")
        End If
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' All four columns are overwritten, so a column that was DBNull becomes an empty string. The
    ''' form stays open after the event is raised.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        drSystem("Display") = Me.txtDisplay.Text
        drSystem("SIQSerial") = Me.txtSIQSerial.Text
        drSystem("HostName") = Me.txtHostName.Text
        drSystem("IP") = Me.txtIP.Text
        RaiseEvent SystemAccepted(Me, drSystem)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
