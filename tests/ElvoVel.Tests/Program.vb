' Runs the tests in this assembly on the main (STA) thread with NUnit's own runner and prints
' "N passed, N failed"; the exit code is non-zero when a test failed.
Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

Module Program

    ' NUnit redirects Console while a test runs, so results go to the console as it was at the start.
    Private ReadOnly Results As TextWriter = Console.Out

    Private Class Listener
        Implements ITestListener

        Public Sub TestStarted(ByVal test As ITest) Implements ITestListener.TestStarted
        End Sub

        Public Sub TestFinished(ByVal result As ITestResult) Implements ITestListener.TestFinished
            If result.Test.IsSuite Then Return
            Results.WriteLine(result.ResultState.Status.ToString().ToUpper() & " " & result.Test.FullName)
            If result.ResultState.Status = TestStatus.Failed Then Results.WriteLine(result.Message & vbLf & result.StackTrace)
        End Sub

        Public Sub TestOutput(ByVal output As TestOutput) Implements ITestListener.TestOutput
            Results.Write(output.Text)
        End Sub

        Public Sub SendMessage(ByVal message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class

    ''' <summary>The loopback port of the update server stand-in, reached through http_proxy.</summary>
    Friend ProxyPort As Integer
    ''' <summary>Where the explorer stand-in notes what it was asked to open.</summary>
    Friend ReadOnly ExplorerLog As String = Path.GetTempFileName()

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        ' Set before the first request, so that every web request of the program goes to the stand-in.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        ProxyPort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & ProxyPort)
        Environment.SetEnvironmentVariable("EXPLORER_LOG", ExplorerLog)
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        Dim settings As New Dictionary(Of String, Object) From {{NUnit.FrameworkPackageSettings.NumberOfTestWorkers, 0}}
        runner.Load(GetType(Program).Assembly, settings)
        Dim filter As ITestFilter = TestFilter.Empty
        If args.Length > 0 Then filter = TestFilter.FromXml("<filter><test re=""1"">" & args(0) & "</test></filter>")
        Dim result As ITestResult = runner.Run(New Listener(), filter)
        Console.WriteLine(result.PassCount & " passed, " & result.FailCount & " failed")
        Return If(result.FailCount = 0 AndAlso result.PassCount > 0, 0, 1)
    End Function
End Module
