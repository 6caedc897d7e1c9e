Imports System.IO
Imports System.Threading

''' <summary>
''' One local security store for the whole run, made afresh in the working folder SecurityStore beside the tests,
''' and the helpers that drive the forms from the test thread.
''' </summary>
Friend Module Store

    Private ReadOnly folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SecurityStore")
    Private made As Boolean = False

    ''' <summary>Local mode on the test store, nobody logged in, the default timeout.</summary>
    Function Local() As SecurityManager
        If Not made Then
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
            Environment.CurrentDirectory = folder
            made = True
        End If
        Dim sm As SecurityManager = SecurityManager.getInstance()
        sm.Mode = SecurityManager.Location_Mode.Local
        sm.LogoutTime = 5 * 60 * 1000
        sm.SetLoggedInUser(Nothing)
        Return sm
    End Function

    ''' <summary>Pumps this thread's messages until done() or 20 s.</summary>
    Sub PumpUntil(done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not done() AndAlso sw.ElapsedMilliseconds < 20000
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Function Wait(Of T)(task As Task(Of T)) As T
        ' A login prompt left unanswered is cancelled after 20 s, so that a failing check ends.
        Using unanswered As System.Windows.Forms.Timer = WhenShown(Of frmLoginLocal)(Sub(f) f.DialogResult = DialogResult.Cancel, 20000)
            PumpUntil(Function() task.IsCompleted)
        End Using
        Return task.Result
    End Function

    ''' <summary>Once a form of type T is shown, answer runs on it (from a timer on this thread, every afterMs).</summary>
    Function WhenShown(Of T As Form)(answer As Action(Of T), Optional afterMs As Integer = 50) As System.Windows.Forms.Timer
        Dim tm As New System.Windows.Forms.Timer With {.Interval = afterMs}
        AddHandler tm.Tick, Sub()
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(o) o.Visible)
                                If f IsNot Nothing Then
                                    tm.Stop()
                                    answer(f)
                                End If
                            End Sub
        tm.Start()
        Return tm
    End Function

    Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Brings the control's tab page to the front, as a user would before using it.</summary>
    Function OnTop(Of T As Control)(c As T) As T
        Dim p As Control = c.Parent
        While p IsNot Nothing AndAlso TypeOf p IsNot TabPage
            p = p.Parent
        End While
        If p IsNot Nothing Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
        Application.DoEvents()
        Return c
    End Function

    Sub Click(parent As Control, name As String)
        OnTop(Ctl(Of Button)(parent, name)).PerformClick()
    End Sub

    Sub Pick(parent As Control, listName As String, text As String)
        Dim lv As ListView = OnTop(Ctl(Of ListView)(parent, listName))
        PumpUntil(Function() lv.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = text))
        lv.Items.Cast(Of ListViewItem).First(Function(i) i.Text = text).Selected = True
    End Sub

End Module
