' Stand-in for the server-list web site that TalviTo reads its player count from. It serves
' GET /server_info/<address>/ on 127.0.0.1 (port from the first argument, 8027 when none) as a
' plain page with the two spans TalviTo looks for; N and M come from players.txt ("N M") in the
' working directory, read at every request. A players.txt that starts with a word (e.g. "Wartung")
' gets a page of that word without the spans, as a maintenance page. Any other path gets 404.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

Module GameTracker
    Sub Main(ByVal args As String())
        Dim port As String = If(args.Length > 0, args(0), "8027")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" + port + "/")
        listener.Start()
        Console.WriteLine("Serving http://127.0.0.1:" + port + "/server_info/<address>/")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim page As String = ""
            If context.Request.HttpMethod = "GET" AndAlso Regex.IsMatch(context.Request.Url.AbsolutePath, "^/server_info/[^/]+/$") Then
                Dim players() As String = File.ReadAllText("players.txt").Split()
                If Not IsNumeric(players(0)) Then
                    page = "<html><body>" + players(0) + "</body></html>"
                Else
                    page = "<html><body>Spieler: <span id=""HTML_num_players"">" + players(0) + "</span> / <span id=""HTML_max_players"">" + players(1) + "</span></body></html>"
                End If
            Else
                context.Response.StatusCode = 404
            End If
            Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(page)
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub
End Module
