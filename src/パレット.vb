''' <summary>
''' Looks up articles of the laws named in the button handlers. Each law button passes a fixed law
''' name, law number and law ID to Process, along with the article number typed in the box. In
''' article mode, Process fetches that article's HTML through ServerAccess, writes it to a temp file
''' and opens it in a new Internet Explorer window, recording the law and the normalized number as
''' the current position; otherwise it opens the law's e-Gov page and types the number into the
''' browser with SendKeys. The previous and next buttons turn the current number into a neighbour
''' with GetFormer or GetLatter, which probe ServerAccess to learn which branch numbers exist, and
''' then show it through Process2. Article numbers pass between these methods as kanji strings of
''' the form 第…条の…, built by NormalizeANum and KanjiArticleNumber and read back by ConvToNumber.
''' </summary>
Public Class パレット
    Private Declare Function SetForegroundWindow Lib "user32.dll" (
    ByVal hWnd As IntPtr
    ) As Integer


    Public Sub Process(LName As String, Lnum As String, Anum As String, Lcode As String)
        ' Any runtime error jumps to lexit and ends the call without a message; only an empty
        ' fetch result beeps.
        On Error GoTo lexit
        Dim Html As String
        ' ServerAccess receives the number already in kanji form, so 12-2 typed in the box is
        ' requested as 第十二条の二; an empty result means no text came back for it.
        Html = ServerAccess(LName, Lnum, NormalizeANum(Anum))
        If Len(Html) = 0 Then
            Beep()
            GoTo lexit
        End If
        ' Article mode shows only the fetched article and sets the position used by the step
        ' buttons; the other branch opens the whole law online and leaves that position unchanged.
        If 条文モード.Checked Then
            Dim fn As Integer
            fn = FreeFile()
            ' Every call writes to the same file beside the executable, overwriting the previous
            ' article; FormClosing deletes it once datFile names it.
            datFile = My.Application.Info.DirectoryPath & "\temptemptemp.html"
            FileOpen(fn, datFile, OpenMode.Output)
            PrintLine(fn, Html)
            FileClose(fn)
            Dim IE As SHDocVw.InternetExplorer
            ' A new Internet Explorer window is started for every lookup, and SetForegroundWindow
            ' brings it in front of this form.
            IE = CreateObject("InternetExplorer.Application")
            IE.Visible = True
            SetForegroundWindow(CType(IE.HWND, IntPtr))
            IE.Navigate(ConvertURL(datFile))
            ' GetFormer and GetLatter start from these four values. CurrentArticleNumber must be
            ' in the 第…条の… form they parse, so the normalized number is stored here, not the box
            ' text.
            CurrentLawName = LName
            CurrentLawNumber = Lnum
            CurrentArticleNumber = NormalizeANum(Anum)
            CurrentLawCode = Lcode
            前条.Enabled = True
            次条.Enabled = True
        Else
            Dim V As Object
            Dim IE As SHDocVw.InternetExplorer
            ' In this mode the page is chosen only by the law ID; the article is located
            ' afterwards by typing into the browser.
            TargetURL = "https://elaws.e-gov.go.jp/search/elawsSearch/elaws_search/lsg0500/viewContents?lawId=" & Lcode
            IE = CreateObject("InternetExplorer.Application")
            IE.Visible = True
            SetForegroundWindow(CType(IE.HWND, IntPtr))
            V = CreateObject("WScript.Shell")
            IE.Navigate(TargetURL)
            ' Pumps messages until IE reports the document complete, so the keystrokes below reach
            ' a loaded page.
            While IE.Busy Or (IE.ReadyState <> SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE)
                Application.DoEvents()
            End While
            ' The keystroke sequence is bracketed by SaveKeyModes and RecoverKeyModes; passing
            ' True makes each SendKeys wait until its keys are processed.
            SaveKeyModes()
            ' F3 opens IE's find box, and the one-second pause gives it time to appear. The kanji
            ' number is then handed to CopyText, and Shift+Insert, the usual paste shortcut, is
            ' sent.
            V.SendKeys("{F3}", True)
            Threading.Thread.Sleep(1000)
            CopyText(NormalizeANum(Anum))
            V.SendKeys("+{INSERT}", True)
            Threading.Thread.Sleep(250)
            ' The quarter-second pause separates the paste from the space keystroke; DoEvents then
            ' lets pending messages run before RecoverKeyModes.
            V.SendKeys(" ", True)
            Application.DoEvents()
            RecoverKeyModes()
        End If
lexit:
    End Sub

    ''' <summary>
    ''' Runs the article-mode half of Process but returns a status instead of beeping: "DELETED"
    ''' when the server has no text, "ERROR" on any exception, and "OK" once the window opens. The
    ''' step-button loops keep going only on "DELETED". Unlike Process, it leaves the step buttons'
    ''' enabled state alone.
    ''' </summary>
    Public Function Process2(LName As String, Lnum As String, Anum As String, Lcode As String) As String
        On Error GoTo lexit
        Dim Html As String
        ' Numbers from the step buttons are already kanji; NormalizeANum copies non-digit
        ' characters unchanged, so 第九条の四 passes through as is.
        Html = ServerAccess(LName, Lnum, NormalizeANum(Anum))
        If Len(Html) = 0 Then
            Process2 = "DELETED"
            ' Returns before the file, the window or the current position is touched, so a missing
            ' number leaves the last shown article as the stored position.
            Exit Function
        End If
        Dim fn As Integer
        fn = FreeFile()
        datFile = My.Application.Info.DirectoryPath & "\temptemptemp.html"
        FileOpen(fn, datFile, OpenMode.Output)
        PrintLine(fn, Html)
        FileClose(fn)
        Dim IE As SHDocVw.InternetExplorer
        IE = CreateObject("InternetExplorer.Application")
        IE.Visible = True
        SetForegroundWindow(CType(IE.HWND, IntPtr))
        IE.Navigate(ConvertURL(datFile))
        CurrentLawName = LName
        CurrentLawNumber = Lnum
        CurrentArticleNumber = NormalizeANum(Anum)
        CurrentLawCode = Lcode
        Process2 = "OK"
        Exit Function
lexit:
        Process2 = "ERROR"
    End Function

    ' 指定された文字列の最も左の１文字を返す
    Function LeftMost(ByVal str As String) As String
        LeftMost = Mid(str, 1, 1)
    End Function

    Function ConvertURL(ByVal FN As String) As String
        Dim drive As String
        Dim org As String, H As String, A As Integer, R As String
        A = InStr(1, FN, ":")
        drive = Mid(FN, 1, A)
        org = Mid(FN, A + 1)
        R = "file:///" & drive
        While Len(org) > 0
            H = LeftMost(org)
            If H = "\" Then
                R = R & "/"
                org = Mid(org, 2)
            Else
                R = R & LeftMost(org)
                org = Mid(org, 2)
            End If
        End While
        ConvertURL = R
    End Function

    ''' <summary>
    ''' Turns a typed article number into the kanji form used throughout. The text is widened to
    ''' full-width, each run of digits becomes a kanji numeral, a full-width minus or long-vowel
    ''' mark becomes の, full-width spaces are dropped, and anything else is copied. Only the first
    ''' number is wrapped in 第…条, so 12-2 widens to １２－２ and gives 第十二条の二.
    ''' </summary>
    Function NormalizeANum(ByVal T As String) As String
        Dim R As String, V As String, digits As Integer
        Dim FF As Boolean
        FF = True
        R = ""
        ' Widening first means half-width digits, hyphens and spaces need no separate cases.
        V = StrConv(T, vbWide)
        While Len(V) > 0
            Select Case LeftMost(V)
                Case "０" To "９"
                    ' Reads the whole digit run as one integer, narrowing each character so Val
                    ' can parse it: for １２, 1 is read first, then 1 × 10 + 2 = 12.
                    digits = Val(StrConv(LeftMost(V), vbNarrow))
                    V = Mid(V, 2)
                    While Len(V) > 0
                        Select Case LeftMost(V)
                            Case "０" To "９"
                                digits = digits * 10 + Val(StrConv(LeftMost(V), vbNarrow))
                                V = Mid(V, 2)
                            Case Else
                                Exit While
                        End Select
                    End While
                    ' FF is true only until the first number is written, so every later number is
                    ' a bare branch numeral after の.
                    If FF Then
                        R = R & "第"
                    End If
                    R = R & ConvToKansuuji(digits)
                    If FF Then
                        R = R & "条"
                        FF = False
                    End If
                Case "－", "ー"
                    R = R & "の"
                    V = Mid(V, 2)
                Case "　"
                    V = Mid(V, 2)
                ' Input already in kanji, such as 第九条の四, reaches only this case and comes back
                ' unchanged.
                Case Else
                    R = R & LeftMost(V)
                    V = Mid(V, 2)
            End Select
        End While
        NormalizeANum = R
    End Function

    ''' <summary>
    ''' Spells a number in kanji numerals, omitting 一 before 百 and 十 and writing nothing for zero
    ''' digits: 110 gives 百十, 1234 gives 千二百三十四, and 0 gives an empty string. Any thousands digit
    ''' adds a single 千, and only the remainder below 1000 is spelled out.
    ''' </summary>
    Function ConvToKansuuji(ByVal Num As Long) As String
        Dim R As String
        Dim Digit As Double
        R = ""

        ' 4桁目の処理
        If Num >= 1000 Then
            R = R & "千"
            ' Leaves Num below 1000: 1234 − 1 × 1000 = 234.
            Num = Num - Int(Num / 1000) * 1000
        End If

        ' 3桁目の処理
        If Num >= 100 Then
            Digit = Int(Num / 100)
            If Digit <> 0 Then
                If Digit = 1 Then
                    R = R & "百"
                ElseIf Digit = 2 Then
                    R = R & "二百"
                ElseIf Digit = 3 Then
                    R = R & "三百"
                ElseIf Digit = 4 Then
                    R = R & "四百"
                ElseIf Digit = 5 Then
                    R = R & "五百"
                ElseIf Digit = 6 Then
                    R = R & "六百"
                ElseIf Digit = 7 Then
                    R = R & "七百"
                ElseIf Digit = 8 Then
                    R = R & "八百"
                ElseIf Digit = 9 Then
                    R = R & "九百"
                End If
            End If
            Num = Num - Int(Num / 100) * 100
        End If

        ' 2桁目の処理
        If Num >= 10 Then
            Digit = Int(Num / 10)
            If Digit <> 0 Then
                If Digit = 1 Then
                    R = R & "十"
                ElseIf Digit = 2 Then
                    R = R & "二十"
                ElseIf Digit = 3 Then
                    R = R & "三十"
                ElseIf Digit = 4 Then
                    R = R & "四十"
                ElseIf Digit = 5 Then
                    R = R & "五十"
                ElseIf Digit = 6 Then
                    R = R & "六十"
                ElseIf Digit = 7 Then
                    R = R & "七十"
                ElseIf Digit = 8 Then
                    R = R & "八十"
                ElseIf Digit = 9 Then
                    R = R & "九十"
                End If
            End If
            Num = Num - Int(Num / 10) * 10
        End If

        ' 1桁目の処理
        Select Case Num
            ' Units are written only for 1 to 9; 0 matches no case, so 20 ends as 二十.
            Case 1
                R = R & "一"
            Case 2
                R = R & "二"
            Case 3
                R = R & "三"
            Case 4
                R = R & "四"
            Case 5
                R = R & "五"
            Case 6
                R = R & "六"
            Case 7
                R = R & "七"
            Case 8
                R = R & "八"
            Case 9
                R = R & "九"
        End Select
        ConvToKansuuji = R
    End Function


    ''' <summary>
    ''' Steps back until an article with text is found, skipping numbers for which the server
    ''' returns nothing, up to the limit in StepGivesUp.
    ''' </summary>
    Private Sub 前条_Click(sender As Object, e As EventArgs) Handles 前条.Click
        Dim B As String
        Dim Missing As Integer
        ' Starts from the stored position, which is already in the 第…条 form GetFormer parses; the
        ' box may hold half-width digits or a candidate from a search.
        Dim NewNum = GetFormer(CurrentArticleNumber)
        Do
            条文番号.Text = NewNum
            B = Process2(CurrentLawName, CurrentLawNumber, NewNum, CurrentLawCode)
            ' ERROR also ends the loop, so only numbers without text are counted and skipped.
            If B = "OK" Or B = "ERROR" Then
                Exit Do
            End If
            If StepGivesUp(Missing) Then Exit Do
            ' Each miss steps back from the number that just missed, and Missing carries over
            ' between passes because StepGivesUp takes it ByRef.
            NewNum = GetFormer(NewNum)
        Loop
    End Sub

    Private Sub 次条_Click(sender As Object, e As EventArgs) Handles 次条.Click
        Dim B As String
        Dim Missing As Integer
        ' Same loop as 前条_Click but stepping forward with GetLatter; each miss is fetched again
        ' through Process2 before the next GetLatter call.
        Dim NewNum = GetLatter(CurrentArticleNumber)
        Do
            条文番号.Text = NewNum
            B = Process2(CurrentLawName, CurrentLawNumber, NewNum, CurrentLawCode)
            If B = "OK" Or B = "ERROR" Then
                Exit Do
            End If
            If StepGivesUp(Missing) Then Exit Do
            NewNum = GetLatter(NewNum)
        Loop
    End Sub

    ''' <summary>
    ''' Counts a missing number for the step buttons. Past the law's last article, or when the
    ''' server finds no article at all, every number is missing, so after 100 in a row the step
    ''' gives up and the box shows the current article again.
    ''' </summary>
    Private Function StepGivesUp(ByRef Missing As Integer) As Boolean
        Missing += 1
        If Missing < 100 Then Return False
        条文番号.Text = CurrentArticleNumber
        Beep()
        Return True
    End Function

    ''' <summary>
    ''' Computes the article number before CAN, descending into branch numbers. Before 第十条 comes the
    ''' highest existing 第九条のn, or 第九条 itself if 第九条の二 is missing. Before 第五条の二 comes 第五条, and
    ''' before 第五条の三 comes 第五条の二 or its highest branch. At 第一条 the result is 第一条 again. Existence is
    ''' checked with ServerAccess, and the box shows each candidate in light blue while the search
    ''' runs.
    ''' </summary>
    Private Function GetFormer(ByVal CAN As String) As String
        ' Index 1 holds the article and each deeper index one branch level, up to index 5, and the
        ' search may push one trial level below the deepest parsed one. LPStack, CPStack and
        ' RPStack are the bounds that SetPointers fills and MaxEdaban narrows.
        Dim L As Integer = 1, LevelStack(5), LPStack(5), CPStack(5), RPStack(5) As Integer
        ProcessMonitoringOn()
        ' Takes the characters between the leading 第 and 条 as the article: for 第九条の四, 条 is at
        ' position 3, so Mid(CAN, 2, 1) gives 九.
        LevelStack(L) = ConvToNumber(Mid(CAN, 2, InStr(CAN, "条") - 2))
        ' Skips 条 and the の after it; for a plain 第九条 this runs past the end, leaves an empty
        ' string and ends the parse.
        CAN = Mid(CAN, InStr(CAN, "条") + 2)
        Do While CAN <> ""
            L = L + 1
            If InStr(CAN, "の") > 0 Then
                LevelStack(L) = ConvToNumber(Mid(CAN, 1, InStr(CAN, "の") - 1))
                CAN = Mid(CAN, InStr(CAN, "の") + 1)
            Else
                LevelStack(L) = ConvToNumber(CAN)
                CAN = ""
            End If
        Loop
        Do While L >= 1
            ' For a level of 2 or less no lower branch is probed. Below の二 comes the parent
            ' itself, so that level is dropped; at the article level, 2 steps to 1 and 1 stays 1.
            If LevelStack(L) <= 2 Then
                If L = 1 Then
                    If LevelStack(L) = 2 Then
                        LevelStack(L) -= 1
                        L += 1
                        LevelStack(L) = 2
                        ' Probes whether the decremented article has a second branch; if not, the
                        ' trial level is removed and the decremented number is the answer.
                        If Len(ServerAccess(CurrentLawName, CurrentLawNumber, KanjiArticleNumber(LevelStack, L))) = 0 Then
                            ProcessMonitoring(LevelStack, L)
                            LevelStack(L) = 0
                            L -= 1
                            Exit Do
                        Else
                            ProcessMonitoring(LevelStack, L)
                            SetPointers(L, LevelStack, LPStack, CPStack, RPStack)
                            ' When it does, SetPointers and MaxEdaban find the highest existing
                            ' branch, and a trial 2 is pushed below it. The next pass pops that 2,
                            ' because any level above 1 holding 2 or less is dropped, so the
                            ' result is that highest branch and its own branches are never probed.
                            LevelStack(L) = MaxEdaban(L, LevelStack, LPStack, CPStack, RPStack)
                            ProcessMonitoring(LevelStack, L)
                            L += 1
                            LevelStack(L) = 2
                        End If
                    Else
                        LevelStack(L) = 1
                        Exit Do
                    End If
                Else
                    LevelStack(L) = 0
                    L -= 1
                    Exit Do
                End If
            Else
                ' A level above 2 is decremented in place, so 第五条の三 becomes 第五条の二, and is then
                ' probed for branches below it in the same way as the article level.
                LevelStack(L) -= 1
                L += 1
                LevelStack(L) = 2
                If Len(ServerAccess(CurrentLawName, CurrentLawNumber, KanjiArticleNumber(LevelStack, L))) = 0 Then
                    ProcessMonitoring(LevelStack, L)
                    LevelStack(L) = 0
                    L -= 1
                    Exit Do
                Else
                    ProcessMonitoring(LevelStack, L)
                    SetPointers(L, LevelStack, LPStack, CPStack, RPStack)
                    LevelStack(L) = MaxEdaban(L, LevelStack, LPStack, CPStack, RPStack)
                    ProcessMonitoring(LevelStack, L)
                    L += 1
                    LevelStack(L) = 2
                End If
            End If
        Loop
        ' L now points at the deepest level still in use; zeroed levels beyond it are not read by
        ' KanjiArticleNumber.
        GetFormer = KanjiArticleNumber(LevelStack, L)
        ProcessMonitoringOFF()
    End Function

    ''' <summary>
    ''' Brackets the highest existing branch at level L by galloping upward. LP stays at the known
    ''' existing value, and while the server has text for R, C takes R and R grows by twice its
    ''' distance from LP. From LP = 2, if R = 4 exists then C = 4 and R = 8, and if 8 is missing the
    ''' search continues between 4 and 8.
    ''' </summary>
    Private Sub SetPointers(ByVal L As Integer, ByVal LevelStack() As Integer, ByVal LPStack() As Integer, ByVal CPStack() As Integer, ByVal RPStack() As Integer)
        Dim I As Integer
        ' Levels 0 to L − 1 are copied so each stack spells the same parent number when passed to
        ' KanjiArticleNumber.
        For I = 0 To L - 1
            LPStack(I) = LevelStack(I)
            CPStack(I) = LevelStack(I)
            RPStack(I) = LevelStack(I)
        Next
        ' Callers reach here only after the の二 branch was found, so LP starts at an existing 2, C
        ' at the unprobed 3 and R at 4. The arrays are passed ByVal but are reference types, so
        ' these element changes reach the caller and then MaxEdaban.
        LPStack(L) = LevelStack(L)
        CPStack(L) = LevelStack(L) + 1
        RPStack(L) = LevelStack(L) + 2
        Do While Len(ServerAccess(CurrentLawName, CurrentLawNumber, KanjiArticleNumber(RPStack, L))) <> 0
            CPStack(L) = RPStack(L)
            RPStack(L) += (RPStack(L) - LPStack(L)) * 2
        Loop
    End Sub

    ''' <summary>
    ''' Binary search for the last existing branch between an existing LP and a missing RP; C is
    ''' returned once it exists and RP is exactly C + 1. A miss moves RP down to C and C toward LP;
    ''' a hit moves LP up to C and C toward RP. With LP = 2, C = 4, RP = 8 and branches up to 5: 4
    ''' exists, so C becomes 6; 6 is missing, so C becomes 5; 5 exists and RP = 6, so 5 is returned.
    ''' </summary>
    Private Function MaxEdaban(ByVal L As Integer, ByVal LevelStack() As Integer, ByVal LPStack() As Integer, ByVal CPStack() As Integer, ByVal RPStack() As Integer) As Integer
        Dim Wk As Integer
        Do While True
            ' LevelStack(L) is overwritten by each probe; GetFormer stores the returned value back
            ' into it.
            LevelStack(L) = CPStack(L)
            If Len(ServerAccess(CurrentLawName, CurrentLawNumber, KanjiArticleNumber(LevelStack, L))) = 0 Then
                Wk = CPStack(L)
                ' Integer division rounds down, toward the existing lower bound: (6 + 7) \ 2 = 6.
                CPStack(L) = (LPStack(L) + CPStack(L)) \ 2
                RPStack(L) = Wk
            Else
                ProcessMonitoring(LevelStack, L)
                If RPStack(L) = CPStack(L) + 1 Then
                    MaxEdaban = CPStack(L)
                    Exit Do
                End If
                Wk = CPStack(L)
                ' Dividing with / gives a Double that is rounded to even when assigned to Integer,
                ' so (4 + 9) / 2 = 6.5 becomes 6. RP is at least C + 2 here, so the new C stays
                ' strictly between the bounds.
                CPStack(L) = (CPStack(L) + RPStack(L)) / 2
                LPStack(L) = Wk
            End If
        Loop
    End Function

    ''' <summary>
    ''' Computes the article number after CAN. If CAN itself has no text, its last level is simply
    ''' incremented. Otherwise its second branch is tried first, then the next number at each
    ''' shallower level in turn. After 第九条 comes 第九条の二 if it exists; after 第九条の四, with neither
    ''' 第九条の四の二 nor 第九条の五 present, comes 第十条.
    ''' </summary>
    Private Function GetLatter(ByVal CAN As String) As String
        Dim L As Integer = 1, LevelStack(5) As Integer
        ProcessMonitoringOn()
        LevelStack(L) = ConvToNumber(Mid(CAN, 2, InStr(CAN, "条") - 2))
        CAN = Mid(CAN, InStr(CAN, "条") + 2)
        Do While CAN <> ""
            L = L + 1
            If InStr(CAN, "の") > 0 Then
                LevelStack(L) = ConvToNumber(Mid(CAN, 1, InStr(CAN, "の") - 1))
                CAN = Mid(CAN, InStr(CAN, "の") + 1)
            Else
                LevelStack(L) = ConvToNumber(CAN)
                CAN = ""
            End If
        Loop
        Do
            If Len(ServerAccess(CurrentLawName, CurrentLawNumber, KanjiArticleNumber(LevelStack, L))) = 0 Then
                ProcessMonitoring(LevelStack, L)
                ' A number without text has no branches to descend into, so the next candidate is
                ' the next number at the same level.
                LevelStack(L) += 1
                Exit Do
            Else
                ProcessMonitoring(LevelStack, L)
                L += 1
                ' Branch numbering starts at の二, so 2 is the first branch probed below an existing
                ' number.
                LevelStack(L) = 2
                Do While L >= 1
                    If Len(ServerAccess(CurrentLawName, CurrentLawNumber, KanjiArticleNumber(LevelStack, L))) <> 0 Then
                        Exit Do
                    End If
                    ProcessMonitoring(LevelStack, L)
                    If L = 1 Then
                        ' At the top level the incremented number is returned even if it does not
                        ' exist; the click handler then keeps stepping, up to its limit.
                        Exit Do
                    Else
                        ' A missing number at this level is cleared and the parent's counter
                        ' incremented, so the next probe is the number after the parent.
                        LevelStack(L) = 0
                        L -= 1
                        LevelStack(L) += 1
                    End If
                Loop
                Exit Do
            End If
        Loop
        GetLatter = KanjiArticleNumber(LevelStack, L)
        ProcessMonitoringOFF()
    End Function

    ''' <summary>
    ''' Decrements the last level until ServerAccess has text, then moves forward with GetLatter
    ''' while each result has text, returning the last number reached. Each GetLatter call sets the
    ''' box colour back to black.
    ''' </summary>
    Private Function GetBefore(ByVal CAN As String) As String
        Dim L As Integer = 1, LevelStack(5) As Integer
        ProcessMonitoringOn()
        LevelStack(L) = ConvToNumber(Mid(CAN, 2, InStr(CAN, "条") - 2))
        CAN = Mid(CAN, InStr(CAN, "条") + 2)
        Do While CAN <> ""
            L = L + 1
            If InStr(CAN, "の") > 0 Then
                LevelStack(L) = ConvToNumber(Mid(CAN, 1, InStr(CAN, "の") - 1))
                CAN = Mid(CAN, InStr(CAN, "の") + 1)
            Else
                LevelStack(L) = ConvToNumber(CAN)
                CAN = ""
            End If
        Loop
        Do
            LevelStack(L) -= 1
            ProcessMonitoring(LevelStack, L)
            CAN = KanjiArticleNumber(LevelStack, L)
        Loop While Len(ServerAccess(CurrentLawName, CurrentLawNumber, CAN)) = 0
        Do
            Dim Wk = GetLatter(CAN)
            If Len(ServerAccess(CurrentLawName, CurrentLawNumber, Wk)) = 0 Then
                GetBefore = CAN
                Exit Do
            Else
                CAN = Wk
            End If
        Loop
        ProcessMonitoringOFF()
    End Function

    ''' <summary>
    ''' Increments the last level until ServerAccess has text, then moves back with GetFormer while
    ''' each result has text, returning the last number reached.
    ''' </summary>
    Private Function GetNext(ByVal CAN As String) As String
        Dim L As Integer = 1, LevelStack(5) As Integer
        ProcessMonitoringOn()
        LevelStack(L) = ConvToNumber(Mid(CAN, 2, InStr(CAN, "条") - 2))
        CAN = Mid(CAN, InStr(CAN, "条") + 2)
        Do While CAN <> ""
            L = L + 1
            If InStr(CAN, "の") > 0 Then
                LevelStack(L) = ConvToNumber(Mid(CAN, 1, InStr(CAN, "の") - 1))
                CAN = Mid(CAN, InStr(CAN, "の") + 1)
            Else
                LevelStack(L) = ConvToNumber(CAN)
                CAN = ""
            End If
        Loop
        Do
            LevelStack(L) += 1
            ProcessMonitoring(LevelStack, L)
            CAN = KanjiArticleNumber(LevelStack, L)
        Loop While Len(ServerAccess(CurrentLawName, CurrentLawNumber, CAN)) = 0
        Do
            Dim Wk = GetFormer(CAN)
            If Len(ServerAccess(CurrentLawName, CurrentLawNumber, Wk)) = 0 Then
                GetNext = CAN
                Exit Do
            Else
                CAN = Wk
            End If
        Loop
        ProcessMonitoringOFF()
    End Function

    ''' <summary>
    ''' Builds the kanji form that GetFormer and GetLatter parse: level 1 becomes 第…条, and each
    ''' level from 2 to L adds の and its numeral, so levels 9 and 4 with L = 2 give 第九条の四. Both
    ''' parameters are untyped, so they are Object and indexed late-bound.
    ''' </summary>
    Private Function KanjiArticleNumber(ByVal LevelStack, ByVal L) As String
        Dim R As String
        Dim I As Integer
        R = "第" & ConvToKansuuji(LevelStack(1)) & "条"
        For I = 2 To L
            R = R & "の" & ConvToKansuuji(LevelStack(I))
        Next
        KanjiArticleNumber = R
    End Function

    ''' <summary>
    ''' Light blue marks the box as showing search candidates; ProcessMonitoringOFF sets it back to
    ''' black.
    ''' </summary>
    Private Sub ProcessMonitoringOn()
        条文番号.ForeColor = Color.LightBlue
    End Sub

    Private Sub ProcessMonitoringOFF()
        条文番号.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Shows the candidate being probed. DoEvents repaints the box mid-search and also lets other
    ''' queued events, button clicks included, run before the search ends.
    ''' </summary>
    Private Sub ProcessMonitoring(ByVal LevelStack, ByVal L)
        条文番号.Text = KanjiArticleNumber(LevelStack, L)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads a kanji numeral in the form ConvToKansuuji writes, with 千, then hundreds, tens and
    ''' units in that order: 千二百三十四 gives 1000, then 2 × 100, then 3 × 10, then 4, so 1234. An empty
    ''' string or an unrecognized first character gives 0.
    ''' </summary>
    Private Function ConvToNumber(ByVal KNum As String) As Integer
        Dim R As Integer
        Dim W As Integer
        R = 0
        If Mid(KNum, 1, 1) = "千" Then
            W = 1000
            KNum = Mid(KNum, 2)
        Else
            W = 0
        End If
        Select Case Mid(KNum, 1, 1)
            Case "一"
                R = 1
                KNum = Mid(KNum, 2)
            Case "二"
                R = 2
                KNum = Mid(KNum, 2)
            Case "三"
                R = 3
                KNum = Mid(KNum, 2)
            Case "四"
                R = 4
                KNum = Mid(KNum, 2)
            Case "五"
                R = 5
                KNum = Mid(KNum, 2)
            Case "六"
                R = 6
                KNum = Mid(KNum, 2)
            Case "七"
                R = 7
                KNum = Mid(KNum, 2)
            Case "八"
                R = 8
                KNum = Mid(KNum, 2)
            Case "九"
                R = 9
                KNum = Mid(KNum, 2)
            ' A leading 百 or 十 stands for one of them, so R is set to 1 without consuming the
            ' character; the checks below consume it and multiply.
            Case "百", "十"
                R = 1
        End Select
        If Mid(KNum, 1, 1) = "百" Then
            W = W + R * 100
            R = 0
            KNum = Mid(KNum, 2)
            Select Case Mid(KNum, 1, 1)
                Case "一"
                    R = 1
                    KNum = Mid(KNum, 2)
                Case "二"
                    R = 2
                    KNum = Mid(KNum, 2)
                Case "三"
                    R = 3
                    KNum = Mid(KNum, 2)
                Case "四"
                    R = 4
                    KNum = Mid(KNum, 2)
                Case "五"
                    R = 5
                    KNum = Mid(KNum, 2)
                Case "六"
                    R = 6
                    KNum = Mid(KNum, 2)
                Case "七"
                    R = 7
                    KNum = Mid(KNum, 2)
                Case "八"
                    R = 8
                    KNum = Mid(KNum, 2)
                Case "九"
                    R = 9
                    KNum = Mid(KNum, 2)
                ' In 百十 the 十 also carries an implied 一; the character is left for the tens check.
                Case "十"
                    R = 1
            End Select
        End If
        If Mid(KNum, 1, 1) = "十" Then
            W = W + R * 10
            R = 0
            KNum = Mid(KNum, 2)
            ' With nothing after 十, R stays 0, so 二十 reads as 20.
            If KNum <> "" Then
                Select Case Mid(KNum, 1, 1)
                    Case "一"
                        R = 1
                        KNum = Mid(KNum, 2)
                    Case "二"
                        R = 2
                        KNum = Mid(KNum, 2)
                    Case "三"
                        R = 3
                        KNum = Mid(KNum, 2)
                    Case "四"
                        R = 4
                        KNum = Mid(KNum, 2)
                    Case "五"
                        R = 5
                        KNum = Mid(KNum, 2)
                    Case "六"
                        R = 6
                        KNum = Mid(KNum, 2)
                    Case "七"
                        R = 7
                        KNum = Mid(KNum, 2)
                    Case "八"
                        R = 8
                        KNum = Mid(KNum, 2)
                    Case "九"
                        R = 9
                        KNum = Mid(KNum, 2)
                    Case Else
                        R = 0
                End Select
            End If
        End If
        W = W + R
        ConvToNumber = W
    End Function

    Private Sub パレット_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Each law button passes the law's name, its law number, the box text as typed, and the e-Gov
    ''' law ID that Process puts in the page URL when article mode is off.
    ''' </summary>
    Private Sub 所法_Click(sender As Object, e As EventArgs) Handles 所法.Click
        Process("所得税法", "昭和四十年法律第三十三号", 条文番号.Text, "340AC0000000033")
    End Sub

    Private Sub 所令_Click(sender As Object, e As EventArgs) Handles 所令.Click
        Process("所得税法施行令", "昭和四十年政令第九十六号", 条文番号.Text, "340CO0000000096")
    End Sub

    Private Sub 所規_Click(sender As Object, e As EventArgs) Handles 所規.Click
        Process("所得税法施行規則", "昭和四十年大蔵省令第十一号", 条文番号.Text, "340M50000040011")
    End Sub

    Private Sub 相法_Click(sender As Object, e As EventArgs) Handles 相法.Click
        Process("相続税法", "昭和二十五年法律第七十三号", 条文番号.Text, "325AC0000000073")
    End Sub

    Private Sub 相令_Click(sender As Object, e As EventArgs) Handles 相令.Click
        Process("相続税法施行令", "昭和二十五年政令第七十一号", 条文番号.Text, "325CO0000000071")
    End Sub

    Private Sub 相規_Click(sender As Object, e As EventArgs) Handles 相規.Click
        Process("相続税法施行規則", "昭和二十五年大蔵省令第十七号", 条文番号.Text, "325M50000040017")
    End Sub

    Private Sub 法法_Click(sender As Object, e As EventArgs) Handles 法法.Click
        Process("法人税法", "昭和四十年法律第三十四号", 条文番号.Text, "340AC0000000034")
    End Sub

    Private Sub 法令_Click(sender As Object, e As EventArgs) Handles 法令.Click
        Process("法人税法施行令", "昭和四十年政令第九十七号", 条文番号.Text, "340CO0000000097")
    End Sub

    Private Sub 法規_Click(sender As Object, e As EventArgs) Handles 法規.Click
        Process("法人税法施行規則", "昭和四十年大蔵省令第十二号", 条文番号.Text, "340M50000040012")
    End Sub

    Private Sub 消法_Click(sender As Object, e As EventArgs) Handles 消法.Click
        Process("消費税法", "昭和六十三年法律第百八号", 条文番号.Text, "363AC0000000108")
    End Sub

    Private Sub 消令_Click(sender As Object, e As EventArgs) Handles 消令.Click
        Process("消費税施行令", "昭和六十三年政令第三百六十号", 条文番号.Text, "363CO0000000360")
    End Sub

    Private Sub 消規_Click(sender As Object, e As EventArgs) Handles 消規.Click
        Process("消費税法施行規則", "昭和六十三年大蔵省令第五十三号", 条文番号.Text, "363M50000040053")
    End Sub

    Private Sub 措法_Click(sender As Object, e As EventArgs) Handles 措法.Click
        Process("租税特別措置法", "昭和三十二年法律第二十六号", 条文番号.Text, "332AC0000000026")
    End Sub

    Private Sub 措令_Click(sender As Object, e As EventArgs) Handles 措令.Click
        Process("租税特別措置法施行令", "昭和三十二年政令第四十三号", 条文番号.Text, "332CO0000000043")
    End Sub

    Private Sub 措規_Click(sender As Object, e As EventArgs) Handles 措規.Click
        Process("租税特別措置法施行規則", "昭和三十二年大蔵省令第十五号", 条文番号.Text, "332M50000040015")
    End Sub


    Private Sub 通法_Click(sender As Object, e As EventArgs) Handles 通法.Click
        Process("国税通則法", "昭和三十七年法律第六十六号", 条文番号.Text, "337AC0000000066")
    End Sub

    Private Sub 通令_Click(sender As Object, e As EventArgs) Handles 通令.Click
        Process("国税通則法施行令", "昭和三十七年政令第百三十五号", 条文番号.Text, "337CO0000000135")
    End Sub

    Private Sub 通規_Click(sender As Object, e As EventArgs) Handles 通規.Click
        Process("国税通則法施行規則", "昭和三十七年大蔵省令第二十八号", 条文番号.Text, "337M50000040028")
    End Sub

    Private Sub 徴法_Click(sender As Object, e As EventArgs) Handles 徴法.Click
        Process("国税徴収法", "昭和三十四年法律第百四十七号", 条文番号.Text, "334AC0000000147")
    End Sub

    Private Sub 徴令_Click(sender As Object, e As EventArgs) Handles 徴令.Click
        Process("国税徴収法施行令", "昭和三十四年政令第三百二十九号", 条文番号.Text, "334CO0000000329")
    End Sub

    Private Sub 徴規_Click(sender As Object, e As EventArgs) Handles 徴規.Click
        Process("国税徴収法施行規則", "昭和三十七年大蔵省令第三十一号", 条文番号.Text, "337M50000040031")
    End Sub

    Private Sub 憲法_Click(sender As Object, e As EventArgs) Handles 憲法.Click
        Process("日本国憲法", "昭和二十一年憲法", 条文番号.Text, "321CONSTITUTION")
    End Sub

    ''' <summary>
    ''' Opens the e-Gov law search page without fetching anything or changing the current position.
    ''' </summary>
    Private Sub その他_Click(sender As Object, e As EventArgs) Handles その他.Click
        Dim IE As SHDocVw.IWebBrowser2
        IE = CreateObject("InternetExplorer.Application")
        IE.Visible = True
        IE.Navigate("https://elaws.e-gov.go.jp/search/elawsSearch/elaws_search/lsg0100/")
    End Sub

    Private Sub パレット_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' InStrRev returns the position of the file name, and any nonzero position counts as True,
        ' so the file is deleted only after a lookup has set datFile to it.
        If InStrRev(datFile, "temptemptemp.html") Then
            Kill(datFile)
        End If
    End Sub
End Class
