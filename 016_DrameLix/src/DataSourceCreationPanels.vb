''' <summary>
''' The fields of one kind of data source in the data-source editor (DataSourcePanelForm): a labelled text
''' box per field. UpdateSource closes the source it is given and hands back a new one built from the
''' fields, which the editor puts in the old one's place.
''' </summary>
Public MustInherit Class DataSourceFieldsPanel
    Inherits UserControl
    Implements DataSourceCreationPanel

    ''' <summary>
    ''' Keyed by the field names exactly as passed to the constructor; GetDataSource and Test read
    ''' "Name" and "Description" by key, so every panel must include both, or the lookup throws
    ''' KeyNotFoundException.
    ''' </summary>
    Protected ReadOnly Fields As New Dictionary(Of String, TextBox)
    ''' <summary>
    ''' Names of the fields Test requires to parse as whole numbers; each one must also be a key in
    ''' Fields.
    ''' </summary>
    Private ReadOnly NumberFields As String()

    ''' <summary>
    ''' Rows are 26 pixels apart. Field index 2 ("Host") gets its label at y=58 and its box at y=55,
    ''' and four names make the panel 6+4*26=110 pixels tall. A repeated name throws
    ''' ArgumentException from Fields.Add.
    ''' </summary>
    Protected Sub New(ByVal names As String(), ByVal numbers As String())
        NumberFields = numbers
        For i As Integer = 0 To names.Length - 1
            Controls.Add(New Label With {.Text = names(i) & ":", .Location = New Point(3, 6 + i * 26), .AutoSize = True})
            Fields.Add(names(i), New TextBox With {.Name = names(i) & "TB", .Location = New Point(110, 3 + i * 26), .Width = 250})
            Controls.Add(Fields(names(i)))
        Next
        Size = New Size(366, 6 + names.Length * 26)
    End Sub

    ''' <summary>
    ''' Returns an unconfigured instance of the concrete source type, which GetDataSource then fills
    ''' in.
    ''' </summary>
    Protected MustOverride Function NewSource() As DataSource
    ''' <summary>
    ''' The overrides DirectCast ds to their own source type, so a source of another type throws
    ''' InvalidCastException.
    ''' </summary>
    Public MustOverride Sub LoadSource(ByVal ds As DataSource) Implements DataSourceCreationPanel.LoadSource
    Protected MustOverride Sub SetFields(ByVal ds As DataSource)

    ''' <summary>
    ''' Builds a new source on every call. SetFields runs after Name and Description are set, and
    ''' converts numbers with CInt, so Test should pass first.
    ''' </summary>
    Public Function GetDataSource() As DataSource Implements DataSourceCreationPanel.GetDataSource
        Dim ds As DataSource = NewSource()
        ds.Name = Fields("Name").Text.Trim
        ds.Description = Fields("Description").Text
        SetFields(ds)
        Return ds
    End Function

    Public Function Test() As Boolean Implements DataSourceCreationPanel.Test
        ' Integer.TryParse with Nothing discards the parsed value and only checks it. An empty or
        ' all-blank name fails, and so does "12.5" or "abc" in a number field.
        If Fields("Name").Text.Trim = "" OrElse NumberFields.Any(Function(n) Not Integer.TryParse(Fields(n).Text, Nothing)) Then
            MsgBox("A name is needed and " & String.Join(", ", NumberFields) & " must be a whole number.", MsgBoxStyle.Exclamation, "Data Source")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' ds is ByRef, so the caller's own variable ends up holding the new source, and the old one is
    ''' closed before the new one is built.
    ''' </summary>
    Public Sub UpdateSource(ByRef ds As DataSource) Implements DataSourceCreationPanel.UpdateSource
        ds.Close()
        ds = GetDataSource()
    End Sub
End Class

Public Class DataSourceDSE2_5CreationPanel
    Inherits DataSourceFieldsPanel

    Public Sub New()
        ' The first array gives the fields in display order; the second names the ones Test
        ' checks.
        MyBase.New({"Name", "Description", "Host", "Port"}, {"Port"})
    End Sub

    Protected Overrides Function NewSource() As DataSource
        Return New DataSourceDSE2_5
    End Function

    Public Overrides Sub LoadSource(ByVal ds As DataSource)
        With DirectCast(ds, DataSourceDSE2_5)
            Fields("Name").Text = .Name : Fields("Description").Text = .Description : Fields("Host").Text = .DSEHost : Fields("Port").Text = CStr(.DSEPort)
        End With
    End Sub

    Protected Overrides Sub SetFields(ByVal ds As DataSource)
        With DirectCast(ds, DataSourceDSE2_5)
            ' The host is trimmed but the port is not; CInt accepts surrounding spaces.
            .DSEHost = Fields("Host").Text.Trim : .DSEPort = CInt(Fields("Port").Text)
        End With
    End Sub
End Class

Public Class DataSourceDSE3CreationPanel
    Inherits DataSourceFieldsPanel

    Public Sub New()
        ' Same fields and checks as the DSE 2.5 panel; only the concrete source type differs.
        MyBase.New({"Name", "Description", "Host", "Port"}, {"Port"})
    End Sub

    Protected Overrides Function NewSource() As DataSource
        Return New DataSourceDSE3
    End Function

    Public Overrides Sub LoadSource(ByVal ds As DataSource)
        With DirectCast(ds, DataSourceDSE3)
            Fields("Name").Text = .Name : Fields("Description").Text = .Description : Fields("Host").Text = .DSEHost : Fields("Port").Text = CStr(.DSEPort)
        End With
    End Sub

    Protected Overrides Sub SetFields(ByVal ds As DataSource)
        With DirectCast(ds, DataSourceDSE3)
            .DSEHost = Fields("Host").Text.Trim : .DSEPort = CInt(Fields("Port").Text)
        End With
    End Sub
End Class

Public Class DataSourceMSSQLCreationPanel
    Inherits DataSourceFieldsPanel

    Public Sub New()
        ' Only UpdatePeriod is checked as a number; the connection string is taken as typed,
        ' without trimming.
        MyBase.New({"Name", "Description", "ConnectionString", "UpdatePeriod"}, {"UpdatePeriod"})
    End Sub

    Protected Overrides Function NewSource() As DataSource
        Return New DataSourceMSSQL
    End Function

    Public Overrides Sub LoadSource(ByVal ds As DataSource)
        With DirectCast(ds, DataSourceMSSQL)
            Fields("Name").Text = .Name : Fields("Description").Text = .Description : Fields("ConnectionString").Text = .ConnectionString : Fields("UpdatePeriod").Text = CStr(.UpdatePeriod)
        End With
    End Sub

    ''' <summary>
    ''' The connection string goes first: the UpdatePeriod setter starts the timer that uses it.
    ''' </summary>
    Protected Overrides Sub SetFields(ByVal ds As DataSource)
        With DirectCast(ds, DataSourceMSSQL)
            .ConnectionString = Fields("ConnectionString").Text : .UpdatePeriod = CInt(Fields("UpdatePeriod").Text)
        End With
    End Sub
End Class
