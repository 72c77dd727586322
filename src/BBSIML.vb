Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Form that bridges one CTCL client on a local listening socket and one remote server connection.
''' Worker threads do the socket work, and all label updates go through Me.Invoke.
''' </summary>
Public Class BBSIML

    Public Delegate Sub STATUSUPDATE(ByVal lStatusMess As String, ByVal lColorCode As String)
    Public Delegate Sub MSGUPDATE()
    Public Delegate Sub MESSLOG(ByVal lMess As String, ByVal lFileType As Integer)
    Public Delegate Sub ERRORLOG(ByVal lErrorMess As String)

    Private lTCPCListner As TcpListener         'As Object server class
    Private lTCPClientLocal As Socket           'as Object client class
    Private lThreadProcess As Thread            'Thread for Accepting Socket
    Private lRemoteThreadProcess As Thread       'Thread for ReadMsg From MainFrame
    Private lConnected As Boolean = True         'Check connection
    Private lReadLocal As Boolean = False        'Check the Message Come From the ClientA
    Private lReadRemote As Boolean = False       'Check the Message Come From the client B
    Private lLocalWriteStream As StreamWriter    'StreamWriter for Sending Data On Client Socket
    Private lLocalReadStream As StreamReader     'StreamReader for Reading Data From Client Socket
    Private lRemoteWriteStream As StreamWriter   'StreamWriter for Sending Data On Remote Socket
    Private lRemoteReadStream As StreamReader    'StreamReader for Reading Data From Remote Socket
    Private lTCPClientRemote As New TcpClient    'TcpClient to connect at main frame Server

    Private lNetworkStreamLocal As NetworkStream 'Network Stream for Client A
    Private lNetworkStreamRemote As NetworkStream 'Network Stream for Client B

    Private lNetWorkID As String = ""            'NetWork ID Generated For Client
    Private lRandom As New Random                'Random Object For Generating Random Number

    Private lClientMessage As New System.Text.StringBuilder

    ''' <summary>
    ''' First 10-character field of the login line. The server answers "1901" in the first four
    ''' characters when it accepts the login.
    ''' </summary>
    Private lRequestCode As String = "1900"      'Request Code
    Private lAppdownCode As String = "1902"

    Private lErrorFile As String                   'Variable For Storing The Error File Name.
    Private lRemoteSendFile As String             'Variable For Storing the Files Name of Messages Sent to Remote
    Private lRemoteReceiveFile As String             'Variable For Storing the Files Name of Messages Received from Remote
    Private lCTCLSendFile As String              ' Files Of Sending Messages to CTCL
    Private lCTCLReceiveFile As String           ' Files Of Receiving Messages From CTCL


    Private lFile As New File                    ' Create Instance of Write File Class

    Private lServerIp As String                 'Variable For Storing The Main Frame Ip
    Private lServerPort As String               'Variable For Storing The Main Frame Port

    Private lBBSIMLIP As String                 'Variable For Storing The BBSIML IP
    Private lBBSIMLPORT As String               'Variable For Storing The BBSIML Port

    ''' <summary>
    ''' FileWrite selects the error file or the message log by these two values.
    ''' </summary>
    Private lERROR As Integer = 1                      'Variable for Denoting the File is the Error File
    Private lLOG As Integer = 2                       'Variable for Denoting the File is the  Log File

    Private lCommunication As New Communication
    Private lCompress As GZipStream


    Private counter As Integer

    Public gMessageList As ArrayList = ArrayList.Synchronized(New ArrayList) 'Array List for Storing Messages, shared by the reader and sender threads

    ''' <summary>
    ''' Ends SendToCTCLInLoop when False. StartListener sets it True again for each new CTCL client.
    ''' </summary>
    Private lLoop As Boolean = True

    Public Serverflag As Boolean

    Private lStatus As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbl_RemoteStatus.Visible = False

        Me.Location = New Point(0, 0)

        'Creating File Name of Error File  
        lErrorFile = "ErrorFile" + Date.Today.ToString("ddMMyyyy")
        'Creating File Name of Sending Messages to Remote File

        lRemoteSendFile = "ToRemoteSendFile" + Date.Today.ToString("ddMMyyyy")
        'Creating File Name of Receiveing File from Remote Machine
        lRemoteReceiveFile = "FromRemoteReceiveFile" + Date.Today.ToString("ddMMyyyy")
        'Creating File Name for Sending Messages to CTCL
        lCTCLSendFile = "ToCTCLSendFile" + Date.Today.ToString("ddMMyyyy")
        'Creating File Name for Receiving Messages from CTCL
        lCTCLReceiveFile = "FromCTCLReceiveFile" + Date.Today.ToString("ddMMyyyy")

        ' Any value other than "Y" (in any case) starts with both logs off. The checkboxes are
        ' read on every FileWrite, so toggling them takes effect at once.
        If (lFile.ReadParameters("DEFAULTLOG").ToUpper() = "Y") Then
            chkbox_ErrLog.Checked = True
            chkBox_MessLog.Checked = True
        Else
            chkbox_ErrLog.Checked = False
            chkBox_MessLog.Checked = False
        End If

        ' Connecting runs off the UI thread so Load is not blocked by Connect or the login reply.
        ' Status text reaches the labels through Invoke.
        Dim lThreadConnect As New Threading.Thread(AddressOf RemoteConnect)
        lThreadConnect.Start()

        NotifyIcon1.Visible = False

    End Sub

    Private Sub RemoteConnect()
        Try


            lServerIp = lFile.ReadParameters("REMOTESERVERIP")
            lServerPort = lFile.ReadParameters("REMOTESERVERPORT")

            lTCPClientRemote.Connect(lServerIp, CInt(lServerPort))

            If (lTCPClientRemote.Connected = True) Then

                lReadRemote = True
                lNetworkStreamRemote = lTCPClientRemote.GetStream()

                'Creating new Stream Reader Object
                lRemoteReadStream = New StreamReader(lNetworkStreamRemote)
                'Creating new Stream Writer Object
                lRemoteWriteStream = New StreamWriter(lNetworkStreamRemote)

                ' A rejected or failed login returns False, so the remote connection is closed and
                ' neither the CTCL listener nor the remote reader is started. The login reply is
                ' read here, before the reader thread exists, so that thread cannot consume it.
                If (ValidateIMLSettings() = False) Then
                    lTCPClientRemote.Close()
                    Exit Sub
                End If

                Dim lThreadListener As New Threading.Thread(AddressOf StartListener)
                lThreadListener.Start()

                Dim lThreadRemote As New Threading.Thread(AddressOf ProcessReceiveMessageFromRemote)
                lThreadRemote.Start()
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2")
                FileWrite(lERROR, "Unable to Connect Remote Machine", 0)
            End If
        Catch ex As SocketException
            UpdateStatusMess("Connectivity Is Not Available For Remote" + vbCrLf + "Server, Check the Connectivity And Restart IML", "2")
            UpdateCTCLStatusMess("Connectivity For CTCL Will Be Not Available " + vbCrLf + "Due To Unavailability Of Remote Server", "2")
            FileWrite(lERROR, ex.Message, 0)
            lConnected = False
        End Try
    End Sub

    Private Sub RemoteConnect1()
        Try
            lServerIp = lFile.ReadParameters("REMOTESERVERIP")
            lServerPort = lFile.ReadParameters("REMOTESERVERPORT")

            lTCPClientRemote = New TcpClient
            lTCPClientRemote.Connect(lServerIp, CInt(lServerPort))
            If (lTCPClientRemote.Connected = True) Then
                lConnected = True
                lReadRemote = True
                lNetworkStreamRemote = lTCPClientRemote.GetStream()


                'Creating new Stream Reader Object
                lRemoteReadStream = New StreamReader(lNetworkStreamRemote)
                'Creating new Stream Writer Object
                lRemoteWriteStream = New StreamWriter(lNetworkStreamRemote)

                If (ValidateIMLSettings() = False) Then
                    lTCPClientRemote.Close()
                    Exit Sub
                End If

                Dim lThreadListener As New Threading.Thread(AddressOf StartListener)
                lThreadListener.Start()


                Dim lThreadRemote As New Threading.Thread(AddressOf ProcessReceiveMessageFromRemote)
                lThreadRemote.Start()
                lRemoteWriteStream.Flush()
                UpdateStatusMess("Connected to Remote Machine", "1")

            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2")

                FileWrite(lERROR, "Unable to Connect Remote Machine", 0)
            End If
        Catch ex As SocketException
            UpdateStatusMess("PLEASE WAIT, TRY TO RECONNECT...", "2")
            lTCPClientRemote.Close()
            FileWrite(lERROR, ex.ToString, 0)
        End Try
    End Sub


    ''' <summary>
    ''' pFileKind is used only for lLOG: 1 from CTCL, 2 to remote, 3 from remote, 4 to CTCL.
    ''' Delegate Invoke is a direct call, so the write runs on the caller's thread.
    ''' </summary>
    Private Sub FileWrite(ByVal pFileType As Integer, ByVal pMessage As String, ByVal pFileKind As Integer)

        Select Case pFileType

            Case lERROR
                If (chkbox_ErrLog.Checked = True) Then

                    Dim lErrorLogMess As New ERRORLOG(AddressOf UPDATE_ERRORLOG)
                    lErrorLogMess.Invoke(pMessage)
                End If


            Case lLOG
                If (chkBox_MessLog.Checked = True) Then

                    Dim lMessLog As New MESSLOG(AddressOf UPDATE_MESSLOG)
                    lMessLog.Invoke(pMessage, pFileKind)
                End If

        End Select

    End Sub


    ''' <summary>
    ''' Builds the fixed-width login line: 10 + 10 + 25 + 30 + 1 + 5 = 81 characters when each value
    ''' fits. PadRight never truncates, so a longer value shifts every later field.
    ''' </summary>
    Private Function ValidateIMLSettings() As Boolean

        Try
            lClientMessage.Append(lRequestCode.PadRight(10, " "c))
            lClientMessage.Append(lFile.ReadParameters("MEMBERID").Trim.PadRight(10, " "c))
            lClientMessage.Append(lFile.ReadParameters("LOGINID").Trim.PadRight(25, " "c))
            lClientMessage.Append(lFile.ReadParameters("BBSID").Trim.PadRight(30, " "c))
            ' PadRight(1) only turns an empty value into one space. A longer value passes through
            ' whole.
            lClientMessage.Append(lFile.ReadParameters("DATAHEADER").Trim.ToUpper.PadRight(1, " "c))
            lClientMessage.Append("1.01 ")

            'Send the message the remote server
            lRemoteWriteStream.WriteLine(lCommunication.Encryption(lClientMessage.ToString()))
            lRemoteWriteStream.Flush()
            FileWrite(lLOG, lClientMessage.ToString, 2)

            'Getting the Message from Server
            Dim lRemoteSuccessCode As String = lCommunication.Decryption(lRemoteReadStream.ReadLine.ToString())

            FileWrite(lLOG, lRemoteSuccessCode, 3)


            ' The first four characters are the status code. The rest of the line is shown as
            ' status text in blue on success and red otherwise.
            If (lRemoteSuccessCode.Substring(0, 4) = "1901") Then
                UpdateStatusMess(lRemoteSuccessCode.Substring(4, lRemoteSuccessCode.Length - 4), "1")
            Else
                UpdateStatusMess(lRemoteSuccessCode.Substring(4, lRemoteSuccessCode.Length - 4), "2")
                UpdateCTCLStatusMess("Connectivity For CTCL Will Be Not Available " + vbCrLf + "Due To Unavailability Of Remote Server", "2")
                Return False
            End If
        Catch ex As Exception
            ' No reply, or one too short for the status code, is a failed login.
            FileWrite(lERROR, ex.Message, 0)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Reads remote lines, queues them for the CTCL sender and counts them. The loop ends only
    ''' through Exit Sub once lStatus is False.
    ''' </summary>
    Private Sub ProcessReceiveMessageFromRemote()

        Dim lMessage As String = ""

        lStatus = True


        While (lReadRemote)
            Try
                lStatus = True
                ' After login, remote traffic uses Compression and DeCompression, not the
                ' Encryption used for the login line.
                lMessage = Me.lCommunication.DeCompression(Me.lRemoteReadStream.ReadLine)
                ' ReadLine gives Nothing once the remote has closed its side. Closing the socket
                ' makes the next read throw into the Catch below, which sees it disconnected.
                If (lMessage Is Nothing) Then lTCPClientRemote.Client.Close()
                ' In VB a String compared with Nothing is treated as "", so empty lines are skipped.
                If (lMessage <> Nothing) Then
                    'Adding Message into ArraList
                    gMessageList.Add(lMessage)
                    FileWrite(lLOG, lMessage, 3)
                    'Update Record Counter
                    UpdateRecordCount()
                    'End We store the message to the received array.  
                End If


            Catch ex As Exception
                'Whether ClientB Closed The Connection Or Any SocketException Occured 
                'We Display the Disconnection Status on Screen.

                Try

                    ' Stopping the listener makes AcceptSocket throw in StartListener. Its Catch
                    ' then clears lConnected, so no further CTCL client is accepted.
                    If (lTCPClientRemote.Connected = False) Then
                        lTCPCListner.Stop()
                        UpdateStatusMess("Disconnected from Remote Machine" + vbCrLf + "Check the Connectivity And Restart IML", "2")
                        lStatus = False
                    End If

                Catch Ex3 As Exception
                    lStatus = False
                    FileWrite(lERROR, "01:-" + ex.ToString, 0)
                End Try
                Try
                    ' lTCPClientLocal is Nothing if no CTCL client has connected yet. The
                    ' NullReferenceException handler below covers that case.
                    If (lTCPClientLocal.Connected = True) Then
                        lTCPClientLocal.Close()
                        UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                        lLoop = False
                        'Clear Buffer Memory
                        gMessageList.Clear()
                    Else
                        UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                        'Leave the Loop.
                        lLoop = False
                        'Clear Buffer Memory
                        gMessageList.Clear()
                    End If


                Catch ex2 As System.NullReferenceException
                    'When this Acure it will stop the listner process
                    lTCPCListner.Stop()
                    UpdateCTCLStatusMess("Connectivity For CTCL Will Be Not Available " + vbCrLf + "Due To Unavailability Of Remote Server", "2")
                    FileWrite(lERROR, "02:-" + ex.ToString, 0)
                    lStatus = False
                End Try
                FileWrite(lERROR, "03:-" + ex.ToString, 0)
                ' lStatus stays True while the remote socket is still connected, and reading then
                ' continues.
                If (lStatus = False) Then
                    Exit Sub
                End If
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Forwards queued remote messages to the CTCL client every 100 ms until lLoop is cleared.
    ''' </summary>
    Private Sub SendToCTCLInLoop()

        'Declare Variable for Storing Message and Index Variables

        Dim lMessage As String = ""

        While lLoop
            Try

                ' The count is taken once per pass and items are always taken from index 0.
                ' Messages added by the reader during a pass wait for the next one. A message
                ' whose send throws stays at the head.
                Dim lMessRecCount As Integer = gMessageList.Count
                Dim i As Integer = 0

                While (i < lMessRecCount)
                    lMessage = Me.gMessageList(0).ToString()
                    SendToCTCL(lMessage)
                    i = i + 1
                    gMessageList.RemoveAt(0)
                End While
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception

                Try
                    ' This loop ends because both branches below clear lLoop. lStatus is not
                    ' checked here.
                    If (lTCPClientRemote.Connected = False) Then
                        lTCPCListner.Stop()
                        UpdateStatusMess("Disconnected from Remote Machine" + vbCrLf + "Check the Connectivity And Restart IML", "2")
                        lStatus = False

                    End If


                Catch ex3 As Exception
                    lStatus = False

                    FileWrite(lERROR, "21:-" + ex.ToString, 0)
                End Try
                Try
                    If (lTCPClientLocal.Connected = True) Then
                        lTCPClientLocal.Close()
                        UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                        lLoop = False
                        gMessageList.Clear()
                    Else
                        UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                        lLoop = False
                        gMessageList.Clear()
                    End If


                Catch ex2 As System.NullReferenceException
                    'When this Acure it will stop the listner process
                    lTCPCListner.Stop()
                    UpdateCTCLStatusMess("Connectivity For CTCL Will Be Not Available " + vbCrLf + "Due To Unavailability Of Remote Server", "2")

                    FileWrite(lERROR, "22:-" + ex.ToString, 0)

                    lStatus = False
                End Try
                FileWrite(lERROR, "23:-" + ex.ToString, 0)
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Accepts one CTCL client at a time on BBSIMLIP:BBSIMLPORT. It serves that client in
    ''' ReceiveFromLocal on this same thread before accepting the next.
    ''' </summary>
    Private Sub StartListener()
        Dim lIpEndPoint As System.Net.IPEndPoint
        Dim lThreadUpdate As System.Threading.Thread = Nothing
        Try
            lBBSIMLIP = lFile.ReadParameters("BBSIMLIP")
            lBBSIMLPORT = lFile.ReadParameters("BBSIMLPORT")

            ' IPAddress.Parse needs a literal address, not a host name. A bad value ends up in the
            ' outer Catch, and no listener is started.
            lIpEndPoint = New System.Net.IPEndPoint(Net.IPAddress.Parse(lBBSIMLIP), CInt(Me.lBBSIMLPORT))
            lTCPCListner = New TcpListener(lIpEndPoint)

            Me.lTCPCListner.Start()

            While (Me.lConnected = True)
                Try
                    ' The last client's sender ends before the next client sets lLoop True again.
                    If (lThreadUpdate IsNot Nothing) Then lThreadUpdate.Join()

                    'Accept Connection From Local Machine 'Its WaiTing State
                    lTCPClientLocal = Me.lTCPCListner.AcceptSocket()
                    UpdateCTCLStatusMess("Connected to CTCL.", "1")
                    'Set the loop value True for Sending opertation
                    lLoop = True

                    ' Reset for every client because ReceiveFromLocal clears it when a client
                    ' leaves.
                    lReadLocal = True
                    lNetworkStreamLocal = New NetworkStream(lTCPClientLocal)

                    Me.lLocalReadStream = New StreamReader(Me.lNetworkStreamLocal)

                    ' Encoding.Default is the system ANSI code page. SendToCTCL flushes after each
                    ' line, so the 512 KB buffer holds at most one message.
                    Me.lLocalWriteStream = New StreamWriter(Me.lNetworkStreamLocal, System.Text.Encoding.Default, 512 * 1024)

                    ' Next's upper bound is exclusive, giving 1000 to 1999. It is always 4 digits
                    ' and is drawn again for each CTCL client.
                    Me.lNetWorkID = lRandom.Next(1000, 2000).ToString()

                    ' The sender starts once the write stream is set, as queued remote lines are
                    ' sent at once.
                    lThreadUpdate = New System.Threading.Thread(AddressOf SendToCTCLInLoop)
                    lThreadUpdate.Start()

                    'Start Reading Operation
                    ReceiveFromLocal()
                Catch ex As Exception
                    UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                    'Stop the loop for Sending Operation
                    lLoop = False

                    'Clear Buffer Memory
                    gMessageList.Clear()

                    If (lConnected = True) Then
                        lConnected = False
                    End If

                End Try
            End While


        Catch ex As Exception
            FileWrite(lERROR, ex.Message, 0)

        End Try

    End Sub

    ''' <summary>
    ''' Lines from CTCL are dropped unless lReadRemote was set by a successful remote connect.
    ''' </summary>
    Private Sub ProcessSendMessageForRemote(ByVal pClientData As Object)
        If (lReadRemote = True) Then
            PushData(CStr(pClientData))
        End If
    End Sub

    ''' <summary>
    ''' Relays CTCL lines to the remote server until the client leaves. It handles its own errors,
    ''' so StartListener returns to accepting.
    ''' </summary>
    Private Sub ReceiveFromLocal()

        Try
            Dim lReadMessageString As String = ""

            'Reading Operation -- Untill Lost connection Or Connection Close By ClientA
            While lConnected And lReadLocal

                'Reading Error (Nothing) at the end of data ,whenever ClientA closed the connection
                lReadMessageString = Me.lLocalReadStream.ReadLine()

                ' Or evaluates both sides. When ReadLine returns Nothing at end of stream, Trim
                ' throws and the outer Catch handles the disconnect. The Else branch is reached
                ' only for an empty line.
                If (lReadMessageString <> Nothing) Or (lReadMessageString.Trim <> "") Then
                    FileWrite(lLOG, lReadMessageString, 1)
                    ProcessSendMessageForRemote(lReadMessageString)

                Else

                    'When ClientA closed the connection loop will stop
                    lReadLocal = False

                    Try

                        If (lTCPClientLocal.Connected = True) Then
                            lTCPClientLocal.Close()
                            UpdateCTCLStatusMess("Disconnected to CTCL Due to Nothing Data Receiving", "2")
                            FileWrite(lERROR, "04:-" + "Disconnected to CTCL Due to Nothing Data Receiving", 0)
                            lLoop = False
                            gMessageList.Clear()

                        Else
                            UpdateCTCLStatusMess("Disconnected to CTCL Due to Nothing Data Receiving", "2")
                            FileWrite(lERROR, "05:-" + "Disconnected to CTCL Due to Nothing Data Receiving", 0)
                            lLoop = False
                            gMessageList.Clear()

                        End If

                    Catch ex As Exception
                        FileWrite(lERROR, "06:-" + ex.ToString, 0)

                    End Try


                End If


            End While
        Catch ex As Exception

            'Stop the loop for Receive Operation
            lReadLocal = False

            Try
                If (lTCPClientLocal.Connected = True) Then
                    lTCPClientLocal.Close()
                    UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                    FileWrite(lERROR, "07:-" + "Disconnected to CTCL", 0)
                    lLoop = False
                    gMessageList.Clear()

                Else
                    UpdateCTCLStatusMess("Disconnected to CTCL.", "2")
                    FileWrite(lERROR, "08:-" + "Disconnected to CTCL", 0)
                    lLoop = False
                    gMessageList.Clear()

                End If

            Catch ex2 As Exception
                FileWrite(lERROR, "09:-" + ex2.ToString, 0)

            End Try

            FileWrite(lERROR, "10:-" + ex.Message, 0)

        End Try
    End Sub

    ''' <summary>
    ''' Cuts the data at its first CRLF and appends the network ID and version. Example: "AB" + CRLF
    ''' + "X" with ID "1234" gives "AB1234 1.01 ". InStr is 1-based, hence the -1.
    ''' </summary>
    Private Sub PushData(ByVal pClientData As String)
        Dim lSendString As String
        If (InStr(pClientData, vbCrLf) > 0) Then
            lSendString = pClientData.Substring(0, InStr(pClientData, vbCrLf) - 1)
        Else
            lSendString = pClientData
        End If

        lSendString = lSendString + lNetWorkID.PadRight(5, " "c) + "1.01 "

        lRemoteWriteStream.WriteLine(lCommunication.Compression(lSendString))
        lRemoteWriteStream.Flush()

        FileWrite(lLOG, lSendString, 2)

    End Sub

    Private Sub SendToCTCL(ByVal pClientData As Object)

        Me.lLocalWriteStream.WriteLine(pClientData)
        lLocalWriteStream.Flush()
        FileWrite(lLOG, CStr(pClientData), 4)
    End Sub

    Public Sub UpdateRecordCount()
        ' Me.Invoke blocks this worker thread until the UI thread has updated the label. The count
        ' covers remote lines received, not lines sent to CTCL.
        Me.Invoke(New MSGUPDATE(AddressOf lblUpdate))

    End Sub

    Public Sub lblUpdate()
        If (Len(lbl_cnt.Text) > 0) Then
            lbl_cnt.Text = CStr(Integer.Parse(lbl_cnt.Text) + 1)
        Else
            lbl_cnt.Text = "1"
        End If
    End Sub

    Public Sub UPDATE_ERRORLOG(ByVal lErrorMessage As String)
        ' The timestamp is joined to the message with no separator.
        lFile.WriteInFile(lErrorFile, CStr(Date.Now) + lErrorMessage)

    End Sub

    ''' <summary>
    ''' File names were fixed in Form1_Load from the two-digit day and month and the year, so a run
    ''' past midnight keeps the load day's files.
    ''' </summary>
    Public Sub UPDATE_MESSLOG(ByVal lMess As String, ByVal lFileType As Integer)

        If (lFileType = 1) Then
            lFile.WriteInFile(lCTCLReceiveFile, lMess)
        ElseIf (lFileType = 2) Then
            lFile.WriteInFile(lRemoteSendFile, lMess)
        ElseIf (lFileType = 3) Then
            lFile.WriteInFile(lRemoteReceiveFile, lMess)
        ElseIf (lFileType = 4) Then
            lFile.WriteInFile(lCTCLSendFile, lMess)
        End If

    End Sub

    Public Sub UpdateStatusMess(ByVal lStatusMess As String, ByVal lColorCode As String)

        Me.Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), New String() {lStatusMess, lColorCode})
    End Sub

    Public Sub lblStatusMessUpdate(ByVal lStatusMess As String, ByVal lColorCode As String)
        lbl_RemoteStatus.Visible = True
        lbl_RemoteStatus.Text = "Remote Server Status : " + lStatusMess
        If (lColorCode = "1") Then
            lbl_RemoteStatus.ForeColor = Color.Blue
        Else
            lbl_RemoteStatus.ForeColor = Color.Red
        End If

    End Sub

    Public Sub UpdateCTCLStatusMess(ByVal lStatusMess As String, ByVal lColorCode As String)

        Me.Invoke(New STATUSUPDATE(AddressOf lblCTCLStatusMessUpdate), New String() {lStatusMess, lColorCode})
    End Sub

    Public Sub lblCTCLStatusMessUpdate(ByVal lStatusMess As String, ByVal lColorCode As String)
        lbl_CTCLStatus.Visible = True
        lbl_CTCLStatus.Text = "CTCL Status : " + lStatusMess
        If (lColorCode = "1") Then
            lbl_CTCLStatus.ForeColor = Color.Blue
        Else
            lbl_CTCLStatus.ForeColor = Color.Red
        End If

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Try
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            NotifyIcon1.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Minimized
                NotifyIcon1.Visible = True
                ' Hiding also removes the taskbar button. Double-clicking the tray icon is the way
                ' back.
                Me.Hide()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub BBSIML_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Threads made with New Thread are foreground threads. Those blocked in ReadLine or
        ' AcceptSocket would keep the process alive after the form closes, so the process is
        ' killed outright and no pending writes are flushed.
        System.Diagnostics.Process.GetCurrentProcess.Kill()
    End Sub
End Class
