''' <summary>
''' The rules the lookups rest on: article numbers, kanji numerals, parentheses, the HTML, the URL
''' encoding, the clipboard copy and the lock keys.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' The form is never shown here; its members are called directly.
    ''' </summary>
    Private ReadOnly Palette As New パレット()

    Private Function ConvToNumber(ByVal KNum As String) As Integer
        ' ConvToNumber is not public, so it is called by reflection. Its boxed result is converted
        ' to Integer on return.
        Return GetType(パレット).GetMethod("ConvToNumber", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Palette, {KNum})
    End Function

    <Theory>
    <InlineData("12-3", "第十二条の三")>
    <InlineData("１２ー３", "第十二条の三")>
    <InlineData(" 12 - 3 ", "第十二条の三")>
    <InlineData("第四条", "第四条")>
    Public Sub NormalizeANumWritesTheArticleInKanji(ByVal Typed As String, ByVal Article As String)
        ' The cases show that full-width digits and ー are accepted, spaces are dropped, and text
        ' already in kanji passes through unchanged.
        Assert.Equal(Article, Palette.NormalizeANum(Typed))
    End Sub

    <Fact>
    Public Sub KanjiNumeralsAndNumbersAreInverses()
        ' 110 gives 百十, with no 一 before 百 or 十. 105 gives 百五, with no sign for the empty tens.
        Assert.Equal("百十", Palette.ConvToKansuuji(110))
        Assert.Equal("十二", Palette.ConvToKansuuji(12))
        Assert.Equal("百五", Palette.ConvToKansuuji(105))
        Assert.Equal("千二百三十四", Palette.ConvToKansuuji(1234))
        ' The round trip from 1 to 1999 covers every digit position up to the thousands.
        For Number = 1 To 1999
            Assert.Equal(Number, ConvToNumber(Palette.ConvToKansuuji(Number)))
        Next
    End Sub

    <Theory>
    <InlineData("同号（１２）に", "同号（１２）に")>
    <InlineData("表（ｉｉ）に", "表（ｉｉ）に")>
    <InlineData("住所（仮のもの）を", "住所<font size=-1 color=""royalblue"">（仮のもの）</font>を")>
    <InlineData("第一号（定義（見本者））に", "第一号<font size=-1 color=""royalblue"">（定義（見本者））</font>に")>
    <InlineData("「見本（例）」による", "「見本（例）」による")>
    <InlineData("「見本（例）による", "「見本（例）による")>
    <InlineData("見本（未完", "見本<font size=-1 color=""royalblue"">（未完</font>")>
    Public Sub MakeParenSmallerShrinksWordingGroupsOnly(ByVal Text As String, ByVal Html As String)
        ' By these cases, parentheses holding only digits or letters stay as they are. Wording in
        ' parentheses is wrapped once, nested parentheses included, and an unclosed group is
        ' wrapped to the end. Text after 「 is left alone even when the 」 never comes.
        Assert.Equal(Html, MakeParenSmaller(Text, "royalblue"))
    End Sub

    ''' <summary>
    ''' The sample article holds two paragraphs, an item with two columns and a subitem, and a table
    ''' cell with rowspan.
    ''' </summary>
    Private Const Article As String =
        "<Article Num=""2""><ArticleCaption>（定義）</ArticleCaption><ArticleTitle>第二条</ArticleTitle>" &
        "<Paragraph Num=""1""><ParagraphNum/><ParagraphSentence><Sentence>第一項の文。</Sentence></ParagraphSentence>" &
        "<Item Num=""1""><ItemTitle>一</ItemTitle><ItemSentence><Column Num=""1""><Sentence>見本者</Sentence></Column>" &
        "<Column Num=""2""><Sentence>住所（仮）を有する者</Sentence></Column></ItemSentence>" &
        "<Subitem1 Num=""1""><Subitem1Title>イ</Subitem1Title><Subitem1Sentence><Sentence>細目の文</Sentence></Subitem1Sentence></Subitem1></Item>" &
        "<TableStruct><Table><TableRow><TableColumn rowspan=""2""><Sentence>行</Sentence></TableColumn>" &
        "<TableColumn><Sentence>列</Sentence></TableColumn></TableRow></Table></TableStruct></Paragraph>" &
        "<Paragraph Num=""2""><ParagraphNum>２</ParagraphNum><ParagraphSentence><Sentence>第二項の文。</Sentence></ParagraphSentence></Paragraph></Article>"

    Private Function Html() As String
        Dim Doc As New MSXML2.DOMDocument60
        Doc.loadXML(Article)
        ' The article is parsed again on each call, and carriage returns are removed so the
        ' expected strings can be compared directly.
        Return XMLtoHTML("見本法", "見本番号", Doc.selectSingleNode("Article").childNodes).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub XMLtoHTMLNumbersParagraphsAfterTheFirst()
        Assert.Contains("<span class=""ParagraphNum""></span>第一項の文。</div>", Html())
        ' The first paragraph's ParagraphNum is empty, so its span stays empty. The second
        ' paragraph's number is royalblue and is followed by a full-width space.
        Assert.Contains("<span class=""ParagraphNum""><font color=""royalblue"">２</font>　</span>第二項の文。</div>", Html())
    End Sub

    <Fact>
    Public Sub XMLtoHTMLNestsSubitemsInItems()
        Assert.Contains("<div class=""Item""><div class=""ItemSentence""><span class=""ItemTitle""><font color=""royalblue"">一</font></span>", Html())
        ' The Subitem1 div closes inside the Item div, so a subitem nests within its item.
        Assert.Contains("</div><div class=""Subitem1""><div class=""Subitem1Sentence""><span class=""Subitem1Title""><font color=""royalblue"">イ</font></span>　細目の文</div></div></div>", Html())
    End Sub

    <Fact>
    Public Sub XMLtoHTMLShowsTheFirstColumnBoldPurple()
        ' The first column is bold purple. The second column follows after a full-width space, and
        ' its parentheses are shrunk as MakeParenSmaller does.
        Assert.Contains("</span>　<b><font color=""purple"">見本者</font></b>　住所<font size=-1 color=""royalblue"">（仮）</font>を有する者</div>", Html())
    End Sub

    <Fact>
    Public Sub XMLtoHTMLCopiesATableCellsRowspan()
        ' The cell's rowspan is copied onto the td, and each cell gets a border class for all four
        ' sides.
        Assert.Contains("border_left_1' rowspan=2><div class='Sentence'>行</div></td><td class='TableColumn border_top_1 border_right_1 border_bottom_1 border_left_1'><div class='Sentence'>列</div>", Html())
    End Sub

    <Fact>
    Public Sub EncodeUTF8EncodesEveryByte()
        ' Every UTF-8 byte is percent-encoded. The three bytes of 第 become three escapes, and even
        ' the ASCII 1 becomes %31.
        Assert.Equal("%E7%AC%AC", encodeUTF8("第"))
        Assert.Equal("%31", encodeUTF8("1"))
    End Sub

    <Fact>
    Public Sub CopyTextTakesTextThatEndsMidCharacterInUTF8()
        Assert.True(CopyText("§第一条"))
    End Sub

    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    <Fact>
    Public Sub RecoverKeyModesUndoesAChangedLockKey()
        SaveKeyModes()
        Dim Before = Numerical
        ' Virtual key &H90 is NumLock. Only a key-down is sent, which toggles its state. Saving
        ' again after RecoverKeyModes must read the state that was first saved.
        keybd_event(&H90, 0, 0, 0)
        RecoverKeyModes()
        SaveKeyModes()
        Assert.Equal(Before, Numerical)
    End Sub
End Class
