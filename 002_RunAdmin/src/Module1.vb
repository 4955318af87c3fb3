''' <summary>
''' Installs or uninstalls a fixed service executable through installutil, depending on the numeric
''' command-line argument. Uninstalling also kills processes with two specific names.
''' </summary>
Module Module1
    Sub main()
        ' Val yields 0 for an empty or non-numeric argument, so running with no argument means
        ' uninstall.
        Dim cmd As Integer = Val(Command())
        Dim service_file As String = "D:\stk\first_service.exe"
        If cmd = 0 Then
            Shell("C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe  /u  " + service_file, AppWinStyle.NormalFocus)
            Dim clsProcess As Process
            For Each clsProcess In System.Diagnostics.Process.GetProcesses()
                If clsProcess.ProcessName = "SoldeVan" Then
                    clsProcess.Kill()
                ElseIf clsProcess.ProcessName = "sql_savedata" Then
                    clsProcess.Kill()
                End If
            Next

        ElseIf cmd = 1 Then
            Shell("C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe    " + service_file, AppWinStyle.NormalFocus)
        End If
    End Sub
End Module
