''' <summary>
''' Stand-in for programs the suite only starts and that can't be had here: Windows' "net" command
''' (net stop SERVICE; there are no Windows services) and an update's solrilio.exe (the updated
''' program itself). It records how it was called, appending "NAME ARGUMENTS" as one line to
''' calls.txt in the current folder, and ends with exit code 0 three seconds later.
''' </summary>
Module Record
    Sub Main(args() As String)
        Dim name = IO.Path.GetFileName(Environment.GetCommandLineArgs()(0))
        IO.File.AppendAllText("calls.txt", Trim(name & " " & String.Join(" ", args)) & vbLf)
        ' A started program is still running when its caller lists the processes right after, and
        ' Mono reads each listed process's name only then: one that had already ended would fail it.
        Threading.Thread.Sleep(3000)
    End Sub
End Module
