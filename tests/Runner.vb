' Runs the public methods of every module named *Tests, one after another on this thread, each
' with its own work folder; the names given as arguments pick some. Closes with "N passed, N failed".
Imports System.Reflection

Module Runner
    Public Work As String

    <STAThread>
    Function Main(args As String()) As Integer
        Dim passed = 0, failed = 0
        For Each tests In GetType(Runner).Assembly.GetTypes().Where(Function(t) t.Name.EndsWith("Tests"))
            For Each test In tests.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                If args.Length > 0 AndAlso Not args.Any(Function(name) test.Name.Contains(name)) Then Continue For
                Work = Path.Combine(Path.GetTempPath(), "pdf-tests", test.Name)
                If Directory.Exists(Work) Then Directory.Delete(Work, True)
                Directory.CreateDirectory(Work)
                Try
                    test.Invoke(Nothing, Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & test.Name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & test.Name & ": " & ex.InnerException.ToString())
                Finally
                    Ui.CloseAll()
                End Try
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function

    ''' <summary>Waits up to 10 s for what a started program does.</summary>
    Function Eventually(condition As Func(Of Boolean)) As Boolean
        Dim until = Now.AddSeconds(10)
        While Not condition() AndAlso Now < until
            Threading.Thread.Sleep(100)
        End While
        Return condition()
    End Function

    Sub Check(condition As Boolean, what As String)
        If Not condition Then Throw New Exception("expected: " & what)
    End Sub
End Module
