' Lets the user pick a start and stop date-time, both shown with seconds and AM/PM, and raises
' DatesChosen only for a valid range; otherwise it warns and raises nothing.
Imports System.Windows.Forms

Public Class DatePicker

	Public Event DatesChosen(ByVal sender As Object, ByVal dtStart As Date, ByVal dtStop As Date)


	Private Sub DatePicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		dtStart.CustomFormat = "MM/dd/yyyy - hh:mm:ss tt"
		dtStop.CustomFormat = "MM/dd/yyyy - hh:mm:ss tt"
		dtStart.Format = DateTimePickerFormat.Custom
		dtStop.Format = DateTimePickerFormat.Custom
	End Sub

	Private Sub cmdAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
		' The check is strict, so equal start and stop values are rejected.
		If dtStop.Value > dtStart.Value Then
			RaiseEvent DatesChosen(Me, dtStart.Value, dtStop.Value)
		Else
			MsgBox("You must pick a stop date AFTER the start date.", MsgBoxStyle.Exclamation, "Invalid Date Range")
		End If
	End Sub
End Class
