''' <summary>
''' One test for each job of shared/JOBS.md that a test can reach, through the running program.
''' The jobs seen only in the window (ticking a box at run time, tray, close) have none.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Each CTCL line reaches the remote with a trailing field made of a 1 and three digits, a
    ''' space and "1.01 ", and the $ pins that suffix to the end of the line.
    ''' </summary>
    Private Const NetworkIdAndVersion As String = "1\d{3} 1\.01 $"

    <Fact>
    Public Sub Settings_KeysIgnoreCaseAndSpaces_FirstMatchWins_SplitLinesAndMissingKeysGiveEmpty()
        Using lRun As New Run("N", " memberid = M1 |MEMBERID=M2|LOGINID=a=b|LoginId=L1|DATAHEADER=x"), lRemote = lRun.AcceptRemote()
            ' Expected login fields: the first MEMBERID key wins (M1, spaces and case ignored),
            ' the line "LOGINID=a=b" is passed over so the later "LoginId=L1" counts, the absent
            ' BBSID leaves 30 blanks, and the header x is sent as X.
            Assert.Equal("1900".PadRight(10) & "M1".PadRight(10) & "L1".PadRight(25) & Space(30) & "X1.01 ", lRemote.Reader.ReadLine())
        End Using
    End Sub

    <Fact>
    Public Sub LoginAccepted_SendsLoginLine_OpensListener_AndCtclLinesReachRemote()
        Using lRun As New Run("N"), lRemote = lRun.AcceptRemote()
            Dim lLogin As String = lRemote.Reader.ReadLine()
            ' Widths 10, 10, 25 and 30 for request code, member, login and BBS ID, then the header
            ' letter and "1.01 ".
            Assert.Equal("1900      M001      LOGIN01                  BBS01                         N1.01 ", lLogin)
            lRemote.Writer.WriteLine("1901Login Accepted")
            Using lCtcl = lRun.ConnectCtcl()
                lCtcl.Writer.WriteLine("BUY X")
                Assert.Matches("^BUY X" & NetworkIdAndVersion, lRemote.Reader.ReadLine())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LoginRejectedOrCutShort_ClosesRemote_OpensNoListener()
        ' A rejecting code and a reply too short to hold a four-character code must both end the
        ' session.
        For Each lReply In {"1905Invalid Member", "19"}
            Using lRun As New Run("N"), lRemote = lRun.AcceptRemote()
                lRemote.Reader.ReadLine()
                lRemote.Writer.WriteLine(lReply)
                ' Nothing follows because BBSIML has closed the connection, so ReadLine gives
                ' Nothing.
                Assert.Null(lRemote.Reader.ReadLine())
                Assert.True(lRun.CtclRefused(), lReply)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub RemoteUnreachable_WritesTimestampedErrorLog_WithDefaultLogInAnyCase()
        ' The remote port is one just freed with nothing listening, so the connect fails.
        Using lRun As New Run("y", pRemoteUp:=False)
            Assert.True(Run.WaitFor(Function() lRun.Log("ErrorFile") <> ""), "no error log")
            ' The log begins with a non-blank token, a space and a h:mm:ss time followed at once
            ' by more text.
            Assert.Matches("^\S+ \d+:\d\d:\d\d\S", lRun.Log("ErrorFile"))
            Assert.True(lRun.CtclRefused())
        End Using
    End Sub

    <Fact>
    Public Sub RemoteLines_ReachCtclInOrder_EmptyLinesSkipped()
        Using lRun As New Run("N"), lRemote = lRun.LoggedInRemote(), lCtcl = lRun.ConnectCtcl()
            ' The empty line between R1 and R2 must not reach the CTCL client.
            lRemote.Writer.Write("R1" & vbCrLf & vbCrLf & "R2" & vbCrLf)
            Assert.Equal("R1", lCtcl.Reader.ReadLine())
            Assert.Equal("R2", lCtcl.Reader.ReadLine())
        End Using
    End Sub

    <Fact>
    Public Sub CtclLeaving_ByClosingOrEmptyLine_NextClientIsAccepted()
        Using lRun As New Run("N"), lRemote = lRun.LoggedInRemote()
            Using lFirst = lRun.ConnectCtcl()
                lFirst.Writer.WriteLine("ONE")
                Assert.Matches("^ONE" & NetworkIdAndVersion, lRemote.Reader.ReadLine())
            End Using
            Using lSecond = lRun.ConnectCtcl()
                lSecond.Writer.WriteLine("")
                ' An empty line from a client makes BBSIML close that client.
                Assert.Null(lSecond.Reader.ReadLine())
            End Using
            ' Declared outside the Using so the fourth client outlives the third.
            Dim lFourth As Peer
            Using lThird = lRun.ConnectCtcl()
                lThird.Writer.WriteLine("THREE")
                Assert.Matches("^THREE" & NetworkIdAndVersion, lRemote.Reader.ReadLine())
                ' Connects while the third is still served, so it waits until the third leaves.
                lFourth = lRun.ConnectCtcl()
            End Using
            ' The fourth client, waiting to be accepted as the third leaves, gets each line once.
            Using lFourth
                lFourth.Writer.WriteLine("FOUR")
                lRemote.Reader.ReadLine()
                ' 5000 lines in order: a line delivered twice or lost would put every later line
                ' out of step.
                For lLine = 1 To 5000
                    lRemote.Writer.WriteLine("R" & lLine)
                Next
                For lLine = 1 To 5000
                    Assert.Equal("R" & lLine, lFourth.Reader.ReadLine())
                Next
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RemoteClosingNormally_DropsCtclClient_AndStopsListener()
        Using lRun As New Run("N"), lRemote = lRun.LoggedInRemote(), lCtcl = lRun.ConnectCtcl()
            lCtcl.Writer.WriteLine("PING")
            lRemote.Reader.ReadLine()
            lRemote.Client.Close()
            ' When the remote goes away, BBSIML closes the CTCL client too.
            Assert.Null(lCtcl.Reader.ReadLine())
            Assert.True(Run.WaitFor(Function() lRun.CtclRefused()), "listener still open")
        End Using
    End Sub

    <Fact>
    Public Sub Logs_HoldEveryLineWithDefaultLogY_AndNothingOtherwise()
        For Each lDefaultLog In {"Y", "N"}
            Using lRun As New Run(lDefaultLog), lRemote = lRun.LoggedInRemote(), lCtcl = lRun.ConnectCtcl()
                lCtcl.Writer.WriteLine("BUY X")
                Dim lSent As String = lRemote.Reader.ReadLine()
                lRemote.Writer.WriteLine("ACK")
                Assert.Equal("ACK", lCtcl.Reader.ReadLine())
                If lDefaultLog = "Y" Then
                    ' ToCTCLSendFile is the last hop, so once it exists the other logs are read at
                    ' once.
                    Assert.True(Run.WaitFor(Function() lRun.Log("ToCTCLSendFile") <> ""), "no ToCTCLSendFile")
                    Assert.Equal("BUY X" & vbLf, lRun.Log("FromCTCLReceiveFile"))
                    ' The login line, ending in "1.01 ", comes first, and the forwarded line
                    ' follows it.
                    Assert.EndsWith("1.01 " & vbLf & lSent & vbLf, lRun.Log("ToRemoteSendFile"))
                    Assert.Equal("1901Login Accepted" & vbLf & "ACK" & vbLf, lRun.Log("FromRemoteReceiveFile"))
                    Assert.Equal("ACK" & vbLf, lRun.Log("ToCTCLSendFile"))
                Else
                    ' Gives a run that logs nothing time to have written files, since none may
                    ' carry today's date.
                    Thread.Sleep(500)
                    Assert.Empty(Directory.GetFiles(lRun.Folder, "*" & Run.Today))
                End If
            End Using
        Next
    End Sub
End Class
