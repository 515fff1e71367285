Imports Xunit

'WinForms under Mono crashes when forms are made on two test threads at once: the test classes run one by one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestPump
    'Runs the Windows Forms timers and messages of this thread until Done holds or the time is up.
    'The test-image input's expiry message (about one frame in a thousand) waits for OK, which is given as a user would.
    Friend Function Pump(ByVal Done As Func(Of Boolean), Optional ByVal Milliseconds As Integer = 5000) As Boolean
        Dim Until As DateTime = Now.AddMilliseconds(Milliseconds)
        Using Answer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler Answer.Tick, Sub()
                                        For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) F.Text = "ERROR DEMO").ToList
                                            Box.Close()
                                        Next
                                    End Sub
            Do Until Done() OrElse Now > Until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End Using
        Return Done()
    End Function
End Module
