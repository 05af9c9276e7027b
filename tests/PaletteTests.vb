<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the palette does, each through the program's own start and buttons.
''' </summary>
Public Class PaletteTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own main form, and Dispose
    ''' closes it again.
    ''' </summary>
    Private ReadOnly Palette As パレット

    ''' <summary>
    ''' Starts the e-Gov law API stand-in on a free port and points the program at it.
    ''' </summary>
    Shared Sub New()
        ' Binding to port 0 lets the system choose a free port. The listener is stopped at once so
        ' that ElawsApi can bind the same port.
        Dim Probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port = DirectCast(Probe.LocalEndpoint, Net.IPEndPoint).Port
        Probe.Stop()
        ' ElawsApi.Main loops forever, so it runs on a background thread, which does not keep the
        ' test process alive after the last test.
        Dim Server As New Threading.Thread(Sub() ElawsApi.Main({Port.ToString()})) With {.IsBackground = True}
        Server.Start()
        ' The static constructor runs before the first test instance, so the program reads this
        ' address from its very first lookup.
        Environment.SetEnvironmentVariable("ELAWS_API", "http://127.0.0.1:" & Port & "/api/1")
        ' The loop waits for the listener to accept a TCP connection, trying up to 100 times 100
        ' ms, about ten seconds.
        For Attempt = 1 To 100
            Try
                Using New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub New()
        ' The start: My.Application creates the main form as the program does when it runs.
        Dim App As New My.MyApplication()
        Dim Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' OnCreateMainForm and MainForm are not public, so they are reached by reflection with
        ' NonPublic and Instance.
        GetType(My.MyApplication).GetMethod("OnCreateMainForm", Flags).Invoke(App, Nothing)
        Palette = GetType(My.MyApplication).GetProperty("MainForm", Flags).GetValue(App)
        ' datFile is reset before each test, so a file path left by an earlier test is never
        ' checked again.
        datFile = Nothing
        Palette.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Palette.Close()
    End Sub

    ''' <summary>
    ''' dup and dup2 redirect file descriptor 1 itself. That catches output from native code too,
    ''' not only what goes through Console.
    ''' </summary>
    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal oldfd As Integer, ByVal newfd As Integer) As Integer

    ''' <summary>
    ''' Runs an action and returns what it printed on standard output, the native stand-in's
    ''' output included.
    ''' </summary>
    Private Function Printed(ByVal Action As Action) As String
        Dim Path = IO.Path.GetTempFileName()
        ' The original stdout is kept in Saved so it can be put back. Capturing fd 1 is
        ' process-wide, which is one reason the assembly turns off parallel tests.
        Dim Saved = dup(1)
        Using Capture As New IO.FileStream(Path, IO.FileMode.Create)
            dup2(Capture.SafeFileHandle.DangerousGetHandle().ToInt32(), 1)
            Try
                Action()
            Finally
                ' Console.Out is flushed while fd 1 still points at the temp file. Without this,
                ' buffered text would land on the real stdout after the restore. The Finally
                ' restores fd 1 even when the action throws.
                Console.Out.Flush()
                dup2(Saved, 1)
            End Try
        End Using
        ' Carriage returns are dropped, so expected output can be written with vbLf alone.
        Printed = IO.File.ReadAllText(Path).Replace(vbCr, "")
        IO.File.Delete(Path)
    End Function

    Private Sub Click(ByVal Name As String)
        ' Controls(Name) finds the button by its Name, and PerformClick raises Click as a user
        ' click would.
        DirectCast(Palette.Controls(Name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Looks the article up in article mode with 所法 and returns the HTML file's text.
    ''' </summary>
    Private Function LookUp(ByVal Article As String) As String
        Palette.条文番号.Text = Article
        Dim Output = Printed(Sub() Click("所法"))
        ' This is exact equality: a lookup must print a single Navigate to the article file and
        ' nothing else.
        Assert.Equal("Navigate " & Palette.ConvertURL(datFile) & vbLf, Output)
        Return IO.File.ReadAllText(datFile)
    End Function

    ''' <summary>
    ''' Clicks a step button and checks the article it shows.
    ''' </summary>
    Private Sub StepTo(ByVal Button As String, ByVal Article As String, ByVal Sentence As String)
        Dim Output = Printed(Sub() Click(Button))
        Assert.Equal(Article, Palette.条文番号.Text)
        ' Only the end of the output is checked, so anything printed before the final Navigate is
        ' accepted.
        Assert.EndsWith("Navigate " & Palette.ConvertURL(datFile) & vbLf, Output)
        Assert.Contains(Sentence, IO.File.ReadAllText(datFile))
    End Sub

    <Fact>
    Public Sub StartShowsThePalette()
        Dim Laws = {"所法", "所令", "所規", "相法", "相令", "相規", "法法", "法令", "法規", "消法", "消令", "消規",
                    "措法", "措令", "措規", "通法", "通令", "通規", "徴法", "徴令", "徴規", "憲法"}
        For Each Law In Laws
            Assert.Equal(Law, Palette.Controls(Law).Text)
        Next
        ' The 22 law buttons plus six other controls make 28.
        Assert.Equal(28, Palette.Controls.Count)
        Assert.True(Palette.条文モード.Checked)
        Assert.Equal("1", Palette.条文番号.Text)
        Assert.False(Palette.前条.Enabled)
        Assert.False(Palette.次条.Enabled)
        Assert.NotNull(Palette.Icon)
    End Sub

    <Fact>
    Public Sub OtherLawsOpensTheSearchPage()
        Assert.Equal("Navigate https://elaws.e-gov.go.jp/search/elawsSearch/elaws_search/lsg0100/" & vbLf,
                     Printed(Sub() Click("その他")))
    End Sub

    <Fact>
    Public Sub FullLawPageFindsTheArticle()
        Palette.条文モード.Checked = False
        Palette.条文番号.Text = "12-3"
        ' In full-law mode, "12-3" becomes 第十二条の三. The whole law page is opened, then F3, the
        ' clipboard text, Shift+Insert and a space are sent. The space shows as two spaces after
        ' SendKeys.
        Assert.Equal("Navigate https://elaws.e-gov.go.jp/search/elawsSearch/elaws_search/lsg0500/viewContents?lawId=340AC0000000033" & vbLf &
                     "SendKeys {F3}" & vbLf & "Clipboard 第十二条の三" & vbLf & "SendKeys +{INSERT}" & vbLf & "SendKeys  " & vbLf,
                     Printed(Sub() Click("所法")))
    End Sub

    <Fact>
    Public Sub ArticleModeShowsTheArticle()
        Dim Html = LookUp("4-2")
        Assert.Contains("所得税法（昭和四十年法律第三十三号）", Html)
        Assert.Contains("第四条の二", Html)
        Assert.Contains("見本者は、見本の申告をしなければならない。", Html)
        Assert.True(Palette.前条.Enabled)
        Assert.True(Palette.次条.Enabled)
    End Sub

    <Fact>
    Public Sub ArticleTheLawLacksChangesNothing()
        Palette.条文番号.Text = "999"
        ' An article the law lacks prints nothing at all, and the step buttons stay disabled.
        Assert.Equal("", Printed(Sub() Click("所法")))
        Assert.False(Palette.前条.Enabled)
    End Sub

    <Fact>
    Public Sub PreviousArticleSkipsAMissingNumber()
        LookUp("6")
        ' Going back from 第六条 expects 第四条の三, so the missing 第五条 is skipped and the last branch of
        ' 第四条 is taken.
        StepTo("前条", "第四条の三", "前条の申告は、見本の書面によりする。")
    End Sub

    <Fact>
    Public Sub NextArticleFindsBranchesAndSkipsAMissingNumber()
        LookUp("4-2")
        StepTo("次条", "第四条の三", "前条の申告は、見本の書面によりする。")
        StepTo("次条", "第六条", "見本の申告は、見本の年の翌年までにしなければならない。")
    End Sub

    <Fact>
    Public Sub PreviousArticleStaysAtTheFirstArticle()
        LookUp("1")
        StepTo("前条", "第一条", "この見本は、所得の見本について")
    End Sub

    <Fact>
    Public Sub PreviousArticleFindsTheLargestOfManyBranches()
        LookUp("3")
        ' Going back from 第三条 expects 第二条の十一, the largest of its branches, not the bare 第二条.
        StepTo("前条", "第二条の十一", "枝番号の見本の十。")
    End Sub

    <Fact>
    Public Sub StepsGiveUpWhenNoArticleIsFound()
        LookUp("12-3")
        ' 第十二条の三 has no next article in the sample law, so Next prints nothing and keeps the
        ' number.
        Assert.Equal("", Printed(Sub() Click("次条")))
        Assert.Equal("第十二条の三", Palette.条文番号.Text)
        ' The server now answers with an HTML error page.
        Dim Api = Environ("ELAWS_API")
        Environment.SetEnvironmentVariable("ELAWS_API", Api.Replace("/api/1", "/error"))
        Try
            For Each Button In {"前条", "次条"}
                Assert.Equal("", Printed(Sub() Click(Button)))
                Assert.Equal("第十二条の三", Palette.条文番号.Text)
            Next
        Finally
            Environment.SetEnvironmentVariable("ELAWS_API", Api)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingDeletesTheArticleFile()
        LookUp("1")
        Palette.Close()
        ' Closing the form must remove the article file that LookUp wrote.
        Assert.False(IO.File.Exists(datFile))
    End Sub
End Class
