Imports System.IO
Imports Xunit

Public Class INIDateiTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder and starts
    ''' without an INI file.
    ''' </summary>
    Private ReadOnly Pfad As String = Path.Combine(NeuerOrdner(), "syrora.ini")

    <Fact>
    Public Sub LeererPfadUndFehlendeDateiWerdenAbgewiesen()
        ' With an empty path every change reports False, and reading gives an empty result even
        ' when a default is passed.
        Dim INI As New INIDatei("")
        Assert.False(INI.WertSchreiben("Sektion", "Schlüssel", "Wert"))
        Assert.False(INI.SchlüsselLöschen("Sektion", "Schlüssel"))
        Assert.False(INI.SektionLöschen("Sektion"))
        Assert.False(INI.BackupAnlegen(Pfad))
        Assert.False(INI.DateiLöschen())
        Assert.Equal("", INI.WertLesen("Sektion", "Schlüssel", "Standard"))
        ' Eine fehlende Datei gibt "" zurück, nicht den Standardwert.
        Assert.Equal("", New INIDatei(Pfad).WertLesen("Sektion", "Schlüssel", "Standard"))
        ' Reading a missing file does not create it.
        Assert.False(File.Exists(Pfad))
    End Sub

    <Fact>
    Public Sub WertSchreibenErsetztUndWertLesenLiestZurück()
        Dim INI As New INIDatei(Pfad)
        Assert.True(INI.WertSchreiben("ZertifikatManager", "setup", "alt"))
        ' Section and key are matched without regard to case, so this write replaces the first
        ' value instead of adding a second key.
        Assert.True(INI.WertSchreiben("zertifikatmanager", "SETUP", "2025-12-01 - 10:00:00"))
        Assert.Equal("2025-12-01 - 10:00:00", INI.WertLesen("ZertifikatManager", "setup"))
        Assert.Equal("Standard", INI.WertLesen("ZertifikatManager", "fehlt", "Standard"))
        ' Der Wert wird bei BufferSize - 1 Zeichen abgeschnitten.
        Assert.Equal("2025", INI.WertLesen("ZertifikatManager", "setup", "", 5))
    End Sub

    <Fact>
    Public Sub SchlüsselLöschenEntferntNurDenSchlüssel()
        Dim INI As New INIDatei(Pfad)
        INI.WertSchreiben("Version", "LG", "2025.1")
        INI.WertSchreiben("Version", "Zertifikat", "31.12.2025")
        Assert.True(INI.SchlüsselLöschen("Version", "LG"))
        ' The check covers the whole file text, so the key name is gone as well, not only its
        ' value.
        Assert.DoesNotContain("LG", File.ReadAllText(Pfad))
        Assert.Equal("31.12.2025", INI.WertLesen("Version", "Zertifikat"))
    End Sub

    <Fact>
    Public Sub SektionLöschenEntferntAlleSchlüsselDerSektion()
        Dim INI As New INIDatei(Pfad)
        INI.WertSchreiben("Version", "LG", "2025.1")
        INI.WertSchreiben("Version", "Zertifikat", "31.12.2025")
        INI.WertSchreiben("ZertifikatManager", "setup", "heute")
        Assert.True(INI.SektionLöschen("Version"))
        ' The remaining section is written as a header line and a key=value line, each ended by
        ' CRLF, with no blank line and no trace of the deleted section.
        Assert.Equal("[ZertifikatManager]" & vbCrLf & "setup=heute" & vbCrLf, File.ReadAllText(Pfad))
    End Sub

    <Fact>
    Public Sub BackupAnlegenErsetztEineAlteKopie()
        Dim INI As New INIDatei(Pfad)
        INI.WertSchreiben("Version", "LG", "2025.1")
        File.WriteAllText(Pfad & ".bak", "alt")
        ' An existing backup is overwritten, and the copy then has the same text as the INI file.
        Assert.True(INI.BackupAnlegen(Pfad & ".bak"))
        Assert.Equal(File.ReadAllText(Pfad), File.ReadAllText(Pfad & ".bak"))
    End Sub

    <Fact>
    Public Sub DateiLöschenIstAuchOhneDateiErfolgreich()
        Dim INI As New INIDatei(Pfad)
        INI.WertSchreiben("Version", "LG", "2025.1")
        Assert.True(INI.DateiLöschen())
        Assert.False(File.Exists(Pfad))
        ' Deleting again when no file is left still reports True.
        Assert.True(INI.DateiLöschen())
    End Sub
End Class
