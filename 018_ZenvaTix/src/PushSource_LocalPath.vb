' Treats a file path on the local machine as a push source. It keeps the path as given, reports
' the source as available only when that file exists, and exposes the path in absolute form.
' GetSaveData writes the path as a pipe-delimited "SourcePath:" field, and LoadSaveData reads that
' field back through the Path setter.
Imports AlveZa.Components
Imports AlveZa.Components.Controllers
Imports System.Text'StringBuilder
Imports System.IO
Public Class PushSource_LocalPath
    Inherits PushSource

    Sub New()
        MyBase.New()
    End Sub

#Region " Private variables "
    Private sSourcePath As String = Nothing
#End Region

#Region " Properties "

    Public Overrides ReadOnly Property Available() As Boolean
        Get
            Dim bReturn As Boolean = False
            ' GetFullPath throws when sSourcePath is still Nothing, so Path must be set before
            ' Available is read.
            If IO.File.Exists(IO.Path.GetFullPath(sSourcePath)) Then
                bReturn = True
            End If
            Return bReturn
        End Get
    End Property

    Public Overrides ReadOnly Property PushSourceType() As SourceType
        Get
            Return SourceType.Local_Path
        End Get
    End Property

    Public Property Path() As String
        Get
            ' The value is resolved against the current directory on each read, while the field,
            ' and so the saved data, keeps the string exactly as it was set.
            Return IO.Path.GetFullPath(sSourcePath)
        End Get
        Set(ByVal value As String)
            sSourcePath = value
        End Set
    End Property
#End Region

#Region " Methods "
    Public Overrides Function GetSaveData() As String
        Dim sbData As New StringBuilder
        sbData.Append("|")
        ' For the path C:\in.csv the result is "|SourcePath:C:\in.csv|".
        sbData.Append("SourcePath:" & sSourcePath)
        sbData.Append("|")
        Return sbData.ToString
    End Function
    Public Overrides Function LoadSaveData(ByVal str As String) As Boolean
        Dim strArray() As String = str.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
        For Each sField As String In strArray
            ' Splitting into at most two parts keeps any further colons, such as a drive letter's,
            ' inside the value. A bare "SourcePath:" yields one element, so Path is left
            ' unchanged, and unknown keys are skipped.
            Dim sKeyValue() As String = sField.Split(New Char() {":"c}, 2, StringSplitOptions.RemoveEmptyEntries)
            Select Case sKeyValue(0)
                Case "SourcePath"
                    If sKeyValue.Length > 1 Then
                        Me.Path = sKeyValue(1)
                    End If
            End Select
        Next
        Return True
    End Function
#End Region

End Class
