' On load, the form's title text is passed to Analytics.Instance.Form.
Imports DataservAnalytics

Public Class TableCrossRefDesigner
    Private Sub TableCrossRefDesigner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)
    End Sub
End Class
