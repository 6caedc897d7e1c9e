''' <summary>
''' The program's start: the main window checks the licence first, and without one it shows the licence message
''' and closes before loading anything.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub Start_WithoutLicence_ShowsTheLicenceMessageAndCloses()
        ' The no-licence path depends on there being no License.lic beside the test binaries.
        Assert.False(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License.lic")))
        Dim messages As New List(Of String)
        ' Every 200 ms this handler records the licence form's MessageLabel text and closes every
        ' open form but the main one, so no dialog blocks the start.
        Using answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If TypeOf f Is TormeMex.InvalidLicenseForm Then messages.Add(f.Controls("MessageLabel").Text)
                                            If Not TypeOf f Is frmDrameLix Then f.Close()
                                        Next
                                    End Sub
            answer.Start()
            ' MainForm is cleared before and after, so this window is not left as the program's
            ' main form for other tests.
            DrameLix_Info.getInstance().MainForm = Nothing
            Dim main As New frmDrameLix
            Try
                main.Show()
                PumpUntil(Function() main.IsDisposed)
                Assert.True(main.IsDisposed)
                Assert.StartsWith("No License Present", messages.Single())
            Finally
                DrameLix_Info.getInstance().MainForm = Nothing
            End Try
        End Using
    End Sub
End Class
