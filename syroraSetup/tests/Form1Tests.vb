Imports System.IO
Imports Xunit

Public Class Form1Tests

    <Fact>
    Public Sub Form1LegtAlleDateienAbUndLässtEineVorhandeneBibliothekStehen()
        ' One fresh folder serves as both temp and the parent of the Windows tree, and only
        ' SysWOW64 holds an old msvbvm50.dll.
        Dim Ordner As String = NeuerOrdner()
        Directory.CreateDirectory(Ordner & "/Windows/system32")
        Directory.CreateDirectory(Ordner & "/Windows/SysWOW64")
        File.WriteAllText(Ordner & "/Windows/SysWOW64/msvbvm50.dll", "alt")
        PfadWindows = Ordner & "/Windows"
        PfadTmp = Ordner
        Using Formular As New Form1
            Formular.ShowDialog()
        End Using
        ' Sorting by the lower-cased path puts certmgr.exe before the GlobalSign files. All paths
        ' share one folder, so only the names decide the order.
        Dim Dateien = From Datei In Directory.GetFiles(Ordner & "/ZertifikatManager") Order By LCase(Datei) Select Path.GetFileName(Datei)
        Assert.Equal({"certmgr.exe", "GlobalSignCodeSigning_2025.cer", "GlobalSignRoot_2025.cer", "lg.xls", "lg.xlsb", "syroraGmbH_2025.cer", "Version.ini", "Zertifikat.exe"}, Dateien)
        ' system32 gets the library from the resources, while the file already in SysWOW64 keeps
        ' its text.
        Assert.Equal(Global.syrora.Setup.My.Resources.RES_program.msvbvm50, File.ReadAllBytes(Ordner & "/Windows/system32/msvbvm50.dll"))
        Assert.Equal("alt", File.ReadAllText(Ordner & "/Windows/SysWOW64/msvbvm50.dll"))
    End Sub

    <Fact>
    Public Sub Form1ArbeitetNachEinemFensterwechselNichtNochmal()
        PfadWindows = NeuerOrdner()
        PfadTmp = NeuerOrdner()
        Dim Schritte As New List(Of String)
        Using Formular As New Form1, Andere As New Form
            ' In the third step the user switches to another window and back.
            AddHandler Formular.Label1.TextChanged, Sub()
                                                        Schritte.Add(Formular.Label1.Text)
                                                        If Schritte.Count = 3 Then
                                                            Andere.Show()
                                                            ' DoEvents, a pause and DoEvents again let the other
                                                            ' form show and take the focus before Formular is
                                                            ' activated again. All of this runs on the UI thread
                                                            ' inside ShowDialog.
                                                            Application.DoEvents()
                                                            Threading.Thread.Sleep(500)
                                                            Application.DoEvents()
                                                            Formular.Activate()
                                                        End If
                                                    End Sub
            Formular.ShowDialog()
        End Using
        ' The label must change exactly eleven times, so work started again by the activation
        ' would fail this check.
        Assert.Equal(11, Schritte.Count)
    End Sub
End Class
