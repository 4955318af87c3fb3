Module Caller
    ' mono ZalneTor.Caller.exe METHOD ARG...: calls FtpAndPrintHelper.METHOD with the arguments and prints its answer.
    Sub Main(ByVal args As String())
        Console.WriteLine(CallByName(New ZalneTor.FtpAndPrintHelper, args(0), CallType.Method, args.Skip(1).ToArray()))
    End Sub
End Module
