Imports System.Reflection
Imports Newtonsoft.Json.Linq

' The program's state lives in one module, and its forms share one UI thread
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSetup
    ''' <summary>Calls one of modStartup's private procedures, as the program's own code does.</summary>
    Function CallStartup(ByVal name As String) As Object
        Return GetType(modStartup).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Function

    ''' <summary>The values of the list in an address that EncodeDataFrame built.</summary>
    Function EncodedList(ByVal address As String) As Decimal()
        Return JArray.Parse(address.Substring(address.IndexOf("&list=") + 6)).Select(Function(v) v.Value(Of Decimal)()).ToArray()
    End Function

    ''' <summary>An address that Mono's Process.Start opens through the browser stand-in beside the tests.</summary>
    Function BehindBrowser(ByVal address As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "browser.sh") & """ """ & address
    End Function

    ''' <summary>The address the browser stand-in was asked to open, waiting for it to record it.</summary>
    Function OpenedAddress(ByVal browserLog As String) As String
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until IO.File.Exists(browserLog) OrElse Date.Now > until
            Threading.Thread.Sleep(50)
        Loop
        Return IO.File.ReadAllText(browserLog).Trim()
    End Function

    ''' <summary>Lets the forms' timers and messages run until the condition holds, ten seconds at most.</summary>
    Sub PumpUntil(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub
End Module
