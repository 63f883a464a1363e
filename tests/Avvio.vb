' The test program's start: runs the tests, then leaves at once with their result. Mono's orderly
' shutdown can abort on a runner thread still waiting in Task.Delay, which would fail a passed run.
Module Avvio

    Private Declare Sub EsciSubito Lib "libc" Alias "_exit" (ByVal Codice As Integer)

    Public Function Main(ByVal Argomenti As String()) As Integer
        Dim Risultato As Integer = Xunit.Runner.InProc.SystemConsole.ConsoleRunner.Run(Argomenti).GetAwaiter().GetResult()
        Console.Out.Flush()
        EsciSubito(Risultato)
        Return Risultato
    End Function

End Module
