''' <summary>
''' Runs an unattended updater: a start-delay timer triggers a network check, a ping to a fixed
''' host, and then a download of a new executable to a temporary name beside this program, which is
''' then swapped in for the old one. A WebClient does the download while a BackgroundWorker polls it
''' and relays progress to the label and progress bar. Each step is logged through melnotixReport,
''' which writes via BuatLog and treats any "err" or "unexerr" status, or a user close, as the end
''' of the run. Success and failure both end in StopProgram, which shuts the computer down unless a
''' marker file exists, then exits.
''' </summary>
Public Class Form1

    Dim Get_VerInfo As String = ""
    ''' <summary>
    ''' Public, and nothing in this class assigns it; it must hold an absolute URL by the time
    ''' DownloadFile runs, because it is passed to New Uri.
    ''' </summary>
    Public Get_ExeURLPath As String = ""

    '==== CONFIG ====
    Dim Get_PingURL As String = "www.kominfo.go.id"

    ''' <summary>
    ''' The download lands here first, so an interrupted download never overwrites the working
    ''' executable at Target_ExePath.
    ''' </summary>
    Dim Target_ExePath_TempNameWhenDownloading As String = Application.StartupPath & "\(downloading) file.exe"

    ''' <summary>
    ''' A bare file name rather than a path, because File_Rename hands it to RenameFile, which takes
    ''' only the new name and keeps the file in its current folder.
    ''' </summary>
    Dim Target_ExeFileName As String = "rentevex SAS (School Announcer System).exe"

    Dim Target_ExePath As String = Application.StartupPath & "\" & Target_ExeFileName

    '==== END OF CONFIG ====

    Dim client As New Net.WebClient

    '================ FORM =======================================================
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        melnotixReport("Program Load", "info")
        lblVersion.Text = "version " & My.Application.Info.Version.ToString

        FrmChk2.Show()
    End Sub

    ''' <summary>
    ''' Stopping the timer before doing anything else makes the update run once per start, however
    ''' long LaksanakanUpdate takes.
    ''' </summary>
    Private Sub TmrUpdateStartDelay_Tick(sender As Object, e As EventArgs) Handles TmrUpdateStartDelay.Tick
        melnotixReport("Update start delay timer ticked and stopped", "info")
        TmrUpdateStartDelay.Stop()

        melnotixReport("Update Proceed", "info")
        LaksanakanUpdate()
    End Sub


    '================== DOWNLOADER CODE ==========================================
    Public Sub LaksanakanUpdate()

        If My.Computer.Network.IsAvailable Then
            melnotixReport("Internet connection available", "info")
        Else
            melnotixReport("No internet connection detected.", "err", "err-cu8n1r0")
            Exit Sub
        End If


        ' pingreply stays Nothing if Send throws, for example on an unresolvable host; the next
        ' Try then fails on pingreply.Status and reports "unexerr", which starts StopProgram.
        Dim ping As New Net.NetworkInformation.Ping()
        Dim pingreply As Net.NetworkInformation.PingReply
        pingreply = Nothing
        Try
            pingreply = ping.Send(Get_PingURL)
        Catch ex As Exception
            melnotixReport("Expected unexpected error occured when pinging to server(" & Get_PingURL & ")", "unexerr", "unexerr-2913xi12-0", ex.Message)
        End Try

        Try
            melnotixReport("Pinging (" & Get_PingURL & ") result " & pingreply.Status.ToString, "info", "info-9u21e0")
        Catch ex As Exception
            melnotixReport("Expected unexpected error occured when pinging to server(" & Get_PingURL & ")", "unexerr", "unexerr-2913xi12-1", ex.Message)
        End Try

        ' Any non-Success reply status is reported as "err", so a failed ping ends the run without
        ' attempting the download.
        Try
            If pingreply.Status = Net.NetworkInformation.IPStatus.Success Then
                Try
                    melnotixReport("Download File proceed", "info")
                    ProgressBar1.Style = ProgressBarStyle.Continuous
                    DownloadFile()
                Catch ex As Exception
                    melnotixReport("Unexpected error occured when downloading the file.", "unexerr", "unexerr-8cn1209", ex.Message)
                End Try
            Else
                melnotixReport("Pinging failed, status: " & pingreply.Status.ToString, "err", "err-293xmurj84")
            End If
        Catch ex As Exception
            melnotixReport("Expected unexpected error occured when pinging to server(" & Get_PingURL & ")", "unexerr", "unexerr-2913xi12-2", ex.Message)
        End Try


    End Sub

    Private Sub DownloadFile()
        ' Handlers are added on each call, so calling DownloadFile twice would raise each event
        ' twice.
        AddHandler client.DownloadProgressChanged, AddressOf DownloadProgressChanged
        AddHandler client.DownloadFileCompleted, AddressOf DownloadFileCompleted

        melnotixReport("Download File Async proceed", "info")
        client.DownloadFileAsync(New Uri(Get_ExeURLPath), Target_ExePath_TempNameWhenDownloading)

        melnotixReport("BWDownload Started", "info")
        ' The worker only polls client.IsBusy; its role is to give DownloadProgressChanged a
        ' ReportProgress target so the UI is updated through BWDownload_ProgressChanged.
        BWDownload.RunWorkerAsync()
    End Sub


    Private Sub DownloadProgressChanged(ByVal sender As Object, ByVal e As Net.DownloadProgressChangedEventArgs)
        ' Passes the byte counts as a two-element array; BWDownload_ProgressChanged reads index 0
        ' as received and 1 as total.
        BWDownload.ReportProgress(e.ProgressPercentage, {e.BytesReceived, e.TotalBytesToReceive})
    End Sub

    Private Sub DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Both branches log with an error status, so melnotixReport stops the program either way;
        ' the network check only chooses the message.
        If e.Error IsNot Nothing Then
            If My.Computer.Network.IsAvailable Then
                melnotixReport("Unexpected error when downloading file", "unexerr", "unexerr-ec281u0e", e.Error.Message)
            Else
                melnotixReport("Downloading stopped because no internet connection.", "err", "err-c3128n9")
            End If
        Else
            melnotixReport("File download completed successfully", "info")

            System.Threading.Thread.Sleep(500)
            ' The old executable is deleted before the rename because RenameFile fails when the
            ' target name already exists.
            File_Delete(Target_ExePath)
            System.Threading.Thread.Sleep(1000)
            File_Rename(Target_ExePath_TempNameWhenDownloading, Target_ExeFileName)
            System.Threading.Thread.Sleep(500)


            melnotixReport("Program completed successfully, terminating...", "info")
            StopProgram()
        End If
    End Sub

    Private Sub BWDownload_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BWDownload.DoWork
        ' Polls every 500 ms and logs each wait, so a long download adds two log lines per second
        ' until the WebClient is idle.
        Do While client.IsBusy
            melnotixReport("Waiting for the download to complete...", "info", "info-c9nu12")
            System.Threading.Thread.Sleep(500)
        Loop
    End Sub

    Private Sub BWDownload_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BWDownload.ProgressChanged
        Dim percentage As String = String.Format("{0}%", e.ProgressPercentage)
        ' Bytes are divided by 1,000,000 and the text is cut to four characters, e.g. 12,345,678
        ' bytes gives 12.345678 and shows "12.3", while 500,000 gives "0.5".
        Dim mbDownloaded As String = String.Format("{0} MB downloaded of {1} MB",
                         Strings.Left((e.UserState(0) / 1000000).ToString, 4),
                         Strings.Left((e.UserState(1) / 1000000).ToString, 4))
        Dim progress As String = percentage & " | " & mbDownloaded

        Label2.Text = progress
        ProgressBar1.Value = e.ProgressPercentage

        ' Logs only when the whole percentage changes, so a steady download writes one
        ' "Downloading" line per percent rather than one per event.
        If e.ProgressPercentage <> thepercentage_savevalue Then
            melnotixReport("Downloading " & progress, "info")
            thepercentage_savevalue = e.ProgressPercentage
        End If
    End Sub
    Dim thepercentage_savevalue As Integer


    '=========== FILE DELETE, RENAME, STOP PROGRAM, SHUTDOWN ===========================
    Public Sub File_Delete(ByVal FilePathAndName As String)
        Try
            If System.IO.File.Exists(FilePathAndName) Then
                melnotixReport("Deleting file: " & FilePathAndName, "info")
                My.Computer.FileSystem.DeleteFile(FilePathAndName)
            End If
        Catch ex As Exception
            melnotixReport("Error when deleting file: " & FilePathAndName, "err", "err-9x12m02je", ex.Message)
        End Try
    End Sub

    Public Sub File_Rename(ByVal FilePathAndName As String, NewFileName As String)
        Try
            If System.IO.File.Exists(FilePathAndName) Then
                melnotixReport("Renaming file: " & FilePathAndName & " to: " & NewFileName, "info")
                My.Computer.FileSystem.RenameFile(FilePathAndName, NewFileName)
            End If
        Catch ex As Exception
            melnotixReport("Error when renaming file: " & FilePathAndName & " to: " & NewFileName, "err", "err-ex8m3je83", ex.Message)
        End Try
    End Sub

    Public Sub StopProgram()
        ' Guards against re-entry: an error path can report several times, for example both ping
        ' catches, and each report calls StopProgram.
        If stopping Then Exit Sub
        stopping = True
        ' The marker file is the only way to skip the shutdown; without it every run, successful
        ' or failed, ends by shutting the computer down.
        If IO.File.Exists("C:\rentevexwares\disableautoshutdown.rentevex") Then
            melnotixReport("disableautoshutdown file detected, Shutdown Computer command aborted.", "info")
        Else
            ShutdownComputer()
        End If

        melnotixReport("Stopping the program...", "info")
        Application.Exit()
    End Sub
    Dim stopping As Boolean

    Public Sub ShutdownComputer()
        melnotixReport("Ordering the computer to shutdown...", "info")
        ' Runs the Windows shutdown command with a one-second delay, which leaves time for
        ' Application.Exit to proceed.
        Process.Start("shutdown", "-s -t 1")
    End Sub

    '================ LOG JEXXREPORT ==========================================
    Sub melnotixReport(ByVal message As String, ByVal status_info_err_unexerr As String, Optional ByVal logcode_errcatchcode As String = "", Optional ByVal errcatchmessage As String = "")
        BuatLog(message, status_info_err_unexerr, logcode_errcatchcode, errcatchmessage)

        ' The nested report uses status "info" with a different message, so it cannot recurse into
        ' this branch again.
        If status_info_err_unexerr = "err" Or status_info_err_unexerr = "unexerr" Or message.Contains("User commanded") Then
            melnotixReport("Cancelling file download...", "info")
            BWDownload.CancelAsync()

            System.Threading.Thread.Sleep(1000)
            StopProgram()
        End If
    End Sub


    Sub BuatLog(ByVal message As String, ByVal status_info_err_unexerr As String, Optional ByVal logcode_errcatchcode As String = "", Optional ByVal errcatchmessage As String = "")
        Dim logcodetext As String = ""
        ' Every entry has a code column: "no_log_code" fills it when none is given, which keeps
        ' the tab-separated fields aligned.
        If logcode_errcatchcode.Length > 0 Then
            logcodetext = vbTab & logcode_errcatchcode
        Else
            logcodetext = vbTab & "no_log_code"
        End If

        Dim errcatchtext As String = ""
        If errcatchmessage.Length > 0 Then
            errcatchtext = vbTab & "err catch:" & errcatchmessage
        End If


        ' Example: status "ERR" with no code becomes the date, the time with milliseconds, "err",
        ' "no_log_code", and the message, all separated by tabs.
        Dim msgText As String = Now.Date & vbTab & Now.ToString("HH:mm:ss.fff") & vbTab & status_info_err_unexerr.ToLower & logcodetext & vbTab & message & errcatchtext

        Dim filename As String = Application.StartupPath & "\log3 - rentevex - app updater.exe - rentevex SAS.txt"

        Dim tries As Integer = 0
Loopback_catch:

        Try
            If Not System.IO.File.Exists(filename) Then
                '-- membuat file jika belum ada:
                System.IO.File.Create(filename).Dispose()
            End If

            '-- menulis log:
            System.IO.File.AppendAllText(filename, msgText & System.Environment.NewLine)
        Catch ex As Exception
            Dim delay_ms As Integer = 10
            Threading.Thread.Sleep(delay_ms)
            tries += 1
            ' The nested call carries this code, so if it fails as well it returns after one wait
            ' instead of recursing; the outer call retries up to about eleven times before giving
            ' up without writing.
            If logcode_errcatchcode = "err-c09mqu934" Or tries > 10 Then Exit Sub
            BuatLog("Error when writing log file occured, delayed " & delay_ms & "ms", "err", "err-c09mqu934", ex.Message)
            GoTo Loopback_catch
        End Try

    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' A close caused by Application.Exit comes from StopProgram itself and is ignored; any
        ' other close is logged as "User commanded", which melnotixReport treats as terminal, so
        ' it also leads to the shutdown check.
        If e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        melnotixReport("User commanded to close the program", "info")
        StopProgram()
    End Sub
End Class
