Imports System.Reflection
Imports System.Runtime.ExceptionServices

' The windows share the one list of open forms: one test at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the part's windows as a user would, on this (the test's) thread.</summary>
Friend Module Ui
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>A control or field of a window by its name.</summary>
    Function Find(Of T)(owner As Object, name As String) As T
        Dim p As PropertyInfo = owner.GetType().GetProperty(name, Any)
        If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
        Return CType(owner.GetType().GetField(name, Any).GetValue(owner), T)
    End Function

    ''' <summary>Calls a window's own (private) handler or method.</summary>
    Function Invoke(owner As Object, name As String, ParamArray args() As Object) As Object
        Return owner.GetType().GetMethod(name, Any).Invoke(owner, args)
    End Function

    ''' <summary>Lets the window's queued and invoked work run for a while.</summary>
    Sub Pump(iMilliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(iMilliseconds)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Runs open, which shows a window of type T modally; once that window is shown and ready, runs
    ''' check on it and closes it. Returns when open returns. A message shown on the way is answered
    ''' with answer.
    ''' </summary>
    Sub WhileShown(Of T As Form)(open As Action, check As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing, Optional answer As DialogResult = DialogResult.OK)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim bDone As Boolean = False
        Dim started As Date = Now
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     For Each dlg In Application.OpenForms.OfType(Of BeltadorMessaging.MessageDisplay).Where(Function(f) f.Visible).ToList()
                                         dlg.DialogResult = answer
                                     Next
                                     Dim frm As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                     If bDone OrElse frm Is Nothing Then Return
                                     If ready IsNot Nothing AndAlso Not ready(frm) AndAlso (Now - started).TotalSeconds < 20 Then Return
                                     bDone = True
                                     tmr.Stop()
                                     Try
                                         check(frm)
                                     Catch ex As Exception
                                         failure = ExceptionDispatchInfo.Capture(ex)
                                     End Try
                                     frm.Close()
                                 End Sub
            tmr.Start()
            open()
        End Using
        If failure IsNot Nothing Then failure.Throw()
        If Not bDone Then Throw New Xunit.Sdk.XunitException(GetType(T).Name & " was not shown.")
    End Sub
End Module
