''' <summary>
''' Unpacks embedded resources into a product folder under the temp path the first time the form is
''' activated, then closes itself. Form1_Load stretches HG over the whole form, and Form1_Activated
''' does all the work on the UI thread. For each file it updates Label1, advances ProgressBar1 and
''' pumps messages so the step is drawn. It relies on PfadTmp, PfadWindows and ProduktName being set
''' by main beforehand, and it appends the state of each system-folder copy to the shared MsgString.
''' main stays blocked in ShowDialog until Me.Close, then reads the extracted Version.ini and runs
''' or copies the extracted files.
''' </summary>
Public Class Form1
    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Switching windows raises Activated again while DoEvents runs below, so the steps run once.
        RemoveHandler Me.Activated, AddressOf Form1_Activated
        ' The window is made visible first so it is painted while the synchronous steps below keep
        ' the UI thread busy.
        Me.Visible = True
        ' Eleven steps follow and each adds one, so the bar reaches exactly Maximum on the last
        ' step; adding a step without raising this would push Value past Maximum, which throws.
        Me.ProgressBar1.Maximum = 11
        Me.ProgressBar1.Value = 0
        ' Without DoEvents no repaint happens until the handler returns, so the label and bar
        ' would not visibly change between steps.
        Application.DoEvents()

        ' Every WriteAllBytes below targets this folder and fails if it does not exist.
        If System.IO.Directory.Exists(PfadTmp & "\" & ProduktName) = False Then
            System.IO.Directory.CreateDirectory(PfadTmp & "\" & ProduktName)
        End If


#Region "msvbvm50.dll"
        Label1.Text = "registriere: " & LCase("system32\msvbvm50.dll")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        ' The runtime DLL is copied into a system folder only if the folder exists and holds no
        ' file of that name; an existing file is left untouched and logged as (act), a written one
        ' as (new).
        If System.IO.Directory.Exists(PfadWindows & "\system32") = True Then
            MsgString = MsgString & vbNewLine & "System32 Ordner:" & vbTab & vbTab & PfadWindows & "\system32"
            If System.IO.File.Exists(PfadWindows & "\system32\msvbvm50.dll") = False Then
                IO.File.WriteAllBytes(PfadWindows & "\system32\msvbvm50.dll", My.Resources.RES_program.msvbvm50)
                MsgString = MsgString & " (new)"
            Else
                MsgString = MsgString & " (act)"
            End If
        End If
        Label1.Text = "registriere: " & LCase("SysWOW64\msvbvm50.dll")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        ' SysWOW64 exists only on 64-bit Windows, so on 32-bit systems this block adds nothing to
        ' MsgString.
        If System.IO.Directory.Exists(PfadWindows & "\SysWOW64") = True Then
            MsgString = MsgString & vbNewLine & "SysWOW64 Ordner:" & vbTab & vbTab & PfadWindows & "\SysWOW64"
            If System.IO.File.Exists(PfadWindows & "\SysWOW64\msvbvm50.dll") = False Then
                System.IO.File.WriteAllBytes(PfadWindows & "\SysWOW64\msvbvm50.dll", My.Resources.RES_program.msvbvm50)
                MsgString = MsgString & " (new)"
            Else
                MsgString = MsgString & " (act)"
            End If
        End If
#End Region

        Label1.Text = "prüfe: " & LCase("GlobalSignRoot_" & ProductYear & ".cer")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        ' Unlike the DLL, each temp file is written unconditionally, so a leftover from an earlier
        ' run is replaced by the embedded bytes.
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\GlobalSignRoot_" & ProductYear & ".cer", My.Resources.RES_program.GlobalSignRoot_2025)

        Label1.Text = "prüfe: " & LCase("GlobalSignCodeSigning_" & ProductYear & ".cer")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\GlobalSignCodeSigning_" & ProductYear & ".cer", My.Resources.RES_program.GlobalSignCodeSigning_2025)

        Label1.Text = "prüfe: " & LCase("syroraGmbH_" & ProductYear & ".cer")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\syroraGmbH_" & ProductYear & ".cer", My.Resources.RES_program.syroraGmbH_2025)

        Label1.Text = "prüfe: " & LCase("certmgr.exe")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\certmgr.exe", My.Resources.RES_program.certmgr)

        Label1.Text = "prüfe: " & LCase("Zertifikat.exe")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\Zertifikat.exe", My.Resources.RES_program.Zertifikat)

        Label1.Text = "prüfe: " & LCase("lg.xls")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\lg.xls", My.Resources.RES_program.lgXLS)

        Label1.Text = "prüfe: " & LCase("lg.xlsb")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        ' lg.xlsb is placed beside lg.xls because main copies the pair together to the folder the
        ' user picks.
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\lg.xlsb", My.Resources.RES_program.lgXLSB)

        Label1.Text = "prüfe: " & LCase("Version.ini")
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        ' main reads this file after ShowDialog returns to fill the expiry date and version into
        ' its menu text.
        System.IO.File.WriteAllBytes(PfadTmp & "\" & ProduktName & "\Version.ini", My.Resources.RES_program.Version)

        Label1.Text = "starte Setup ..."
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()
        ' The pause keeps the final message on screen before the window closes.
        System.Threading.Thread.Sleep(2000)

        ' Closing ends the ShowDialog call in main, which then continues.
        Me.Close()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' HG is anchored at the top-left corner and sized to the form, so it covers the whole
        ' client area.
        Me.HG.Left = 0
        Me.HG.Top = 0
        Me.HG.Width = Me.Width
        Me.HG.Height = Me.Height
    End Sub
End Class
