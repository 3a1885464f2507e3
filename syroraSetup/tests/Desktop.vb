Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Xunit

' All tests share one display: they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program and works its windows on the display as a person would, with xdotool,
''' xwininfo and xclip.
''' </summary>
Friend Module Desktop

    Friend Function Ausführen(ByVal Programm As String, ByVal Argumente As String) As String
        Dim Info As New ProcessStartInfo(Programm, Argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Prozess As Process = Process.Start(Info)
            Dim Ausgabe As String = Prozess.StandardOutput.ReadToEnd()
            Prozess.WaitForExit()
            Return Ausgabe
        End Using
    End Function

    ''' <summary>
    ''' A new folder that every user may read and write.
    ''' </summary>
    Friend Function NeuerOrdner() As String
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Ordner)
        Ausführen("chmod", "777 " & Ordner)
        Return Ordner
    End Function

    ''' <summary>
    ''' Copies syroraSetup.exe with what it needs into a new folder that every user may read.
    ''' </summary>
    Friend Function Programm() As String
        Dim Ordner As String = NeuerOrdner()
        For Each Datei As String In {"syroraSetup.exe", "syroraSetup.INI.dll", "libkernel32.so", "libuser32.so"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Datei), Path.Combine(Ordner, Datei))
        Next
        Return Ordner
    End Function

    Friend Function Starten(ByVal Ordner As String, ByVal Windows As String, ByVal Temp As String, Optional ByVal Benutzer As String = "root") As Process
        Dim Info As New ProcessStartInfo("runuser", "-u " & Benutzer & " -- env windir=" & Windows & " TMPDIR=""" & Temp & """ mono " & Ordner & "/syroraSetup.exe")
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Return Process.Start(Info)
    End Function

    Private Function Sichtbar(ByVal Titel As String) As String
        Return Ausführen("xdotool", "search --onlyvisible --name ""^" & Titel & "$""").Trim()
    End Function

    ''' <summary>
    ''' Waits for a visible window with this title and gives it the focus.
    ''' </summary>
    Friend Function Fenster(ByVal Titel As String) As String
        For Versuch As Integer = 1 To 300
            Dim Ids As String = Sichtbar(Titel)
            If Ids <> "" Then
                Thread.Sleep(500)
                Dim Id As String = Ids.Split(ControlChars.Lf)(0)
                Ausführen("xdotool", "windowactivate --sync " & Id)
                Return Id
            End If
            Thread.Sleep(200)
        Next
        Throw New TimeoutException("Kein Fenster " & Titel)
    End Function

    ''' <summary>
    ''' Presses a button of the box with this title, counted from the left from 0, and returns
    ''' once the box is gone, so that a box of the same title found later is the next one.
    ''' </summary>
    Friend Sub Drücken(ByVal Titel As String, ByVal Nummer As Integer)
        Dim Baum As String = Ausführen("xwininfo", "-tree -id " & Fenster(Titel))
        ' The buttons are the child windows in the lowest row.
        Dim Kinder = From Treffer As Match In Regex.Matches(Baum, "(0x[0-9a-f]+) \(has no name\): \(\)\s+\d+x\d+\+(-?\d+)\+(-?\d+)")
                     Select Id = Treffer.Groups(1).Value, X = CInt(Treffer.Groups(2).Value), Y = CInt(Treffer.Groups(3).Value)
        Dim Knöpfe = (From Kind In Kinder Where Kind.Y = Kinder.Max(Function(K) K.Y) Order By Kind.X).ToList()
        Ausführen("xdotool", "mousemove --window " & Knöpfe(Nummer).Id & " 5 5 click 1")
        While Sichtbar(Titel) <> ""
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' Copies the text of the message box with this title (Ctrl+C), closes it and returns the
    ''' message from that text.
    ''' </summary>
    Friend Function Meldung(ByVal Titel As String) As String
        Fenster(Titel)
        Ausführen("xdotool", "key ctrl+c")
        Thread.Sleep(500)
        Dim Text As String = Ausführen("xclip", "-o -selection clipboard")
        Ausführen("xdotool", "key Return")
        Return Text.Split({"---------------------------"}, StringSplitOptions.None)(2).Trim()
    End Function
End Module
