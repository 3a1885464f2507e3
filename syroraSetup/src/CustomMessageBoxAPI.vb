Public Class CustomMessageBoxAPI

    Private WH_CBT As Integer
    Private HCBT_ACTIVATE As Integer
    Private hHook As Integer
    Private m_Caption1 As String
    Private m_Caption2 As String
    Private m_Caption3 As String
    Private m_hWnd As Long
    ' Keeps the hook delegate alive while the box is shown, so that it is not collected.
    Private Shared m_HookProc As CallBack

    Private Const MB_OK As Integer = &H0
    Private Const MB_YESNOCANCEL As Integer = &H3
    Private Const MB_YESNO As Integer = &H4
    Private Const MB_TOPMOST As Integer = &H1000

    Private Delegate Function CallBack(ByVal uMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Declare Function MessageBox Lib "user32" Alias "MessageBoxA" (ByVal hwnd As Integer, ByVal lpText As String, ByVal lpCaption As String, ByVal wType As Integer) As Integer
    Private Declare Function SetDlgItemText Lib "user32" Alias "SetDlgItemTextA" (ByVal hDlg As Integer, ByVal nIDDlgItem As Integer, ByVal lpString As String) As Integer
    Private Declare Function SetWindowsHookEx Lib "user32" Alias "SetWindowsHookExA" (ByVal idHook As Integer, ByVal lpfn As CallBack, ByVal hmod As Integer, ByVal dwThreadId As Integer) As Integer
    Private Declare Function GetCurrentThreadId Lib "kernel32" () As Integer
    Private Declare Function UnhookWindowsHookEx Lib "user32" (ByVal hHook As Integer) As Integer

    'IDs der Buttons einer MessageBox
    Public Shared IDOKONLY As Integer = 1
    Public Shared IDYES As Integer = 6
    Public Shared IDNO As Integer = 7
    Public Shared IDCANCEL As Integer = 2

    ''' <summary>
    ''' These are ORed into the style; 0 shows no icon.
    ''' </summary>
    Public Enum CoolBoxIcon
        Critical = &H10
        Question = &H20
        Exclamation = &H30
        Information = &H40
    End Enum

    ''' <summary>
    ''' Both Win32 values are 5: the CBT hook type and the activate code.
    ''' </summary>
    Public Sub New()
        WH_CBT = 5
        HCBT_ACTIVATE = 5
    End Sub

    Public Function MyMessageBox(
        ByVal hWnd As Integer,
        ByVal nText As String,
        ByVal nTitle As String,
        ByVal nButton1 As String,
        Optional ByVal nButton2 As String = "",
        Optional ByVal nButton3 As String = "",
        Optional ByVal nSymbol As CoolBoxIcon = 0) As Integer

        'Übergeben der Buttonbeschriftungen (Captions)
        'an die CallbackFunktion
        m_Caption1 = nButton1
        m_Caption2 = nButton2
        m_Caption3 = nButton3

        'Einbinden eines Hooks an das Windows-System
        m_HookProc = AddressOf MsgBoxHookProc
        hHook = SetWindowsHookEx(WH_CBT, m_HookProc, 0, GetCurrentThreadId())

        'Testen der angeforderten Buttonmenge
        If nButton2 = "" And nButton3 = "" Then
            'Anzeigen einer MessageBox mit nur einem Button
            Return MessageBox(hWnd, nText, nTitle, MB_OK Or nSymbol Or MB_TOPMOST)
        ElseIf nButton2 <> "" And nButton3 = "" Then
            'Anzeigen einer MessageBox mit zwei Buttons
            Return MessageBox(hWnd, nText, nTitle, MB_YESNO Or nSymbol Or MB_TOPMOST)
        Else
            'Anzeigen einer MessageBox mit drei Buttons
            Return MessageBox(hWnd, nText, nTitle, MB_YESNOCANCEL Or nSymbol Or MB_TOPMOST)
        End If
    End Function

    ''' <summary>
    ''' CBT hook for this thread. On activation wParam is the dialog handle, so the captions are set
    ''' before the box is drawn. The hook is removed on the first activation so later windows keep
    ''' their own text.
    ''' </summary>
    Private Function MsgBoxHookProc(uMsg As Integer, wParam As Integer, lParam As Integer) As Integer

        'Standardmäßig Rückgabewert = 0
        MsgBoxHookProc = 0

        'Testen, ob Messageboxfenster erzeugt wurde
        If uMsg = HCBT_ACTIVATE Then
            'Setzen des Nutzertextes in die Buttons der Messagebox
            SetDlgItemText(wParam, IDOKONLY, m_Caption1)
            ' Caption 1 goes to both OK and Yes because a box has only one of them; setting text
            ' on an ID the box lacks changes nothing.
            SetDlgItemText(wParam, IDYES, m_Caption1)
            SetDlgItemText(wParam, IDNO, m_Caption2)
            SetDlgItemText(wParam, IDCANCEL, m_Caption3)
            UnhookWindowsHookEx(hHook)
        End If

    End Function
End Class
