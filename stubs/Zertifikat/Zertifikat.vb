' Stand-in for Zertifikat.exe, the separate certificate installer that setup starts for
' "ZM installieren": prints the argument it got and the certificates beside it, and ends.
Module Zertifikat
    Public Sub Main(ByVal Argumente() As String)
        Console.WriteLine("Zertifikat.exe " & String.Join(" ", Argumente))
        ' Setup joins the path of this program with "\", which is no separator here.
        Dim Ordner As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\", "/"))
        Dim Dateien() As String = IO.Directory.GetFiles(Ordner, "*.cer")
        Array.Sort(Dateien)
        For Each Datei As String In Dateien
            Console.WriteLine("  " & IO.Path.GetFileName(Datei))
        Next
    End Sub
End Module
