'Runs the built program as the README starts it (mono elrodex.exe <address>, MONO_IOMAP=all and stubs/ first on PATH
'come from the test command), each time in a folder of its own with an older program file beside it.
Public Class UpdaterTests
    Implements IDisposable

    ''' <summary>
    ''' Each run seeds this file with the text "old", so a test can tell whether the updater
    ''' overwrote it.
    ''' </summary>
    Const ProgramFile As String = "rentevex SAS (School Announcer System).exe"
    Const LogFile As String = "log3 - rentevex - app updater.exe - rentevex SAS.txt"
    Const Server As String = "http://127.0.0.1:8765/"

    ''' <summary>
    ''' Each test gets its own random temp folder, because xUnit makes a new instance per test;
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "elrodex-test-" & Path.GetRandomFileName())

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Exists is checked because a test can fail before RunProgram has created the folder.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub

    Private Sub RunProgram(address As String, Optional userCloses As Boolean = False)
        Directory.CreateDirectory(dir)
        ' File.Copy throws on an existing file, so a second run in one test needs dir deleted and
        ' recreated first.
        For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll").Append(GetType(elrodex.Form1).Assembly.Location)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(dir, ProgramFile), "old")
        ' The address goes in unquoted; an empty one leaves only "elrodex.exe ", so the program
        ' gets no argument and FrmChk2 leaves Get_ExeURLPath unset.
        Using p = Process.Start(New ProcessStartInfo("mono", "elrodex.exe " & address) With {.WorkingDirectory = dir, .UseShellExecute = False})
            If userCloses Then CloseWindow("rentevex - app updater")
            ' Waits at most 30 seconds; on timeout the program is killed so it cannot outlive the
            ' test, then the test fails.
            Dim ended = p.WaitForExit(30000)
            If Not ended Then p.Kill()
            Assert.True(ended, "the program did not end by itself")
        End Using
    End Sub

    Private Function ReadLog() As String
        Return File.ReadAllText(Path.Combine(dir, LogFile))
    End Function

    Private Function ShutdownOrders() As String()
        Dim orders = Path.Combine(dir, "shutdown.log")
        ' A missing file reads as no orders, which Assert.Empty in the switch-file test relies on.
        Return If(File.Exists(orders), File.ReadAllLines(orders), New String() {})
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, xEvent As IntPtr()) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer

    'Closes the window as a window manager does when the user closes it: it sends the window X11's WM_DELETE_WINDOW.
    Private Shared Sub CloseWindow(title As String)
        ' --sync blocks until a window appears, and ^ and $ make the title match whole; the first
        ' output line is the window ID in decimal.
        Dim search = Process.Start(New ProcessStartInfo("xdotool", "search --sync --name ""^" & title & "$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim window = New IntPtr(Long.Parse(search.StandardOutput.ReadLine()))
        Dim display = XOpenDisplay(IntPtr.Zero)
        ' 24 slots give the 192-byte XEvent: type ClientMessage (33), window in slot 4,
        ' message_type WM_PROTOCOLS, format 32, then WM_DELETE_WINDOW as the first data item.
        Dim message(23) As IntPtr 'an XClientMessageEvent, 64-bit layout
        message(0) = New IntPtr(33)
        message(4) = window
        message(5) = XInternAtom(display, "WM_PROTOCOLS", False)
        message(6) = New IntPtr(32)
        message(7) = XInternAtom(display, "WM_DELETE_WINDOW", False)
        ' With an empty mask and no propagation, X delivers the event to the client that created
        ' the window.
        XSendEvent(display, window, False, IntPtr.Zero, message)
        ' Closing the display flushes the output buffer, so the event really leaves before the
        ' test waits.
        XCloseDisplay(display)
    End Sub

    'Serves newProgram at /new.exe and 404 for any other path, until disposed.
    Private Function Serve(newProgram As Byte()) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(Server)
        listener.Start()
        ' The loop has no exit of its own; it stops once GetContext fails after the caller's Using
        ' block closes the listener.
        Threading.Tasks.Task.Run(Sub()
                                     Do
                                         Dim context = listener.GetContext()
                                         If context.Request.Url.AbsolutePath = "/new.exe" Then
                                             ' The total length is sent up front, so the client
                                             ' can report its progress as a share of the whole
                                             ' size.
                                             context.Response.ContentLength64 = newProgram.Length
                                             context.Response.OutputStream.Write(newProgram, 0, newProgram.Length)
                                         Else
                                             context.Response.StatusCode = 404
                                         End If
                                         ' Close ends the response and frees the connection for
                                         ' the next request.
                                         context.Response.Close()
                                     Loop
                                 End Sub)
        Return listener
    End Function

    <Fact>
    Public Sub Start_LogsProgramLoadInTheLogBesideTheExe_AndRunsOnWhenTheLogCannotBeWritten()
        RunProgram("")

        ' The log has tab-separated fields: a first token, a time with milliseconds, level, code
        ' and message. (?m) lets ^ and $ match each line, and \r? allows CRLF endings.
        Assert.Matches("(?m)^\S+\t\d\d:\d\d:\d\d\.\d{3}\tinfo\tno_log_code\tProgram Load\r?$", ReadLog())

        'A full disk: the log's name leads to /dev/full, where every write fails.
        Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        ' A symlink under the log's name makes every log write fail; the program must still reach
        ' its single shutdown order.
        Process.Start("ln", "-s /dev/full """ & Path.Combine(dir, LogFile) & """").WaitForExit()
        RunProgram("")
        Assert.Equal({"shutdown -s -t 1"}, ShutdownOrders())
    End Sub

    <Fact>
    Public Sub Update_ReplacesTheProgramFileThenOrdersOneShutdownAndEnds()
        ' VB bounds are inclusive, so this is 2,000,001 bytes, which the log must show as 2.00 MB.
        Dim newProgram(2000000) As Byte
        ' Seed 7 makes the content the same on every run.
        Call New Random(7).NextBytes(newProgram)
        Using Serve(newProgram)
            RunProgram(Server & "new.exe")
        End Using

        Assert.Equal(newProgram, File.ReadAllBytes(Path.Combine(dir, ProgramFile)))
        Assert.Contains("File download completed successfully", ReadLog())
        Assert.Matches("\tDownloading \d+% \| [\d.]+ MB downloaded of 2.00 MB", ReadLog())
        Assert.Equal({"shutdown -s -t 1"}, ShutdownOrders())
    End Sub

    <Fact>
    Public Sub Stop_AfterAnErrorOrWithTheSwitchFile()
        Using Serve({})
            RunProgram(Server & "missing.exe")
        End Using
        ' After a 404 the error is logged with its code and the server's message, the file stays
        ' "old", and shutdown is still ordered.
        Assert.Contains("unexerr-ec281u0e" & vbTab & "Unexpected error when downloading file" & vbTab & "err catch:The remote server returned an error: (404)", ReadLog())
        Assert.Equal({"shutdown -s -t 1"}, ShutdownOrders())
        Assert.Equal("old", File.ReadAllText(Path.Combine(dir, ProgramFile)))

        Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        ' This creates the switch file in dir under its Windows path as the name; the run must
        ' then log the abort and order no shutdown.
        Process.Start(New ProcessStartInfo("touch", "'C:\rentevexwares\disableautoshutdown.rentevex'") With {.WorkingDirectory = dir, .UseShellExecute = False}).WaitForExit()
        RunProgram("")
        Assert.Contains("unexerr-8cn1209", ReadLog())
        Assert.Contains(vbTab & "disableautoshutdown file detected, Shutdown Computer command aborted." & vbLf, ReadLog())
        Assert.Empty(ShutdownOrders())
    End Sub

    <Fact>
    Public Sub UserClose_IsLoggedAndStopsTheProgram()
        ' This listener queues connections but never accepts or answers them, so the download
        ' hangs and the window stays open until CloseWindow.
        Dim neverAnswers As New Sockets.TcpListener(IPAddress.Loopback, 8766)
        neverAnswers.Start()
        RunProgram("http://127.0.0.1:8766/new.exe", userCloses:=True)
        neverAnswers.Stop()

        Assert.Contains(vbTab & "User commanded to close the program" & vbLf, ReadLog())
        ' EndsWith checks that the stop message is the last line logged.
        Assert.EndsWith(vbTab & "Stopping the program..." & vbLf, ReadLog())
    End Sub
End Class
