' Stand-in for the e-Gov law API (version 1), its articles call only:
'   GET …/api/1/articles;lawNum=<law number>;article=<article, e.g. 第十二条の三>
' answered from the sample laws, in e-Gov's law XML, in the laws folder beside this program. Any
' other address gets a 404 HTML page.
' Start it with the port to listen on, 127.0.0.1 only: ElawsApi.exe 8089
Public Module ElawsApi
    Public Sub Main(ByVal Args As String())
        Dim Listener As New Net.HttpListener()
        Listener.Prefixes.Add("http://127.0.0.1:" & Args(0) & "/")
        Listener.Start()
        Do
            Dim Context = Listener.GetContext()
            Dim Page = "<html><body>404 Not Found</body></html>"
            If Context.Request.RawUrl.Split(";"c)(0).EndsWith("/api/1/articles") Then
                Page = Answer(Context.Request.RawUrl).ToString()
                Context.Response.ContentType = "application/xml; charset=UTF-8"
            Else
                Context.Response.StatusCode = 404
                Context.Response.ContentType = "text/html; charset=UTF-8"
            End If
            Dim Body = Text.Encoding.UTF8.GetBytes(Page)
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
            Context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' Finds the asked article by the law's LawNum and the article's ArticleTitle. Code 0 carries
    ''' the article in LawContents; an unknown law or article gets Code 1 and no LawContents.
    ''' </summary>
    Private Function Answer(ByVal RawUrl As String) As XElement
        Dim Values As New Dictionary(Of String, String)
        For Each Part In RawUrl.Split(";"c).Skip(1)
            Dim Pair = Part.Split({"="c}, 2)
            If Pair.Length = 2 Then Values(Pair(0)) = Uri.UnescapeDataString(Pair(1))
        Next
        Dim LawNum = "", ArticleTitle = ""
        Values.TryGetValue("lawNum", LawNum)
        Values.TryGetValue("article", ArticleTitle)
        Dim Found = (From File In IO.Directory.GetFiles(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "laws"), "*.xml")
                     Let Law = XElement.Load(File)
                     Where Law.<LawNum>.Value = LawNum
                     From Article In Law.Descendants("Article")
                     Where Article.<ArticleTitle>.Value = ArticleTitle
                     Select Article).FirstOrDefault()
        If Found Is Nothing Then
            Return <DataRoot><Result><Code>1</Code><Message>該当する条文が見つかりません。</Message></Result></DataRoot>
        End If
        Return <DataRoot>
                   <Result><Code>0</Code><Message/></Result>
                   <ApplData>
                       <LawNum><%= LawNum %></LawNum>
                       <Article><%= ArticleTitle %></Article>
                       <LawContents><%= Found %></LawContents>
                   </ApplData>
               </DataRoot>
    End Function
End Module
