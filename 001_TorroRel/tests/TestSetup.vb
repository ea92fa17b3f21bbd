Imports System.Reflection

' The program's state lives in one module, and its forms share one UI thread
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSetup
    ''' <summary>Calls one of modStartup's private procedures, as the program's own code does.</summary>
    Function CallStartup(ByVal name As String) As Object
        Return GetType(modStartup).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Function

    ''' <summary>Lets the forms' timers and messages run for the given time.</summary>
    Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub
End Module
