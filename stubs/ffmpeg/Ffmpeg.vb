''' <summary>
''' Stand-in for the Windows ffmpeg.exe that rec_avi runs beside the program: it hands its arguments
''' on to Debian's ffmpeg (on PATH), which does the real work, with the Windows paths' "\" taken as
''' "/", and -nostdin -loglevel error first (nothing answers it, nobody sees its window). Ends with
''' ffmpeg's exit code.
''' </summary>
Module Ffmpeg
    Function Main(args() As String) As Integer
        Dim arguments = "-nostdin -loglevel error " & String.Join(" ", args.Select(Function(a) """" & a.Replace("\", "/") & """"))
        Using encoder = Process.Start(New ProcessStartInfo("ffmpeg", arguments) With {.UseShellExecute = False})
            encoder.WaitForExit()
            Return encoder.ExitCode
        End Using
    End Function
End Module
