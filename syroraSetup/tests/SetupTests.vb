Imports System.IO
Imports Xunit

Public Class SetupTests
    ''' <summary>
    ''' The two lines of the rights message are joined by a bare CR, which is how Meldung reads the
    ''' text back.
    ''' </summary>
    Private Const Rechte As String = "Benutzerrechte nicht ausreichend!" & vbCr & "Bitte als Administrator ausführen!"
    Private ReadOnly Windows As String = NeuerOrdner()
    ''' <summary>
    ''' The space in the temp path checks that setup copes with such a path. NeuerOrdner makes only
    ''' the parent, so the constructor creates this subfolder.
    ''' </summary>
    Private ReadOnly Temp As String = NeuerOrdner() & "/mit Leerzeichen"

    Public Sub New()
        Directory.CreateDirectory(Temp)
    End Sub

    <Fact>
    Public Sub SetupPrüftSchreibrechteUndJederKnopfTutSeineArbeit()
        Dim LG As String = NeuerOrdner()
        File.WriteAllText(LG & "/lg.xls", "alt")
        File.WriteAllText(LG & "/lg.xlsb", "altb")
        ' Backups of replaced LG files get a dot and today's date as yyyyMMdd appended.
        Dim Tag As String = "." & Format(Now, "yyyyMMdd")
        Dim Setup As Process = Starten(Programm(), Windows, Temp)

        Fenster("Frage")
        ' Before the question box shows, setup has written syrora.ini to windir with one section
        ' holding the setup time.
        Assert.Matches("^\[ZertifikatManager\]\r\nsetup=\d{4}-\d\d-\d\d - \d\d:\d\d:\d\d\r\n$", File.ReadAllText(Windows & "/syrora.ini"))
        Dim Box As String = Ausführen("pgrep", "-a xmessage")
        ' The box is an xmessage process, and its command line pairs each button label with the
        ' code it returns.
        Assert.Contains("ZM installieren:6,LG kopieren:7,Ende:2", Box)
        Assert.Contains("[Ablaufdatum:  31.12.2025]", Box)
        Assert.Contains("[Version:  2025.1]", Box)

        ' LG kopieren, abgebrochen
        Drücken("Frage", 1)
        Fenster("Speicherort syrora ListenGenerator")
        Ausführen("xdotool", "key Escape")
        Fenster("Frage")
        ' Escape in the save dialog leads back to the question box and leaves the LG folder
        ' unchanged.
        Assert.Equal({"lg.xls", "lg.xlsb"}, From Datei In Directory.GetFiles(LG) Order By Datei Select Path.GetFileName(Datei))

        ' LG kopieren
        Drücken("Frage", 1)
        Fenster("Speicherort syrora ListenGenerator")
        Ausführen("xdotool", "type --delay 20 " & LG & "/lg.xls")
        Ausführen("xdotool", "key Return")
        Fenster("Frage")
        ' The existing files are renamed with the date tag, and the new ones equal those unpacked
        ' to the temp folder.
        Assert.Equal("alt", File.ReadAllText(LG & "/lg.xls" & Tag))
        Assert.Equal("altb", File.ReadAllText(LG & "/lg.xlsb" & Tag))
        Assert.Equal(File.ReadAllText(Temp & "/ZertifikatManager/lg.xls"), File.ReadAllText(LG & "/lg.xls"))
        Assert.Equal(File.ReadAllText(Temp & "/ZertifikatManager/lg.xlsb"), File.ReadAllText(LG & "/lg.xlsb"))

        ' ZM installieren, Zertifikat.exe fehlt: the failed start is shown, then the process
        ' that did not start can't be waited for
        File.Move(Temp & "/ZertifikatManager/Zertifikat.exe", Temp & "/Zertifikat.exe")
        Drücken("Frage", 0)
        Assert.Equal("Cannot find the specified file", Meldung("Fehler"))
        Assert.Equal("Object reference not set to an instance of an object", Meldung("Fehler"))
        ' Moving the program back lets the next install start.
        File.Move(Temp & "/Zertifikat.exe", Temp & "/ZertifikatManager/Zertifikat.exe")

        ' ZM installieren, dann Ende
        Drücken("Frage", 0)
        Drücken("Frage", 2)
        Assert.True(Setup.WaitForExit(60000))
        ' The certificate program writes to the same output as setup. It gets the argument
        ' true|true and lists the three certificates unpacked beside it.
        Assert.Equal("Zertifikat.exe true|true" & vbLf & "  GlobalSignCodeSigning_2025.cer" & vbLf & "  GlobalSignRoot_2025.cer" & vbLf & "  syroraGmbH_2025.cer" & vbLf, Setup.StandardOutput.ReadToEnd())
        ' Ende removes the unpacked folder.
        Assert.False(Directory.Exists(Temp & "/ZertifikatManager"))
    End Sub

    <Fact>
    Public Sub OhneAdministratorrechteGeschiehtNichts()
        Dim Setup As Process = Starten(Programm(), Windows, Temp, "nobody")
        Assert.Equal(Rechte, Meldung("Information"))
        Assert.True(Setup.WaitForExit(60000))
        ' Without the rights, nothing is written to windir or to the temp folder.
        Assert.Empty(Directory.GetFileSystemEntries(Windows))
        Assert.Empty(Directory.GetFileSystemEntries(Temp))
    End Sub

    <Fact>
    Public Sub OhneSchreibbaresWindowsWirdNichtsEntpackt()
        ' A windir that does not exist also counts as missing rights, even for root, and nothing
        ' is unpacked.
        Dim Setup As Process = Starten(Programm(), Windows & "/fehlt", Temp)
        Assert.Equal(Rechte, Meldung("Information"))
        Assert.True(Setup.WaitForExit(60000))
        Assert.Empty(Directory.GetFileSystemEntries(Temp))
    End Sub

    <Fact>
    Public Sub DebugTxtZeigtZuerstDieAdminRechte()
        Dim Ordner As String = Programm()
        ' An empty Debug.txt beside the program makes setup show a box titled syroraSetup with the
        ' admin check before the rights message.
        File.WriteAllText(Ordner & "/Debug.txt", "")
        Dim Setup As Process = Starten(Ordner, Windows & "/fehlt", Temp)
        Assert.Equal("Admin-Rechte: 'true'", Meldung("syroraSetup"))
        Assert.Equal(Rechte, Meldung("Information"))
        Assert.True(Setup.WaitForExit(60000))
    End Sub
End Class
