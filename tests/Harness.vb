''' <summary>
''' One run of the built BBSIML.exe under mono in a temporary folder, with its own Settings.ini on
''' free loopback ports and a listener that plays the remote server.
''' </summary>
Friend Class Run
    Implements IDisposable

    Private Shared ReadOnly Output As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../../src/bin/Debug/net48"))
    Public Shared ReadOnly Today As String = Date.Today.ToString("ddMMyyyy")
    Public ReadOnly Folder As String = Directory.CreateTempSubdirectory("bbsiml").FullName
    Public ReadOnly Remote As New TcpListener(IPAddress.Loopback, 0)
    Public ReadOnly CtclPort As Integer = FreePort()
    Private ReadOnly lProgram As Process

    Public Sub New(ByVal pDefaultLog As String, Optional ByVal pLogin As String = "MEMBERID=M001|LOGINID=LOGIN01|BBSID=BBS01|DATAHEADER=n", Optional ByVal pRemoteUp As Boolean = True)
        Remote.Start()
        Dim lRemotePort As Integer = If(pRemoteUp, CType(Remote.LocalEndpoint, IPEndPoint).Port, FreePort())
        For Each lPattern In {"*.exe", "*.dll", "*.config"}
            For Each lFile In Directory.GetFiles(Output, lPattern)
                File.Copy(lFile, Path.Combine(Folder, Path.GetFileName(lFile)))
            Next
        Next
        File.WriteAllText(Path.Combine(Folder, "Settings.ini"), "DEFAULTLOG=" & pDefaultLog & vbLf & "REMOTESERVERIP=127.0.0.1" & vbLf &
            "REMOTESERVERPORT=" & lRemotePort & vbLf & "BBSIMLIP=127.0.0.1" & vbLf & "BBSIMLPORT=" & CtclPort & vbLf & pLogin.Replace("|", vbLf) & vbLf)
        Dim lStart As New ProcessStartInfo("mono", "BBSIML.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        lStart.Environment("LANG") = "C"
        ' Xvfb at times refuses a connection just after a killed run's one closes, and mono then
        ' ends at once: such a start is tried again.
        For lTry = 1 To 3
            lProgram = Process.Start(lStart)
            If Not lProgram.WaitForExit(1500) Then Exit For
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        Dim lListener As New TcpListener(IPAddress.Loopback, 0)
        lListener.Start()
        FreePort = CType(lListener.LocalEndpoint, IPEndPoint).Port
        lListener.Stop()
    End Function

    ''' <summary>Waits for BBSIML to connect to the remote listener.</summary>
    Public Function AcceptRemote() As Peer
        Dim lAccept = Remote.AcceptTcpClientAsync()
        Assert.True(lAccept.Wait(20000), "BBSIML did not connect to the remote server")
        Return New Peer(lAccept.Result)
    End Function

    ''' <summary>Accepts BBSIML's login and answers it with 1901.</summary>
    Public Function LoggedInRemote() As Peer
        LoggedInRemote = AcceptRemote()
        LoggedInRemote.Reader.ReadLine()
        LoggedInRemote.Writer.WriteLine("1901Login Accepted")
    End Function

    ''' <summary>Connects a CTCL client, trying again until the listener is open.</summary>
    Public Function ConnectCtcl() As Peer
        For lTry = 1 To 100
            Try
                Return New Peer(New TcpClient("127.0.0.1", CtclPort))
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException("the CTCL listener did not open")
    End Function

    Public Function CtclRefused() As Boolean
        Try
            Using lClient As New TcpClient("127.0.0.1", CtclPort)
                Return False
            End Using
        Catch ex As SocketException
            Return True
        End Try
    End Function

    ''' <summary>The text of a log file the program wrote today, or "" while there is none.</summary>
    Public Function Log(ByVal pName As String) As String
        Dim lPath As String = Path.Combine(Folder, pName & Today)
        Return If(File.Exists(lPath), File.ReadAllText(lPath), "")
    End Function

    Public Shared Function WaitFor(ByVal pCheck As Func(Of Boolean)) As Boolean
        For lTry = 1 To 150
            If pCheck() Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not lProgram.HasExited Then Process.GetProcessById(lProgram.Id).Kill()
        lProgram.WaitForExit()
        Remote.Stop()
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>One end of a TCP connection, read line by line with a time-out.</summary>
Friend Class Peer
    Implements IDisposable
    Public ReadOnly Client As TcpClient
    Public ReadOnly Reader As StreamReader
    Public ReadOnly Writer As StreamWriter

    Public Sub New(ByVal pClient As TcpClient)
        Client = pClient
        Client.ReceiveTimeout = 10000
        Reader = New StreamReader(Client.GetStream())
        Writer = New StreamWriter(Client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Close()
    End Sub
End Class
