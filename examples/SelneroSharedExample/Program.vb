' Packages the folders named on the command line for support and prints the zip's path and SHA1.
' Usage: mono SelneroSharedExample.exe FOLDER [FOLDER ...]
Imports Selnero.Shared

Module Program
    Sub Main(ByVal args() As String)
        Dim folders = args.Select(Function(folder) New PathForZip(IO.Path.GetFullPath(folder), IO.Path.GetFullPath(folder)))
        Dim zipPath As String = Util.PackageLogsForSupport(folders)
        Console.WriteLine("Support package: " & zipPath)
        Console.WriteLine("SHA1: " & Encryption.ComputeHashSHA1(zipPath))
    End Sub
End Module
