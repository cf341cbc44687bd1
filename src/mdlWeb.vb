' Downloads the server's info page and returns it as UTF-8 text, or returns a negative code as a
' string that Form1 maps to a message. The codes are -3 with no network, -1 when the download
' fails, -2 when decoding fails and -4 for any other exception.
Imports System.Net
Module mdlWeb
    Public Function GetWebData() As String
        Dim bytx As Byte()
        Try
            If My.Computer.Network.IsAvailable Then
                Dim webx As New WebClient
                ' With no proxy set, the request goes straight to the host.
                webx.Proxy = Nothing
                ' TALVITO_URL can point the fetch at another site root (scheme, host and port).
                Dim strRoot As String = Environ("TALVITO_URL")
                If strRoot = "" Then strRoot = "http://www.gametracker.com"
                Try
                    bytx = webx.DownloadData(strRoot + "/server_info/203.0.113.153:27960/")
                Catch
                    Return "-1"
                End Try
                Try
                    Return System.Text.Encoding.UTF8.GetString(bytx)
                Catch
                    Return "-2"
                End Try
            Else
                Return "-3"
            End If
        Catch ex As Exception
            Return "-4"
        End Try
    End Function
End Module
