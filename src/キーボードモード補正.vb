''' <summary>
''' Saves the Num Lock, Caps Lock and Scroll Lock state bytes into fields of 主要処理ルーチン and later
''' restores them by simulating a key press for each one that differs. SaveKeyModes must run before
''' RecoverKeyModes, because the comparison uses the bytes it saved.
''' </summary>
Module キーボードモード補正
    Private Const VK_NUMLOCK = &H90
    Private Const VK_CAPITAL = &H14
    Private Const VK_SCROLL = &H91
    Private Const KEYEVENTF_EXTENDEDKEY = &H1
    Private Const KEYEVENTF_KEYUP = &H2

    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    Private Declare Function GetKeyboardState Lib "user32" (ByRef pbKeyState As Byte) As Integer
    Private Declare Function SetKeyboardState Lib "user32" (ByVal lppbKeyState As Byte) As Integer

    Public keys(255) As Byte

    Sub SaveKeyModes()
        ' The whole state byte for each key is kept, not just its toggle bit.
        GetKeyboardState(keys(0))
        主要処理ルーチン.Numerical = keys(VK_NUMLOCK)
        主要処理ルーチン.Capital = keys(VK_CAPITAL)
        主要処理ルーチン.Scroll = keys(VK_SCROLL)
    End Sub

    Sub RecoverKeyModes()
        GetKeyboardState(keys(0))
        ' A differing key is restored with one press and release, which toggles it once. Caps Lock
        ' and Scroll Lock below work the same way.
        If 主要処理ルーチン.Numerical <> keys(VK_NUMLOCK) Then
            keybd_event(VK_NUMLOCK, &H45, KEYEVENTF_EXTENDEDKEY, 0)
            keybd_event(VK_NUMLOCK, &H45, KEYEVENTF_EXTENDEDKEY + KEYEVENTF_KEYUP, 0)
        End If
        If 主要処理ルーチン.Capital <> keys(VK_CAPITAL) Then
            keybd_event(VK_CAPITAL, &H45, KEYEVENTF_EXTENDEDKEY, 0)
            keybd_event(VK_CAPITAL, &H45, KEYEVENTF_EXTENDEDKEY + KEYEVENTF_KEYUP, 0)
        End If
        If 主要処理ルーチン.Scroll <> keys(VK_SCROLL) Then
            keybd_event(VK_SCROLL, &H45, KEYEVENTF_EXTENDEDKEY, 0)
            keybd_event(VK_SCROLL, &H45, KEYEVENTF_EXTENDEDKEY + KEYEVENTF_KEYUP, 0)
        End If
    End Sub
End Module
