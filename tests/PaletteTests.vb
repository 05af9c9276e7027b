<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The palette's jobs, each through the program's own start and buttons.
''' </summary>
Public Class PaletteTests
    Implements IDisposable

    Private ReadOnly Palette As パレット

    Public Sub New()
        ' The start: My.Application creates the main form as the program does when it runs.
        Dim App As New My.MyApplication()
        Dim Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(My.MyApplication).GetMethod("OnCreateMainForm", Flags).Invoke(App, Nothing)
        Palette = GetType(My.MyApplication).GetProperty("MainForm", Flags).GetValue(App)
        Palette.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Palette.Close()
    End Sub

    ''' <summary>
    ''' Runs an action and returns what it printed on standard output.
    ''' </summary>
    Private Function Printed(ByVal Action As Action) As String
        Dim Original = Console.Out
        Dim Output As New IO.StringWriter()
        Console.SetOut(Output)
        Try
            Action()
        Finally
            Console.SetOut(Original)
        End Try
        Return Output.ToString()
    End Function

    Private Sub Click(ByVal Name As String)
        DirectCast(Palette.Controls(Name), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub StartShowsThePalette()
        Dim Laws = {"所法", "所令", "所規", "相法", "相令", "相規", "法法", "法令", "法規", "消法", "消令", "消規",
                    "措法", "措令", "措規", "通法", "通令", "通規", "徴法", "徴令", "徴規", "憲法"}
        For Each Law In Laws
            Assert.Equal(Law, Palette.Controls(Law).Text)
        Next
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
                     Printed(Sub() Click("その他")).Replace(vbCr, ""))
    End Sub
End Class
