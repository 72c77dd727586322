' Appends lines to a named file and reads key=value settings from Settings.ini in the
' application's startup folder. WriteInFile opens and closes the file on each call and swallows
' any error. ReadParameters returns the first matching value, or an empty string when nothing
' matches or reading fails.
Imports System.IO

Public Class File
    Public Const FILE_PARAMETERS As String = "Settings.ini"
    Public Sub WriteInFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            ' FileShare.ReadWrite lets other handles keep the file open meanwhile.
            Dim aFile As FileStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Dim aStream As New StreamWriter(aFile)
            aStream.WriteLine(pMessage)
            aStream.Flush()
            aStream.Close()
            aFile.Close()
        Catch ex As Exception
        End Try
    End Sub
    Public Function ReadParameters(ByVal lReqOption As String) As String
        Dim lFFile As StreamReader = Nothing
        Dim lOption() As String
        Dim lOptionValue As String = ""
        Dim lReadData As String
        Try
            lFFile = New StreamReader(Application.StartupPath + "/" + FILE_PARAMETERS)
            lReadData = lFFile.ReadLine
            While Not lReadData Is Nothing
                lOption = lReadData.Split("="c)
                ' Lines that do not split into exactly two parts are skipped, so a value
                ' containing '=' never matches; for example, ' timeout = 30 ' asked for as
                ' 'TIMEOUT' yields '30'.
                If lOption.Length = 2 Then
                    If UCase(Trim(lOption(0))) = UCase(Trim(lReqOption)) Then
                        lOptionValue = Trim(lOption(1)) ' the matching parameter value
                        Exit While
                    End If
                End If
                lReadData = lFFile.ReadLine
            End While
            If Not lFFile Is Nothing Then lFFile.Close()
            Return lOptionValue
        Catch ex As Exception
            If Not lFFile Is Nothing Then lFFile.Close()
            Return lOptionValue
        End Try
    End Function
End Class
