Public Class INIDatei
    Public Pfad As String

    ' Deklaration der Windows-API-Funktion 
    ' GetPrivateProfileString
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ' Deklaration der Windows-API-Funktion 
    ' WritePrivateProfileString
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ' Deklaration der Windows-API-Funktion
    ' WritePrivateProfileString
    ' Das Löschen von Sektionen oder des Inhalts von Sektionen
    Private Declare Function DeletePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal Section As String, ByVal NoKey As Integer, ByVal NoSetting As Integer, ByVal FileName As String) As Integer

    ' Deklaration der Windows-API-Funktion
    ' WritePrivateProfileString
    ' Das Löschen eines Schlüssels
    Private Declare Function DeletePrivateProfileKey Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal Section As String, ByVal Key As String, ByVal NoSetting As Integer, ByVal FileName As String) As Integer

    Public Sub New(ByVal Pfad_der_ini As String)
        ' Übernahme des Pfads der INI-Datei als Wert der Klassenvariable
        Pfad = Pfad_der_ini
    End Sub

    Public Function WertLesen(ByVal Sektion As String, ByVal Schlüssel As String, Optional ByVal Standardwert As String = "", Optional ByVal BufferSize As Integer = 1024) As String
        Dim Zeichenfolge As String
        Dim ZeichenfolgeLänge As Integer
        Dim Rückgabewert As String

        ' Initialisieren der Rückgabe mit Leerstring
        Rückgabewert = ""

        ' Wenn die Klassenvariable Pfad mit einem Leerstring belegt ist,
        ' so ist dies Abbruchbedingung
        If Pfad = "" Then
            Return Rückgabewert
        End If

        ' Abbruch, wenn die INI-Datei nicht vorhanden ist
        If Not System.IO.File.Exists(Pfad) Then
            Return Rückgabewert
        End If

        ' Zeichenfolge auf Basis der erwarteten Stringlänge "bilden".
        ' Leerzeichen sind unerläßlich, denn mit diesen wird der
        ' ReturnString-Parameter für DLL-Funktion gebildet
        Zeichenfolge = Space(BufferSize)
        ' The API writes into the string's own memory, so it must already hold BufferSize
        ' characters. The return is the copied length without terminator, e.g. value "abc" gives
        ' 3. Longer values are cut to BufferSize minus 1.
        ZeichenfolgeLänge = GetPrivateProfileString(Sektion, Schlüssel, Standardwert, Zeichenfolge, BufferSize, Pfad)

        ' Extrahieren des Ergebnisstrings aus Parameter der Rückgabezeichenfolge
        ' der Windows-API-Funktion 
        Rückgabewert = Left(Zeichenfolge, ZeichenfolgeLänge)

        ' Rückgabewert 
        WertLesen = Rückgabewert
    End Function

    Public Function WertSchreiben(ByVal Sektion As String, ByVal Schlüssel As String, ByVal Wert As String) As Boolean

        ' Wenn die Klassenvariable Pfad mit einem Leerstring belegt ist,
        ' so ist dies Abbruchbedingung
        If Pfad = "" Then
            ' Leaving here returns False.
            Exit Function
        End If

        ' Ausführen der Windows-API-Funktion
        ' und verpacken des Ergebnisses in die
        ' Rückgabe der Methode WertSchreiben
        WertSchreiben = (WritePrivateProfileString(Sektion, Schlüssel, Wert, Pfad) <> 0)
    End Function

    Public Function SchlüsselLöschen(ByVal Sektion As String, ByVal Schlüssel As String) As Boolean

        ' Wenn die Klassenvariable Pfad mit einem Leerstring belegt ist,
        ' so ist dies Abbruchbedingung
        If Pfad = "" Then
            Exit Function
        End If

        ' Ausführen der Windows-API-Funktion
        ' und verpacken des Ergebnisses in die
        ' Rückgabe der Methode SchlüsselLöschen
        SchlüsselLöschen = (DeletePrivateProfileKey(Sektion, Schlüssel, 0, Pfad) <> 0)
    End Function

    Public Function SektionLöschen(ByVal Sektion As String) As Boolean

        ' Wenn die Klassenvariable Pfad mit einem Leerstring belegt ist,
        ' so ist dies Abbruchbedingung
        If Pfad = "" Then
            Exit Function
        End If

        ' Ausführen der Windows-API-Funktion
        ' und verpacken des Ergebnisses in die
        ' Rückgabe der Methode SektionLöschen
        SektionLöschen = (DeletePrivateProfileSection(Sektion, 0, 0, Pfad) <> 0)
    End Function

    ''' <summary>
    ''' Errors are swallowed, so success is judged only by whether the target exists afterwards.
    ''' </summary>
    Public Function BackupAnlegen(ByVal ZielDatei As String) As Boolean

        ' Wenn die Klassenvariable Pfad mit einem Leerstring belegt ist,
        ' so ist dies Abbruchbedingung
        If Pfad = "" Then
            Exit Function
        End If

        ' Fehlerbehandlung
        On Error Resume Next

        ' Existiert eine Zieldatei, so diese löschen (ggfs. überschreiben)
        If Dir(ZielDatei) <> "" Then
            Call Kill(ZielDatei)
        End If

        ' If an old copy could not be removed, this returns False rather than reporting it as a
        ' new backup.
        If Dir(ZielDatei) <> "" Then
            ' Abbruch, wenn sich die Datei nicht hat löschen lassen
            Exit Function
        End If

        ' Die gültige Datei kopieren
        Call FileCopy(Pfad, ZielDatei)

        ' Rückgabe der Funktion
        If Dir(ZielDatei) <> "" Then
            BackupAnlegen = True
        End If
    End Function

    Public Function DateiLöschen() As Boolean

        ' Wenn die Klassenvariable Pfad mit einem Leerstring belegt ist,
        ' so ist dies Abbruchbedingung
        If Pfad = "" Then
            Exit Function
        End If

        ' Fehlerbehandlung für den Fall, 
        ' dass der Pfad fehlerhaft ist
        On Error Resume Next

        ' ggfs. die vorhandene Datei löschen
        If Dir(Pfad) <> "" Then
            Call Kill(Pfad)
        End If

        ' Also True when the file never existed.
        If (Dir(Pfad) = "") Then
            DateiLöschen = True
        End If
    End Function
End Class
