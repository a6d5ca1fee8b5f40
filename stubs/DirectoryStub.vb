' Stand-in for the closed directory service (Category and directorySearch on api.dir.yahoo.co.jp) and for
' the whois servers on port 43, so that Lingle can run and be tested here. It is reached as an HTTP proxy
' and computes every answer from a data file (sample.txt shows its form) and the request.
' Usage: DirectoryStub.exe data-file [proxy-port (8080)] [whois-port (43)]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Web

''' <summary>
''' Answers HTTP proxy requests for category listings and site searches, and one-line whois queries,
''' on loopback ports, building every reply from the tab-separated records of the data file, which
''' is read anew for each request. Serve starts one background thread per port; that thread accepts
''' connections one at a time, hands each stream to the matching answer routine, and writes any
''' exception to standard error before taking the next connection.
''' </summary>
Public Module DirectoryStub

    Sub Main(ByVal args As String())
        Serve(args(0), If(args.Length > 1, CInt(args(1)), 8080), If(args.Length > 2, CInt(args(2)), 43))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Serve(ByVal dataFile As String, ByVal proxyPort As Integer, ByVal whoisPort As Integer)
        Listen(proxyPort, Sub(stream) AnswerHttp(stream, dataFile))
        Listen(whoisPort, Sub(stream) AnswerWhois(stream, dataFile))
    End Sub

    Private Sub Listen(ByVal port As Integer, ByVal answer As Action(Of NetworkStream))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim worker As New Thread(Sub()
                                     Do
                                         Using client As TcpClient = listener.AcceptTcpClient()
                                             Try
                                                 answer(client.GetStream())
                                             Catch ex As Exception
                                                 Console.Error.WriteLine(ex)
                                             End Try
                                         End Using
                                     Loop
                                 End Sub)
        worker.IsBackground = True
        worker.Start()
    End Sub

    ' Tab-separated records of one kind: category/path/title, site/category path/title/summary/url/created,
    ' whois/domain/date.
    Private Function Records(ByVal dataFile As String, ByVal kind As String) As List(Of String())
        Return (From line In File.ReadAllLines(dataFile, Encoding.UTF8)
                Let fields = line.Split(vbTab)
                Where fields(0) = kind
                Select fields).ToList()
    End Function

    Private Sub AnswerHttp(ByVal stream As NetworkStream, ByVal dataFile As String)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim target As New Uri(reader.ReadLine().Split(" "c)(1))
        Do While reader.ReadLine() <> ""
        Loop
        Dim query = HttpUtility.ParseQueryString(target.Query)
        Dim answer As XElement
        If target.AbsolutePath.EndsWith("/Category") Then
            answer = Category(dataFile, query("path"))
        Else
            answer = Search(dataFile, query("query"), "/" & query("path"), CInt(query("start")), CInt(query("results")))
        End If
        Dim body As Byte() = Encoding.UTF8.GetBytes(answer.ToString())
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf &
                                                     "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub

    ' The category at path and its direct subcategories.
    Private Function Category(ByVal dataFile As String, ByVal path As String) As XElement
        Dim categories = Records(dataFile, "category")
        Dim prefix As String = path.TrimEnd("/"c) & "/"
        Return <ResultSet>
                   <Category>
                       <Title><%= If(path = "/", "トップ", Title(categories, path)) %></Title>
                       <Path><%= path %></Path>
                       <%= From c In categories
                           Where c(1).StartsWith(prefix) AndAlso c(1).IndexOf("/"c, prefix.Length) < 0
                           Select <Item><Title><%= c(2) %></Title><Path><%= c(1) %></Path></Item> %>
                   </Category>
               </ResultSet>
    End Function

    Private Function Title(ByVal categories As List(Of String()), ByVal path As String) As String
        Return (From c In categories Where c(1) = path Select c(2)).FirstOrDefault()
    End Function

    ' The sites in scope and below it whose title or summary holds keyword, results of them from start.
    Private Function Search(ByVal dataFile As String, ByVal keyword As String, ByVal scope As String,
                            ByVal start As Integer, ByVal results As Integer) As XElement
        Dim categories = Records(dataFile, "category")
        Dim hits = (From s In Records(dataFile, "site")
                    Where (scope = "/" OrElse s(1) = scope OrElse s(1).StartsWith(scope & "/")) AndAlso
                          (s(2).Contains(keyword) OrElse s(3).Contains(keyword))).ToList()
        Dim page = hits.Skip(start - 1).Take(results).ToList()
        Return <SiteSearchResults TotalCount=<%= hits.Count %> Count=<%= page.Count %> Start=<%= start %>>
                   <%= From s In page
                       Select <Item>
                                  <Title><%= s(2) %></Title>
                                  <Summary><%= s(3) %></Summary>
                                  <Url><%= s(4) %></Url>
                                  <ClickUrl><%= s(4) %></ClickUrl>
                                  <Created><%= s(5) %></Created>
                                  <Parent><%= s(1) %></Parent>
                                  <ParentName><%= Title(categories, s(1)) %></ParentName>
                                  <ParentCategoryUrl><%= s(1) & "/" %></ParentCategoryUrl>
                                  <ParentCategoryClickUrl><%= s(1) & "/" %></ParentCategoryClickUrl>
                                  <Type>site</Type>
                                  <Adult>0</Adult>
                                  <New>0</New>
                                  <Picks>0</Picks>
                                  <Cool>0</Cool>
                              </Item> %>
               </SiteSearchResults>
    End Function

    ' One query line (a .jp domain has /e after it); the answer carries the date line that the
    ' domain's registry gives, or none when the data lacks the domain.
    Private Sub AnswerWhois(ByVal stream As NetworkStream, ByVal dataFile As String)
        Dim domain As String = New StreamReader(stream, Encoding.ASCII).ReadLine().Replace("/e", "").Trim()
        Dim whoisDate As String = (From w In Records(dataFile, "whois") Where w(1) = domain Select w(2)).FirstOrDefault()
        Dim answer As String = "Domain Name: " & domain & vbCrLf
        If whoisDate Is Nothing Then
            answer = "No match for """ & domain & """." & vbCrLf
        ElseIf domain.EndsWith(".co.jp") Then
            answer &= "[Last Update] " & whoisDate.Replace("-", "/") & vbCrLf
        ElseIf domain.EndsWith(".jp") Then
            answer &= "[Expires on] " & whoisDate.Replace("-", "/") & vbCrLf
        ElseIf domain.EndsWith(".biz") Then
            answer &= "Domain Expiration Date: " & whoisDate & vbCrLf
        Else
            answer &= "Expiration Date: " & whoisDate & vbCrLf
        End If
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(answer)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

End Module
