''' <summary>
''' Fetches one article of a law from the e-Gov law API and turns the returned XML into a standalone
''' HTML page. ServerAccess builds the request URL with encodeUTF8, loads the response and hands the
''' Article element's child nodes to XMLtoHTML, which wraps ParaProc's output in Header and Trailer.
''' ParaProc renders the caption, title and paragraphs, while ParaProc2 recurses through items and
''' subitems, using LevelName and LevelNum to step one level deeper, and renders tables. Sentence
''' text passes through MakeParenSmaller, which uses GetUntilRightParen to shrink parenthetical
''' remarks. The public fields hold shared state, such as the key mode bytes written and read by the
''' keyboard module.
''' </summary>
Module 主要処理ルーチン
    Public PendingText As String
    Public IsNumbered As Boolean
    Public datFile As String
    Public TargetURL As String
    ''' <summary>
    ''' Hold the state bytes that SaveKeyModes writes and RecoverKeyModes compares against.
    ''' </summary>
    Public Numerical As Byte
    Public Capital As Byte
    Public Scroll As Byte
    Public CurrentLawName As String
    Public CurrentLawNumber As String
    Public CurrentArticleNumber As String
    Public CurrentLawCode As String

    ''' <summary>
    ''' Maps a nesting depth to the XML element name for that level: 0 is Article, 1 Paragraph, 2
    ''' Item, and 3 to 11 are Subitem1 to Subitem9. Any other value, including a negative one, gives
    ''' Subitem10.
    ''' </summary>
    Public Function LevelName(ByVal LV As Integer) As String
        Select Case LV
            Case 0
                LevelName = "Article"
            Case 1
                LevelName = "Paragraph"
            Case 2
                LevelName = "Item"
            Case 3
                LevelName = "Subitem1"
            Case 4
                LevelName = "Subitem2"
            Case 5
                LevelName = "Subitem3"
            Case 6
                LevelName = "Subitem4"
            Case 7
                LevelName = "Subitem5"
            Case 8
                LevelName = "Subitem6"
            Case 9
                LevelName = "Subitem7"
            Case 10
                LevelName = "Subitem8"
            Case 11
                LevelName = "Subitem9"
            Case Else
                LevelName = "Subitem10"
        End Select
    End Function

    ''' <summary>
    ''' Inverse of LevelName, so LevelName(LevelNum("Item") + 1) is "Subitem1". Any unknown name
    ''' returns 12. Because of that, LevelName(LevelNum("Subitem10") + 1) is LevelName(13), which is
    ''' Subitem10 again.
    ''' </summary>
    Public Function LevelNum(ByVal LN As String) As Integer
        Select Case LN
            Case "Article"
                LevelNum = 0
            Case "Paragraph"
                LevelNum = 1
            Case "Item"
                LevelNum = 2
            Case "Subitem1"
                LevelNum = 3
            Case "Subitem2"
                LevelNum = 4
            Case "Subitem3"
                LevelNum = 5
            Case "Subitem4"
                LevelNum = 6
            Case "Subitem5"
                LevelNum = 7
            Case "Subitem6"
                LevelNum = 8
            Case "Subitem7"
                LevelNum = 9
            Case "Subitem8"
                LevelNum = 10
            Case "Subitem9"
                LevelNum = 11
            Case Else
                LevelNum = 12
        End Select
    End Function

    ''' <summary>
    ''' The request is synchronous because the third argument to open is False. Returns an empty
    ''' string when the result code is missing or not "0".
    ''' </summary>
    Public Function ServerAccess(ByVal LawName As String, ByVal LawNum As String, ByVal ArticleNum As String) As String
        Dim xhr As New MSXML2.XMLHTTP60
        Dim xDoc As MSXML2.DOMDocument60
        Dim xXMLNode As MSXML2.IXMLDOMNode
        Dim xXMLNodeList As MSXML2.IXMLDOMNodeList
        Dim URL As String
        ' The API's address, up to /api/1, can be set in ELAWS_API.
        URL = Environ("ELAWS_API")
        If URL = "" Then URL = "https://elaws.e-gov.go.jp/api/1"
        ' The law number and the article are sent as semicolon-separated parameters, each
        ' percent-encoded from its UTF-8 bytes.
        URL = URL + "/articles;lawNum="
        URL = URL + encodeUTF8(LawNum)
        URL = URL + ";article="
        URL = URL + encodeUTF8(ArticleNum)
        xhr.open("GET", URL, False)
        xhr.send()
        xDoc = New MSXML2.DOMDocument60
        ' Loading synchronously means the document is complete before the result code is queried.
        xDoc.async = False
        xDoc.loadXML(xhr.responseText)
        ' An error page or any other body that is not the API's XML has no result code.
        xXMLNode = xDoc.selectSingleNode("//DataRoot/Result/Code")
        If xXMLNode IsNot Nothing AndAlso xXMLNode.text = "0" Then
            ' Only the Article element's children are rendered. LawName and LawNum reach the page
            ' only through the heading.
            xXMLNode = xDoc.selectSingleNode("//DataRoot/ApplData/LawContents/Article")
            xXMLNodeList = xXMLNode.childNodes
            ServerAccess = XMLtoHTML(LawName, LawNum, xXMLNodeList)
        Else
            ServerAccess = ""
        End If
    End Function

    ''' <summary>
    ''' Builds the page in this order: Header, the law name with its number in full-width
    ''' parentheses, the rendered article, a closing div, then Trailer. The closing div ends the
    ''' Article div that ParaProc opens for an ArticleCaption.
    ''' </summary>
    Public Function XMLtoHTML(ByVal LM As String, ByVal LN As String, ByRef PP As MSXML2.IXMLDOMNodeList) As String
        Dim output As String
        output = Header
        output = output + "<font size=+1 color=""royalblue"">" + LM + "（" + LN + "）" + vbCr + "</font>"
        output = output + ParaProc(PP)
        output = output + "</div>" + vbCr
        output = output + Trailer
        XMLtoHTML = output
    End Function

    ''' <summary>
    ''' Walks the Article's children in document order; node names other than ArticleCaption,
    ''' ArticleTitle and Paragraph add nothing. The Paragraph and ParagraphSentence divs opened for
    ''' ArticleTitle are left open. Paragraph 1, which opens none of its own, therefore writes its
    ''' text into them, on the title's line.
    ''' </summary>
    Public Function ParaProc(ByRef C As MSXML2.IXMLDOMNodeList) As String
        Dim output As String
        Dim M As MSXML2.IXMLDOMNode
        output = ""
        For Each M In C
            Select Case M.nodeName
                Case "ArticleCaption"
                    output = output + "<div class=""Article"">" + vbCr
                    output = output + "<div class=""ArticleCaption"" id=""1"">"
                    output = output + M.text
                    output = output + "</div>" + vbCr
                Case "ArticleTitle"
                    output = output + "<div class=""Paragraph"">" + vbCr
                    output = output + "<div class=""ParagraphSentence"">" + vbCr
                    ' ChrW(12288) is the ideographic space U+3000, used throughout as the
                    ' full-width gap after titles and numbers. The empty ParagraphNum span gives
                    ' paragraph 1 the same markup shape as later paragraphs.
                    output = output + "<span class=""ArticleTitle"">" _
                                    + Paint(M.text + ChrW(12288), "royalblue") + "</span>" +
                                       "<span class=""ParagraphNum""></span>"
                Case "Paragraph"
                    ' Later paragraphs open their own divs and show their number. In both branches
                    ' the sentence text then closes the ParagraphSentence div, and the Paragraph
                    ' div is closed at the end of this case.
                    If M.attributes.getNamedItem("Num").text = "1" Then
                        output = output + vbCr
                    Else
                        output = output + "<div class=""Paragraph"">" + vbCr
                        output = output + "<div class=""ParagraphSentence"">"
                        output = output + "<span class=""ParagraphNum"">" _
                                      + Paint(M.selectSingleNode("ParagraphNum").text, "royalblue") + ChrW(12288) + "</span>"
                    End If
                    output = output _
                             + MakeParenSmaller(M.selectSingleNode("ParagraphSentence").text, "royalblue") _
                             + "</div>"
                    If M.hasChildNodes Then
                        ' LevelName(LevelNum("Paragraph") + 1) is "Item", so ParaProc2 renders the
                        ' Item and TableStruct children. The paragraph's own ParagraphNum and
                        ' ParagraphSentence nodes fall into ParaProc2's Case Else and add nothing.
                        output = output + ParaProc2(M.childNodes, LevelName(LevelNum("Paragraph") + 1))
                    End If
                    output = output + vbCr + "</div>" + vbCr
                Case Else
            End Select
        Next
        ParaProc = output
    End Function

    Public Function Paint(ByVal T As String, ByVal Color As String) As String
        Paint = "<font color=""" + Color + """>" + T + "</font>"
    End Function

    'Levelを末尾とせず最下位とする
    Public Function ParaProc2(ByVal C As MSXML2.IXMLDOMNodeList, ByVal LLN As String) As String
        ' Renders only the children named LLN, the current level, plus TableStruct. For each
        ' matched element it recurses into that element's children at the next level, so Item
        ' leads to Subitem1, Subitem1 to Subitem2, and so on. A child named for any other level
        ' produces no output.
        Dim output As String
        Dim M As MSXML2.IXMLDOMNode
        Dim N As MSXML2.IXMLDOMNode
        Dim O As MSXML2.IXMLDOMNode
        Dim P As MSXML2.IXMLDOMNodeList
        output = ""
        For Each M In C
            Select Case M.nodeName
                Case LLN
                    output = output + "<div class=""" + LLN + """>" + vbCr
                    output = output + "<div class=""" + LLN + "Sentence"">"
                    output = output + "<span class=""" + LLN + "Title"">" _
                              + Paint(M.selectSingleNode(LLN + "Title").text, "royalblue") _
                              + "</span>"
                    ' When the sentence is split into Column elements, each column follows a
                    ' full-width space. Column 1 is bold purple with fuchsia parentheticals; the
                    ' other columns use royalblue. A nonzero Length counts as True here.
                    P = M.selectNodes(LLN + "Sentence/Column")
                    If P.length Then
                        For Each N In P
                            Dim OS As String = N.selectSingleNode("Sentence").text
                            ' The attribute text is compared with the number 1 through late
                            ' binding, so the text "1" matches.
                            If N.attributes.getNamedItem("Num").nodeValue = 1 Then
                                output = output + ChrW(12288) + "<b>" _
                                      + Paint(MakeParenSmaller(OS, "fuchsia"), "purple") _
                                      + "</b>"
                            Else
                                output = output + ChrW(12288) + MakeParenSmaller(OS, "royalblue")
                            End If
                        Next
                        output = output + "</div>"
                    Else
                        ' Without columns, the single sentence text is written and the sentence
                        ' div is closed in the same step.
                        output = output + ChrW(12288) _
                           + MakeParenSmaller(M.selectSingleNode(LLN + "Sentence").text, "royalblue") _
                           + "</div>"
                    End If
                    If M.hasChildNodes Then
                        output = output + ParaProc2(M.childNodes, LevelName(LevelNum(LLN) + 1))
                    End If
                    output = output + vbCr + "</div>" + vbCr
                Case "TableStruct"
                    ' Each child of Table becomes a row, and each of that row's children becomes a
                    ' cell. Every cell gets all four border classes, and a rowspan is copied only
                    ' when the attribute is present. Only the cell's Sentence text is shown.
                    P = M.selectNodes("Table/*")
                    output = output + "<div class='TableStruct'>" + vbCr
                    output = output + "<table class='Table'>" + vbCr
                    output = output + "<tbody>" + vbCr
                    For Each N In P
                        output = output + "<tr>" + vbCr
                        For Each O In N.childNodes
                            output = output _
                                     + "<td class='TableColumn border_top_1 border_right_1 border_bottom_1 border_left_1'"
                            If O.attributes.getNamedItem("rowspan") Is Nothing Then
                                output = output + ">" + vbCr
                            Else
                                output = output _
                                         + " rowspan=" + O.attributes.getNamedItem("rowspan").text + ">" + vbCr
                            End If
                            output = output _
                                     + "<div class='Sentence'>" + O.selectSingleNode("Sentence").text + "</div>" + vbCr
                            output = output + "</td>"
                        Next
                        output = output + "</tr>" + vbCr
                    Next
                    output = output + "</tbody>" + vbCr
                    output = output + "</table>" + vbCr
                    output = output + "</div>" + vbCr
                Case Else
            End Select
        Next
        ParaProc2 = output
    End Function

    ''' <summary>
    ''' Header ends with the body already open, and Trailer closes body and html. Lines are
    ''' separated by bare carriage returns. The inline rules set the line height and collapsed,
    ''' padded table borders, and the e-Gov law view stylesheet is linked from inside the body.
    ''' </summary>
    Public Const Header As String = "<!DOCTYPE html>" & vbCr &
            "<html lang=""ja"">" & vbCr & "<head>" & vbCr &
            "<style type=""text/css"">" & vbCr & "<!--" & vbCr &
            "body {line-height: 130%;}" & vbCr & "-->" & vbCr &
            "table {border-collapse: collapse;}" & vbCr &
            "td {border: solid 1px; padding: 0.5em;}" & vbCr &
            "</style>" & vbCr & "</head>" & vbCr & "<body>" & vbCr &
            "<link rel=""stylesheet"" type=""text/css"" href=""https://elaws.e-gov.go.jp/search/html/law_view.css"" id=""style"">" & vbCr
    Public Const Trailer As String = "</body></html>" & vbCr

    Public Function encodeUTF8(ByVal mytext As String) As String
        ' Percent-encodes every UTF-8 byte of the text, ASCII included. For example, "1" becomes
        ' "%31" and "条" becomes "%E6%9D%A1".
        Dim objStream As New ADODB.Stream
        With objStream
            ' バイナリデータで読み込み
            .Open
            .Type = 2 'テキストモード
            .Charset = "UTF-8"
            .WriteText(mytext)
            ' ADODB only allows Type to change while Position is 0, so the stream is rewound
            ' before switching to binary. The byte order mark written in text mode is three bytes
            ' long.
            .Position = 0
            .Type = 1 'バイナリモード
            .Position = 3 'BOMスキップ
            Dim mybytes As Object = .Read
            .Close

            encodeUTF8 = ""
            For Each myb In mybytes
                encodeUTF8 = encodeUTF8 + "%" + Hex(myb)
            Next
        End With
    End Function

    ''' <summary>
    ''' Decodes the five predefined XML entities in one left-to-right pass. Any other ampersand is
    ''' copied as it is, and scanning resumes at the next character. Decoded output is not
    ''' rescanned, so "&amp;amp;lt;" yields "&amp;lt;". Empty input returns an empty string.
    ''' </summary>
    Public Function removeESC(ByVal mytext As String) As String
        removeESC = ""
        Do Until Len(mytext) <= 0
            If Left(mytext, 1) <> "&" Then
                removeESC = removeESC + Left(mytext, 1)
                mytext = Mid(mytext, 2)
            Else
                If Left(mytext, 4) = "&gt;" Then
                    removeESC = removeESC + ">"
                    mytext = Mid(mytext, 5)
                ElseIf Left(mytext, 4) = "&lt;" Then
                    removeESC = removeESC + "<"
                    mytext = Mid(mytext, 5)
                ElseIf Left(mytext, 5) = "&amp;" Then
                    removeESC = removeESC + "&"
                    mytext = Mid(mytext, 6)
                ElseIf Left(mytext, 6) = "&quot;" Then
                    removeESC = removeESC + """"
                    mytext = Mid(mytext, 7)
                ElseIf Left(mytext, 6) = "&apos;" Then
                    removeESC = removeESC + "'"
                    mytext = Mid(mytext, 7)
                Else
                    removeESC = removeESC + "&"
                    mytext = Mid(mytext, 2)
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' Wraps each top-level full-width parenthetical in a smaller font of ModeColor. Numbering such
    ''' as （１） or （ｉｉ）, which GetUntilRightParen flags, stays at normal size. For example,
    ''' "第一条（目的）本法" becomes "第一条&lt;font size=-1 color=...&gt;（目的）&lt;/font&gt;本法".
    ''' </summary>
    Public Function MakeParenSmaller(ByVal mytext As String, ByVal ModeColor As String) As String
        Dim leftp As Long
        Dim quotep As Long
        Dim rest As String
        Dim judge As Boolean
        MakeParenSmaller = ""
        Do Until False
            leftp = InStr(1, mytext, "（")
            If leftp = 0 Then
                MakeParenSmaller = MakeParenSmaller + mytext
                Exit Function
            Else
                ' If a 「 comes before the next （, the text through the first 」 is copied
                ' unchanged, so parentheses inside a quotation are not shrunk. The loop then
                ' searches again in what follows.
                quotep = InStr(1, mytext, "「")
                If quotep <> 0 And quotep < leftp Then
                    quotep = InStr(1, mytext, "」")
                    ' An unclosed quote runs to the end of the text.
                    If quotep = 0 Then quotep = Len(mytext)
                    MakeParenSmaller = MakeParenSmaller + Mid(mytext, 1, quotep)
                    mytext = Mid(mytext, quotep + 1)
                Else
                    Dim s1 As String = Left(mytext, leftp - 1)
                    ' s2 holds everything after the （ up to and including its matching ）, nested
                    ' pairs included, and rest receives the text after it. Without a closing ）, s2
                    ' takes the whole remainder and rest is empty, so the next pass ends the loop.
                    Dim s2 As String = GetUntilRightParen(Mid(mytext, leftp + 1), rest, judge)
                    If judge Then
                        MakeParenSmaller = MakeParenSmaller + s1 + "（" + s2
                    Else
                        MakeParenSmaller = MakeParenSmaller + s1 + "<font size=-1 color=""" + ModeColor + """>（" + s2 + "</font>"
                    End If
                    mytext = rest
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' Reads text that starts just after a （, returns it through the matching ）, and sets RR to
    ''' what follows. A nested （ recurses and its text is appended, but the nested flag is
    ''' discarded. NumFlag becomes True only for a run of full-width digits starting with 1 to 9, or
    ''' of ｉ, ｖ, ｘ, placed right at the start and closed by ）. So "１２）以下" returns "１２）" with RR "以下"
    ''' and NumFlag True, while "第１）" leaves NumFlag False.
    ''' </summary>
    Public Function GetUntilRightParen(ByVal mytext As String, ByRef RR As String, ByRef NumFlag As Boolean) As String
        Dim str1 As String
        Dim rest As String
        Dim judge As Boolean
        Dim c As String
        GetUntilRightParen = ""
        NumFlag = False
        Do Until Len(mytext) <= 0
            c = Left(mytext, 1)
            Select Case c
                Case "（"
                    GetUntilRightParen = GetUntilRightParen + "（" + GetUntilRightParen(Mid(mytext, 2), rest, judge)
                    mytext = rest
                Case "）"
                    GetUntilRightParen = GetUntilRightParen + "）"
                    RR = Mid(mytext, 2)
                    Exit Function
                Case "１" To "９"
                    str1 = Left(mytext, 1)
                    mytext = Mid(mytext, 2)
                    Do Until Len(mytext) < 1
                        c = Left(mytext, 1)
                        Select Case c
                            Case "０" To "９"
                                str1 = str1 + Left(mytext, 1)
                                mytext = Mid(mytext, 2)
                            Case "）"
                                str1 = str1 + Left(mytext, 1)
                                mytext = Mid(mytext, 2)
                                If Len(GetUntilRightParen) = 0 Then
                                    NumFlag = True
                                End If
                                GetUntilRightParen = GetUntilRightParen + str1
                                RR = mytext
                                Exit Function
                            Case Else
                                GetUntilRightParen = GetUntilRightParen + str1
                                ' Digits followed by any other character are kept as ordinary
                                ' text. That character is left for the outer loop, so a later ）
                                ' ends the scan with NumFlag still False.
                                Exit Do
                        End Select
                    Loop
                    ' At the end of the text the collected characters are kept as well.
                    If Len(mytext) < 1 Then GetUntilRightParen = GetUntilRightParen + str1
                Case "ｉ", "ｖ", "ｘ"
                    str1 = Left(mytext, 1)
                    mytext = Mid(mytext, 2)
                    Do Until Len(mytext) < 1
                        c = Left(mytext, 1)
                        Select Case c
                            Case "ｉ", "ｖ", "ｘ"
                                str1 = str1 + Left(mytext, 1)
                                mytext = Mid(mytext, 2)
                            Case "）"
                                str1 = str1 + Left(mytext, 1)
                                mytext = Mid(mytext, 2)
                                If Len(GetUntilRightParen) = 0 Then
                                    NumFlag = True
                                End If
                                GetUntilRightParen = GetUntilRightParen + str1
                                RR = mytext
                                Exit Function
                            Case Else
                                GetUntilRightParen = GetUntilRightParen + str1
                                Exit Do
                        End Select
                    Loop
                    ' At the end of the text the collected characters are kept as well.
                    If Len(mytext) < 1 Then GetUntilRightParen = GetUntilRightParen + str1
                Case Else
                    GetUntilRightParen = GetUntilRightParen + Left(mytext, 1)
                    mytext = Mid(mytext, 2)
            End Select
        Loop

        ' Reached only when no closing ） was found. mytext is empty here, so RR becomes empty.
        RR = mytext
    End Function
End Module
