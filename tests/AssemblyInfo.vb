Imports Xunit

'WinForms under Mono crashes when forms are made on two test threads at once: the test classes run one by one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestPump
    'Runs the Windows Forms timers and messages of this thread until Done holds or the time is up.
    Friend Function Pump(ByVal Done As Func(Of Boolean), Optional ByVal Milliseconds As Integer = 5000) As Boolean
        Dim Until As DateTime = Now.AddMilliseconds(Milliseconds)
        Do Until Done() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return Done()
    End Function
End Module
