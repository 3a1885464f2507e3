' Entry point of the setup: checks for administrator rights, confirms that it can write into the
' Windows folder, unpacks the payload through Form1, then loops on a three-button menu. The public
' module fields hold the names and paths shared with Form1. PfadWindows and PfadTmp must be set in
' main before Form1 is shown, since Form1 builds every path from them. nBox turns the pressed
' button into 1 (run the certificate installer), 2 (copy the spreadsheet files) or 0 (end), and
' main repeats until it gets 0, then removes the temp product folder.
Imports System
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Principal '  Für WindowsIdentity- und WindowsPrincipal-Klasse
Module Modul_Start
    Public HerstellerName As String = "syrora"
    Public ProduktName As String = "ZertifikatManager"
    ''' <summary>
    ''' The assembly's major version serves as the year in file names and menu text; a major version
    ''' of 25 would give names ending in _25.
    ''' </summary>
    Public ProductYear As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString
    Public PrgrammName As String = HerstellerName & " " & ProduktName
    ''' <summary>
    ''' Taken once at start-up, this time stamp is the probe value written to and read back from the
    ''' INI file in main.
    ''' </summary>
    Public DatumZeit As String = DateTime.Now.ToString("yyyy-MM-dd") & " - " & DateTime.Now.ToString("HH:mm:ss")
    Public PfadWindows As String
    Public PfadTmp As String
    ''' <summary>
    ''' Accumulates one line per folder, with the label and path separated by tabs; Form1 adds to it
    ''' as well.
    ''' </summary>
    Public MsgString As String = ""
    <STAThread()> _
    Public Sub main()
        ' A runtime error, such as a failed copy or process start, is shown with its description
        ' below, and then the next statement runs.
        On Error GoTo Fehler
        ' Becomes True only when a Debug.txt lies next to the executable, which then shows the
        ' result of the admin check.
        Dim Debug As Boolean = False
        Dim AdminRechte As String
        Dim REG As New INIRegistry
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'Debuggen starten?
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\" & "Debug.txt") = True Then Debug = True
        Dim objIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim objPrincipal As New WindowsPrincipal(objIdentity)
        ' Feststellen, ob der Benutzer ein Administrator ist
        AdminRechte = objPrincipal.IsInRole(WindowsBuiltInRole.Administrator).ToString
        ' The Boolean's text is lowercased so it can be compared with "false" below regardless of
        ' case.
        AdminRechte = LCase(AdminRechte)
        '-------------------------------------------------------------------------------------------------------------------------------------------
        If Debug = True Then
            MsgBox("Admin-Rechte: '" & AdminRechte & "'")
        End If
        ' A non-admin gets only this message; nothing is written and main ends.
        If AdminRechte = LCase("False") Then
            MsgBox("Benutzerrechte nicht ausreichend!" & vbCr & "Bitte als Administrator ausführen!", MsgBoxStyle.Information, "Information")
        Else
            Dim INI As New INIDatei("")
            PfadWindows = Environment.GetEnvironmentVariable("windir")
            ' A trailing separator is stripped so later joins use exactly one backslash; for
            ' example, a 12-character value ending in "\" becomes 11 characters.
            If Right(PfadWindows, 1) = "\" Then PfadWindows = Left(PfadWindows, Len(PfadWindows) - 1)
            MsgString = MsgString & vbNewLine & "Windows Ordner:" & vbTab & vbTab & PfadWindows
            PfadTmp = System.IO.Path.GetTempPath
            ' GetTempPath returns a path ending in a backslash, so this shortens it by one
            ' character.
            If Right(PfadTmp, 1) = "\" Then PfadTmp = Left(PfadTmp, Len(PfadTmp) - 1)
            MsgString = MsgString & vbNewLine & "Temporär Ordner:" & vbTab & vbTab & PfadTmp
            INI.Pfad = PfadWindows & "\" & HerstellerName & ".ini"
            ' This is a write test: the time stamp is stored in an INI file in the Windows folder
            ' and read back, and a different value is treated as missing rights.
            INI.WertSchreiben(ProduktName, "setup", DatumZeit)
            If INI.WertLesen(ProduktName, "setup", "", 1024) <> DatumZeit Then
                MsgBox("Benutzerrechte nicht ausreichend!" & vbCr & "Bitte als Administrator ausführen!", MsgBoxStyle.Information, "Information")
            Else
                '-------------------------------------------------------------------------------------------------------------------------------------------
                'LOADING ERMITTELN
                Dim FRM1 As New Form1
                ' ShowDialog blocks until Form1 closes itself after unpacking, so Version.ini
                ' exists when INI2 reads it next.
                FRM1.ShowDialog()
                '-------------------------------------------------------------------------------------------------------------------------------------------
                Dim INI2 As New INIDatei(PfadTmp & "\" & ProduktName & "\Version.ini")
                Dim MsgTxt As String = ""
                ' Starting at -1 makes the menu loop run at least once.
                Dim nValue As Integer = -1
                ' The expiry date and LG version come from the Version section of the extracted
                ' Version.ini.
                MsgTxt = "  ZM: Zertifikat Manager   [Ablaufdatum:  " & INI2.WertLesen("Version", "Zertifikat", "", 1024) & "]" & _
                                            vbNewLine & "  ¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯" & _
                                            vbNewLine & "  - GlobalSign Root " & ProductYear & _
                                            vbNewLine & "  - GlobalSign CodeSigning " & ProductYear & _
                                            vbNewLine & "  - syrora GmbH " & ProductYear & _
                                            vbNewLine & "  " & _
                                            vbNewLine & "  " & _
                                            vbNewLine & "  LG: syrora ListenGenerator Runtime   [Version:  " & INI2.WertLesen("Version", "LG", "", 1024) & "]" & _
                                            vbNewLine & "¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯" & _
                                            vbNewLine & "  - lg.xls" & _
                                            vbNewLine & "  - lg.xlsb" & _
                                            vbNewLine & "  "
                '-------------------------------------------------------------------------------------------------------------------------------------------
                While nValue <> 0
                    ' A result of 1 runs the installer, 2 copies the spreadsheets, and anything
                    ' else leaves the loop.
                    nValue = nBox(MsgTxt)
                    If nValue = 1 Then
                        '-------------------------------------------------------------------------------------------------------------------------------------------
                        Dim startInfo As System.Diagnostics.ProcessStartInfo
                        startInfo = New System.Diagnostics.ProcessStartInfo
                        ' FileName is taken as one file name, spaces included, so it needs no
                        ' quotes. The argument is passed as one quoted string.
                        startInfo.FileName = PfadTmp & "\" & ProduktName & "\" & "Zertifikat.exe"
                        ' Zertifikat.exe receives the single token true|true, wrapped in quotes.
                        startInfo.Arguments = """" & "true" & "|" & "true" & """"
                        startInfo.WindowStyle = ProcessWindowStyle.Normal
                        Dim myVBProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
                        ' Waiting for exit keeps the menu hidden while the installer runs; the
                        ' pause afterwards delays its return.
                        myVBProcess.WaitForExit()
                        System.Threading.Thread.Sleep(2000)
                        '-------------------------------------------------------------------------------------------------------------------------------------------
                    ElseIf nValue = 2 Then
                        '-------------------------------------------------------------------------------------------------------------------------------------------
                        Dim objNewFile As New SaveFileDialog
                        objNewFile.Filter = "syrora ListenGenerator|lg.xls"
                        objNewFile.Title = "Speicherort syrora ListenGenerator"
                        ' CheckFileExists limits the choice to an existing lg.xls, and with
                        ' OverwritePrompt off no overwrite question is asked.
                        objNewFile.CheckFileExists = True
                        objNewFile.CheckPathExists = True
                        objNewFile.OverwritePrompt = False
                        ' The dialog result is not checked; on cancel FileName stays empty, and
                        ' the Trim test below skips the copy.
                        objNewFile.ShowDialog()
                        If objNewFile.FileName.Trim <> "" Then
                            If System.IO.File.Exists(objNewFile.FileName.Trim) = True And System.IO.File.Exists(PfadTmp & "\" & ProduktName & "\" & "lg.xls") = True Then
                                ' The current file is first renamed with a yyyyMMdd suffix. If a
                                ' backup with today's suffix already exists, the rename is skipped
                                ' and the file is simply overwritten, so only the first version of
                                ' the day is kept.
                                If System.IO.File.Exists(objNewFile.FileName.Trim & "." & Format(Now, "yyyyMMdd")) = False Then
                                    System.IO.File.Move(objNewFile.FileName.Trim, objNewFile.FileName.Trim & "." & Format(Now, "yyyyMMdd"))
                                End If
                                System.IO.File.Copy(PfadTmp & "\" & ProduktName & "\lg.xls", objNewFile.FileName.Trim, True)
                            End If
                            ' Appending "b" to the chosen path gives the lg.xlsb beside it, which
                            ' is backed up and replaced by the same rule, but only if it already
                            ' exists there.
                            If System.IO.File.Exists(objNewFile.FileName.Trim & "b") = True And System.IO.File.Exists(PfadTmp & "\" & ProduktName & "\" & "lg.xlsb") = True Then
                                If System.IO.File.Exists(objNewFile.FileName.Trim & "b." & Format(Now, "yyyyMMdd")) = False Then
                                    System.IO.File.Move(objNewFile.FileName.Trim & "b", objNewFile.FileName.Trim & "b." & Format(Now, "yyyyMMdd"))
                                End If
                                System.IO.File.Copy(PfadTmp & "\" & ProduktName & "\lg.xlsb", objNewFile.FileName.Trim & "b", True)
                            End If
                        End If
                        '-------------------------------------------------------------------------------------------------------------------------------------------
                    Else
                        Exit While
                    End If
                End While
                ' The temp folder and its contents are deleted only while lg.xls is still in it.
                If System.IO.Directory.Exists(PfadTmp & "\" & ProduktName) = True Then
                    If System.IO.File.Exists(PfadTmp & "\" & ProduktName & "\" & "lg.xls") = True Then
                        System.IO.Directory.Delete(PfadTmp & "\" & ProduktName, True)
                    End If
                End If
            End If
        End If
        Exit Sub
Fehler:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Fehler")
        Resume Next
    End Sub
    ''' <summary>
    ''' Maps the button pressed in the custom box to main's loop codes: IDYES or IDOKONLY give 1,
    ''' IDNO gives 2, IDCANCEL gives 0. Any other id leaves nValue at its default 0, which also ends
    ''' main's loop.
    ''' </summary>
    Public Function nBox(ByVal nString As String) As Integer
        Dim CMB As New CustomMessageBoxAPI
        Dim wbuttonid As Integer
        Dim nValue As Integer
        '-------------------------------------------------------------------------------------------------------------------------------------------
        wbuttonid = CMB.MyMessageBox(0, nString, "Frage", "ZM installieren", "LG kopieren", "Ende", CustomMessageBoxAPI.CoolBoxIcon.Question)
        If wbuttonid = CustomMessageBoxAPI.IDYES Or wbuttonid = CustomMessageBoxAPI.IDOKONLY Then
            nValue = 1
        ElseIf wbuttonid = CustomMessageBoxAPI.IDNO Then
            nValue = 2
        ElseIf wbuttonid = CustomMessageBoxAPI.IDCANCEL Then
            nValue = 0
        End If
        Return nValue
    End Function
End Module
