''' <summary>
''' Stand-in for WinRAR's rar.exe (also answers as WinRAR.exe or UnRAR.exe when copied under those
''' names): there is no RAR archiver here, so the archive is a real zip file under the .rar name,
''' which this same program opens again to extract.
'''   rar a [-ep] [-switches] ARCHIVE FILE...   adds each file, or a folder's files (with -ep by its name alone, else by
'''                                            its path less the root), replacing an entry of that name
'''   rar x|e [-switches] ARCHIVE [FOLDER\]     extracts every entry (e: without folders) into FOLDER
'''                                            (default: the current folder), overwriting
''' Windows paths are taken with "\" as "/". Exit code 0 on success, 10 when nothing was done,
''' 2 on an error, as rar's own codes.
''' </summary>
Module Rar
    Function Main(args() As String) As Integer
        Dim switches = args.Where(Function(a) a.StartsWith("-")).ToList()
        Dim names = args.Where(Function(a) Not a.StartsWith("-")).Select(Function(a) a.Replace("\", "/")).ToList()
        If names.Count < 2 Then Console.Error.WriteLine("usage: rar a|x|e [-switches] ARCHIVE [FILES|FOLDER]") : Return 10
        Dim command = names(0).ToLowerInvariant(), archive = names(1)
        Try
            Select Case command
                Case "a"
                    If names.Count < 3 Then Return 10
                    Using zip = ZipFile.Open(archive, ZipArchiveMode.Update)
                        For Each file In names.Skip(2).SelectMany(Function(n) If(Directory.Exists(n), Directory.GetFiles(n, "*", SearchOption.AllDirectories), {n}))
                            Dim entryName = If(switches.Contains("-ep"), Path.GetFileName(file), file.TrimStart("/"c))
                            zip.GetEntry(entryName)?.Delete()
                            zip.CreateEntryFromFile(file, entryName)
                        Next
                    End Using
                Case "x", "e"
                    Dim folder = If(names.Count > 2, names(2), ".")
                    Using zip = ZipFile.OpenRead(archive)
                        For Each entry In zip.Entries.Where(Function(en) en.Name <> "")
                            Dim target = Path.Combine(folder, If(command = "e", entry.Name, entry.FullName))
                            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(target)))
                            entry.ExtractToFile(target, True)
                        Next
                    End Using
                Case Else
                    Console.Error.WriteLine("rar stand-in: unknown command " & command) : Return 10
            End Select
        Catch ex As Exception
            Console.Error.WriteLine("rar stand-in: " & ex.Message) : Return 2
        End Try
        Return 0
    End Function
End Module
