Imports System.Threading.Tasks
Imports Xunit

''' <summary>
''' MyMessageBox blocks until a button is pressed, so the press runs on another thread. Index 1 is
''' the second button from the left, and the box answers it with IDNO.
''' </summary>
Public Class CustomMessageBoxAPITests

    <Fact>
    Public Sub MyMessageBoxGibtDieIdDesGedrücktenKnopfs()
        Dim Box As New CustomMessageBoxAPI
        Dim Text As String = vbNewLine & "  ZM: Zertifikat Manager" & vbNewLine & "  ¯¯¯¯¯¯¯¯¯¯" & vbNewLine & "  - lg.xls (für Geräte)"
        Dim Knopf As Task = Task.Run(Sub() Drücken("Frage", 1))
        Assert.Equal(CustomMessageBoxAPI.IDNO, Box.MyMessageBox(0, Text, "Frage", "ZM installieren", "LG kopieren", "Ende", CustomMessageBoxAPI.CoolBoxIcon.Question))
        Knopf.Wait()
        Knopf = Task.Run(Sub() Drücken("Hinweis", 0))
        ' A box with a single button returns IDOKONLY.
        Assert.Equal(CustomMessageBoxAPI.IDOKONLY, Box.MyMessageBox(0, "Fertig", "Hinweis", "Weiter"))
        Knopf.Wait()
    End Sub
End Class
