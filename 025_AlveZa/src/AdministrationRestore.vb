Imports System.IO
Imports System.Globalization
Imports DataservAnalytics

Public Class AdministrationRestore

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If FileView.SelectedItems.Count = 0 OrElse DateView.SelectedItems.Count = 0 Then Return

        Dim fileName As String = FileView.SelectedItems(0).Text
        Dim sel = DateView.SelectedItems(0).Tag
        Dim fileExtension = fileName & "." & sel

        Try
            ' The current file is copied to Backup first and then overwritten, so if the snapshot
            ' cannot be read the current file stays in place.
            File.Copy($"Config/{fileName}.xml", $"Config/Backup/{fileName}.{Now.ToString("yyyy-MM-dd-HH-mm-ss")}.xml")
            File.Copy($"Config/Backup/{fileExtension}.xml", $"Config/{fileName}.xml", True)
            MsgBox($"Set {fileExtension} as the current file. Previous file has been backed up.")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub AdministrationRestore_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Analytics.Instance.Form(Text)

        Dim list = New List(Of String)

        Dim files = Directory.GetFiles("Config/Backup/")
        If files IsNot Nothing Then

            Array.Sort(files)
            ' the list from directory.getfiles isn't sorted. I believe it is insertion order.
            For Each filePath In files ' iterate by name.yyyy-MM-dd-HH-mm-ss.extention
                ' Keeps everything before the first dot. The path begins with the directory
                ' argument as given, so the text after its last forward slash is the bare name.
                Dim shortName As String = filePath.Split(".")(0)
                shortName = shortName.Substring(shortName.LastIndexOf("/", StringComparison.Ordinal) + 1)
                ' filters more due to acm snapshots. i.e. plc.blm.vision.dsv-Backup has a higher chance.

                If list.Contains(shortName) = False Then
                    Dim item As New ListViewItem
                    item.Text = shortName
                    FileView.Items.Add(item)
                    list.Add(shortName)
                End If

            Next

        End If

    End Sub

    Private Sub FileView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileView.SelectedIndexChanged

        DateView.Items.Clear()

        Dim list = New List(Of String)

        If FileView.SelectedItems.Count > 0 Then
            Dim files = Directory.GetFiles("Config/Backup/")
            If files IsNot Nothing Then
                ' Matches the whole name before the first dot (Tag is not TagGroup), and takes the
                ' second dot-separated part as the timestamp.
                list.AddRange(From file In files Where Path.GetFileName(file).StartsWith(FileView.SelectedItems(0).Text & ".", StringComparison.OrdinalIgnoreCase) Select time = file.Split(".")(1) Where time IsNot Nothing)
            End If
        End If

        ' Newest first. Names that fail to parse become Date.MinValue and sort last.
        list.OrderByDescending(Function(fileName) GetDateFromFileName(fileName)).ToList.ForEach(Function(val) DateView.Items.Add(StringToListViewItem(val)))

    End Sub

    Private Function StringToListViewItem(item As String)

        Dim backupDate As Date
        Date.TryParseExact(item, "yyyy-MM-dd-HH-mm-ss", CultureInfo.CurrentCulture, DateTimeStyles.None, backupDate)

        Dim listItem As New ListViewItem({$"{backupDate.ToShortDateString()} {backupDate.ToShortTimeString()}"})
        ' The raw timestamp goes in Tag, so the click handler rebuilds the exact backup file name
        ' from it.
        listItem.Tag = item

        Return listItem

    End Function

    Private Function GetDateFromFileName(fileName As String) As Date

        Dim backupDate As Date
        If Date.TryParseExact(fileName, "yyyy-MM-dd-HH-mm-ss", CultureInfo.CurrentCulture, DateTimeStyles.None, backupDate) Then

            Return backupDate

        Else

            Return Nothing

        End If

    End Function

End Class
