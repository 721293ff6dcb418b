' Stand-in for the place-name search site that Form7 asks (its maps page), which is gone, and these
' machines have no internet. Form7 reaches it through the proxy setting (http_proxy), so it reads the
' whole URL from the request line. It searches places.txt beside it (city,name,longitude,latitude,
' address) and answers ten places a page in the GB2312 page that Form7 parses.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module Program
    Private ReadOnly gb2312 As Encoding = Encoding.GetEncoding("gb2312")

    Sub Main(ByVal args() As String)
        Dim places() As String = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "places.txt"))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SearchServer: listening on port {0}", args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New IO.StreamReader(stream, Encoding.ASCII)
                Dim requestLine As String = reader.ReadLine()
                Do While reader.ReadLine() <> ""  'the request's headers
                Loop
                Dim target As String = requestLine.Split(" "c)(1)
                Dim query = Web.HttpUtility.ParseQueryString(target.Substring(target.IndexOf("?") + 1), gb2312)
                Dim page() As Byte = gb2312.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/html; charset=gb2312" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & ResultPage(places, query("wd"), CInt(query("cp"))))
                stream.Write(page, 0, page.Length)
                Console.WriteLine("SearchServer: {0}, page {1}", query("wd"), query("cp"))
            End Using
        Loop
    End Sub

    Private Function ResultPage(ByVal places() As String, ByVal words As String, ByVal page As Integer) As String
        Dim keywords() As String = words.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim found = places.Select(Function(line) line.Split(","c)).Where(Function(place) keywords.All(Function(word) place(1).Contains(word) OrElse place(4).Contains(word))).ToList()
        Dim html As New StringBuilder("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=gb2312""></head><body>" & vbLf)
        If found.Count = 0 Then Return html.Append("<div>没有找到相关地点</div></body></html>").ToString()
        html.AppendFormat("<div>共查找到<font color=""red"">{0}</font>个地点</div>" & vbLf & "<script type=""text/javascript"">" & vbLf, found.Count)
        For Each place In found.Skip((page - 1) * 10).Take(10)
            html.AppendFormat("infos.push({{city:""{0}"",n:""{1}"",lng:{2},lat:{3},address:""{4}"",}});" & vbLf, place(0), place(1), CLng(Val(place(2)) * 100000), CLng(Val(place(3)) * 100000), place(4))
        Next
        Return html.Append("</script></body></html>").ToString()
    End Function
End Module
