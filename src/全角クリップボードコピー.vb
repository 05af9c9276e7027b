''' <summary>
''' Places a string on the Windows clipboard as CF_TEXT. CopyText opens and empties the clipboard,
''' copies the string into a movable global memory block as ANSI bytes, and hands that block to the
''' clipboard. LenB sizes the block by the string's Shift_JIS byte count.
''' </summary>
Module 全角クリップボードコピー
    Public Declare Function OpenClipboard Lib "user32" (ByVal hWnd As IntPtr) As Integer
    Public Declare Function EmptyClipboard Lib "user32" () As Integer
    Public Declare Function CloseClipboard Lib "user32" () As Integer
    Public Declare Function SetClipboardData Lib "user32" (ByVal uFormat As Integer, ByVal hData As IntPtr) As IntPtr
    Public Declare Function GlobalAlloc Lib "kernel32" (ByVal uFlag As Integer, ByVal dwBytes As Integer) As IntPtr
    Public Declare Function GlobalLock Lib "kernel32" (ByVal hMem As IntPtr) As IntPtr
    Public Declare Function GlobalUnlock Lib "kernel32" (ByVal hMem As IntPtr) As IntPtr
    Public Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpString1 As IntPtr, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString2 As String) As IntPtr
    Public Const GMEM_MOVEABLE As Int32 = &H2
    Public Const GMEM_ZEROINIT As Int32 = &H40
    Public Const GHND As Int32 = (GMEM_MOVEABLE Or GMEM_ZEROINIT)
    Public Const CF_TEXT As Int32 = 1
    Public Const CF_OEMTEXT As Int32 = 7
    Private Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    Function CopyText(ByVal str As String) As Boolean
        Dim vRtn As Boolean = False
        Dim hGlobalMemory As IntPtr
        Dim lpGlobalMemory As IntPtr
        Dim SIZE As Integer
        ' Returns False when the clipboard cannot be opened or emptied, and True once the memory
        ' block has been handed to the clipboard.
        If OpenClipboard(CType(0, IntPtr)) = False Then
        ElseIf EmptyClipboard() = False Then
            'エラー終了
            CloseClipboard()
        Else
            ' The extra byte holds the terminating zero. GHND zero-fills the block, so that last
            ' byte is already zero.
            SIZE = LenB(str) + 1
            '確保したいメモリー領域のサイズを引数に渡す
            hGlobalMemory = GlobalAlloc(GHND, SIZE)
            lpGlobalMemory = GlobalLock(hGlobalMemory)
            '文字列を書き込む
            lstrcpy(lpGlobalMemory, str)

            'メモリーブロックのロックを解除
            GlobalUnlock(hGlobalMemory)
            '取得したハンドルをクリップボードに貼り付け
            SetClipboardData(CF_TEXT, hGlobalMemory)
            'クリップボードを閉じる
            CloseClipboard()
            'ここまでくれば成功
            vRtn = True
        End If
        Return vRtn
    End Function
End Module
