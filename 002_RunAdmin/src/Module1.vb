Module Module1
    Sub main()
        ' Val yields 0 for an empty or non-numeric argument, so no argument means uninstall.
        Dim cmd As Integer = Val(Command())
        Dim file1 As String = "D:\stk\first_service.exe"
        If cmd = 0 Then
            ' Shell does not wait for installutil to finish.
            Shell("C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe  /u  " + file1, 1)
            Dim clsProcess As Process
            For Each clsProcess In System.Diagnostics.Process.GetProcesses()
                If clsProcess.ProcessName = "SoldeVan" Then
                    clsProcess.Kill()
                ElseIf clsProcess.ProcessName = "sql_savedata" Then
                    clsProcess.Kill()
                End If
            Next

        ElseIf cmd = 1 Then
            Shell("C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe    " + file1, 1)
        End If
    End Sub
End Module
