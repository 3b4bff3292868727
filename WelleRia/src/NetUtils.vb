' Downloads files and reads page text with WebClient, and opens URLs through the shell. GetWebFile
' starts an asynchronous download and polls two module-level flags that the completion handler
' sets, so only one download can be tracked at a time. While the download runs, the progress
' handler updates the status bar. GetWebPage reads synchronously and returns the text.
Imports System.Net

Module NetUtils
    ''' <summary>
    ''' Set to False by the completion handler or by a user cancel; GetWebFile's loop keeps waiting
    ''' while it is True.
    ''' </summary>
    Private bWebClientDownloading As Boolean = False
    ''' <summary>
    ''' Reset before each download and set by the completion handler when the completion arguments
    ''' carry an error.
    ''' </summary>
    Private bWebClientFailed As Boolean = False

    Public Function GetWebFile(url As String, localFile As String) As Boolean
        Dim cancel As Boolean = False
        Dim bSuccess As Boolean = False

        DebugPrint("GetWebFile " & url)
        Try
            Dim client As New System.Net.WebClient()
            AddHandler client.DownloadFileCompleted, AddressOf GetWebFile_DownloadFileCompleted
            AddHandler client.DownloadProgressChanged, AddressOf GetWebFile_DownloadProgressChanged
            bWebClientDownloading = True
            bWebClientFailed = False
            client.DownloadFileAsync(New Uri(url), localFile)

            ' Polls until the completion event clears the flag, calling adDoEvents so that events
            ' and the UI keep running; a cancel reported by bStatusCancel aborts the transfer and
            ' leaves the loop directly.
            While bWebClientDownloading
                x3264.Sleep(100)
                adDoEvents(-1)
                If bStatusCancel() Then
                    cancel = True
                    client.CancelAsync()
                    bWebClientDownloading = False
                    Exit While
                End If
            End While

            ' True unless the user cancelled, the download reported an error, or starting the download threw.
            If Not cancel AndAlso Not bWebClientFailed Then
                bSuccess = True
            End If
        Catch ex As Exception
            bWebClientDownloading = False
            jwMsgBox("Error: " & ex.Message, True)
            DebugPrint("Error: " & ex.Message)
        End Try
        Return bSuccess
    End Function

    Private Sub GetWebFile_DownloadFileCompleted(sender As Object, e As Object)
        Dim args As System.ComponentModel.AsyncCompletedEventArgs = TryCast(e, System.ComponentModel.AsyncCompletedEventArgs)
        ' An argument that is missing or is not AsyncCompletedEventArgs counts as success.
        bWebClientFailed = args IsNot Nothing AndAlso args.Error IsNot Nothing
        UpdateStatusProgressBar(100)
        bWebClientDownloading = False
    End Sub

    Private Sub GetWebFile_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        UpdateStatusProgressBar(e.ProgressPercentage)
    End Sub

    Public Function GetWebPage(url As String) As String
        Dim sRC As String = ""

        DebugPrint("GetWebPage " & url)
        Try
            Using client As New System.Net.WebClient(),
                stream As System.IO.Stream = client.OpenRead(url),
                streamReader As New System.IO.StreamReader(stream)
            Dim strData As String = ""
            Dim sWholeFile As String = ""

            ' Reading stops at the end of the stream or at the first empty line, so only text
            ' before the first blank line is returned, with each line ending in vbCrLf; on error
            ' the result stays "".
            While True
                strData = streamReader.ReadLine()
                If strData Is Nothing Then
                    Exit While
                ElseIf strData.Length = 0 Then
                    Exit While
                End If
                sWholeFile &= strData & vbCrLf
            End While
            sRC = sWholeFile
            End Using
        Catch ex As Exception
            jwMsgBox("Error: " & ex.Message, True)
            DebugPrint("Error: " & ex.Message)
        End Try

        Return sRC
    End Function

    Public Sub BrowseWeb(sUrl As String)
        ' Passes the URL to the Windows shell "open" verb, so the default handler for that address
        ' opens it.
        Call ShellExecute(0, "open", sUrl, "", "", SW_SHOWNORMAL)
    End Sub
End Module
