' Stand-in for the remote exchange server, which can't be had here. It listens on 127.0.0.1 at
' the port given as its argument (default 9100), serves one BBSIML connection at a time, checks
' the login line and then answers every line it receives with "ACK " and that line.
Module RemoteServer
    Sub Main(ByVal pArgs() As String)
        Dim lPort As Integer = If(pArgs.Length > 0, CInt(pArgs(0)), 9100)
        Dim lListener As New TcpListener(IPAddress.Loopback, lPort)
        lListener.Start()
        Console.WriteLine("Remote stand-in listening on 127.0.0.1:" & lPort)
        While True
            Using lClient As TcpClient = lListener.AcceptTcpClient()
                Dim lReader As New StreamReader(lClient.GetStream())
                Dim lWriter As New StreamWriter(lClient.GetStream())
                lWriter.AutoFlush = True
                Dim lLogin As String = lReader.ReadLine()
                If lLogin Is Nothing Then Continue While
                Console.WriteLine("login: " & lLogin)
                ' Fields: request code (10), member ID (10), login ID (25), BBS ID (30), header (1).
                If lLogin.StartsWith("1900") AndAlso lLogin.Length >= 20 AndAlso lLogin.Substring(10, 10).Trim() <> "" Then
                    lWriter.WriteLine("1901Login Accepted")
                Else
                    lWriter.WriteLine("1903Login Rejected: Invalid Request Or Member ID")
                    Continue While
                End If
                Dim lLine As String = lReader.ReadLine()
                While lLine IsNot Nothing
                    Console.WriteLine("received: " & lLine)
                    lWriter.WriteLine("ACK " & lLine)
                    lLine = lReader.ReadLine()
                End While
                Console.WriteLine("BBSIML left")
            End Using
        End While
    End Sub
End Module
