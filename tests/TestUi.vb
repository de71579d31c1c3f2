<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal message boxes that the code under test opens, so no test waits on one.
''' </summary>
Friend Module TestUi

    ''' <summary>
    ''' Runs action while a timer closes each message box that opens with result, and returns
    ''' the caption and text of each, as "caption|text".
    ''' </summary>
    Friend Function Answer(ByVal result As DialogResult, ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                    If f.GetType.Name = "MessageBoxForm" AndAlso answered.Add(f) Then
                        Dim field = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        seen.Add(f.Text & "|" & CStr(field.GetValue(f)))
                        f.DialogResult = result
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Waits until condition holds, at most timeoutMs; returns whether it held.
    ''' </summary>
    Friend Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 5000) As Boolean
        Dim limit As Date = Now.AddMilliseconds(timeoutMs)
        Do Until condition()
            If Now > limit Then Return False
            Threading.Thread.Sleep(50)
        Loop
        Return True
    End Function

End Module
