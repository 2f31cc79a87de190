' Test helper: answers the modal message boxes and dialogs that a test's action opens, and records the messages.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestDialogs
    ''' <summary>
    ''' Runs act while a timer answers every message box it shows with reply, and hands every other modal
    ''' form it opens to onDialog once (without onDialog it is closed and its title recorded). Returns the texts of
    ''' the message boxes (and titles of closed dialogs) shown, in order.
    ''' </summary>
    Public Function Answer(act As Action, Optional reply As DialogResult = DialogResult.OK, Optional onDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Dim handled As New List(Of Form) ' forms already open when act starts are left alone
        For Each f As Form In Application.OpenForms
            handled.Add(f)
        Next
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim open As New List(Of Form)
                               For Each f As Form In Application.OpenForms
                                   open.Add(f)
                               Next
                               For Each f In open
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       shown.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                       f.DialogResult = reply
                                       f.Close()
                                   ElseIf f.Modal AndAlso Not handled.Contains(f) Then
                                       handled.Add(f)
                                       If onDialog Is Nothing Then
                                           shown.Add(f.Text) ' an unexpected dialog is closed, so the test fails instead of hanging
                                           f.Close()
                                       Else
                                           onDialog(f)
                                       End If
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return shown
    End Function
End Module
