Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

''' <summary>
''' Runs this assembly's tests on the main thread, as the program runs its forms. braravik reads its
''' property file from the command line (Command), so the tests of category PropertyFile run in a second
''' run of this program, started with a property file's path; the others run without one.
''' </summary>
Module TestRunner

    Function Main(args As String()) As Integer
        Dim withFile As Boolean = args.Length > 0
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        runner.Load(GetType(TestRunner).Assembly, New Dictionary(Of String, Object) From {{"NumberOfTestWorkers", 0}})
        Dim cat As String = "<cat>PropertyFile</cat>"
        Dim result As ITestResult = runner.Run(New Listener, TestFilter.FromXml(If(withFile, "<filter>" & cat & "</filter>", "<filter><not>" & cat & "</not></filter>")))
        Console.WriteLine("{0}: {1} passed, {2} failed", If(withFile, "with a property file", "without a property file"), result.PassCount, result.FailCount)
        Dim failed As Integer = If(result.FailCount > 0 Or result.PassCount = 0, 1, 0)
        If withFile Then Return failed

        Dim child As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(TestRunner).Assembly.Location & """ """ & Path.Combine(Path.GetTempPath(), "B_braravik_props.txt") & """") With {.UseShellExecute = False})
        child.WaitForExit()
        Return failed Or child.ExitCode
    End Function

    Private Class Listener
        Implements ITestListener

        ' NUnit captures Console while a test runs.
        Private ReadOnly Out As IO.TextWriter = Console.Out

        Public Sub TestStarted(test As ITest) Implements ITestListener.TestStarted
        End Sub

        Public Sub TestFinished(result As ITestResult) Implements ITestListener.TestFinished
            If result.HasChildren Then Exit Sub
            Out.WriteLine("{0} {1}", If(result.ResultState.Status = TestStatus.Passed, "ok  ", "FAIL"), result.FullName)
            If result.ResultState.Status <> TestStatus.Passed Then Out.WriteLine(result.Message & vbLf & result.StackTrace)
        End Sub

        Public Sub TestOutput(output As TestOutput) Implements ITestListener.TestOutput
        End Sub

        Public Sub SendMessage(message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class

End Module
