' Each test starts the program's main form as the program does, with socat, the receiver stand-in
' and the WMI stand-in's device table in a folder of its own, and clicks its buttons.
Public Class JobTests
    Implements IDisposable

    Private Const RECEIVER_ROW As String = "{4D36E978-E325-11CE-BFC1-08002BE10318}, USB\VID_054C&PID_06A6\6&2F1A3C&0&1, USB Serial Port (COM3)"

    Private ReadOnly helpers As New List(Of Process)
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As FrmMain
    Private barAtMessage As Integer

    Public Sub New()
        Directory.CreateDirectory(dir)
        Directory.SetCurrentDirectory(dir)
        ' The default instance, which modComm also reaches as FrmMain; Dispose clears it so that
        ' each test gets a new form.
        form = DWR_S02D_Updater.My.MyProject.Forms.FrmMain
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DWR_S02D_Updater.My.MyProject.Forms.FrmMain = Nothing
        ' Reversed so the receiver stops before the socat it depends on. Each process is waited
        ' for, so nothing holds files when the folder is deleted.
        helpers.Reverse()
        For Each helper As Process In helpers
            If Not helper.HasExited Then helper.Kill()
            helper.WaitForExit()
        Next
        Directory.Delete(dir, True)
    End Sub

    ' Runs action, closing each message box that it shows; returns the boxes' titles and texts.
    Private Function Messages(ByVal action As Action) As String
        Dim shown As String = ""
        ' A forms timer ticks on the UI thread, even inside a message box's modal loop. Every 100
        ' ms it records and closes each form other than the main one while action runs.
        Dim timer As New Timer()
        timer.Interval = 100
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToArray()
                                       shown &= box.Text & ": " & box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box).ToString() & vbLf
                                       ' Saved because BtnUpdate resets the bar right after its
                                       ' message.
                                       barAtMessage = form.PrgBarUpdate.Value
                                       box.Close()
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return shown
    End Function

    Private Function Start(ByVal fileName As String, ByVal arguments As String) As Process
        Dim helper As Process = Process.Start(New ProcessStartInfo(fileName, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        helpers.Add(helper)
        Return helper
    End Function

    ' The pseudo-terminal pair, linked as COM3 (the program's side) and receiver.
    Private Sub StartPort()
        Start("socat", "pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=receiver")
        Do Until File.Exists("COM3") AndAlso File.Exists("receiver")
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Sub StartReceiver(ByVal destination As Byte)
        StartPort()
        ' ReadLine blocks until the receiver has set its end raw and printed its ready line, so
        ' the program never writes before anyone is listening.
        Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Receiver.exe") & """ receiver " & destination & " received.bin").StandardOutput.ReadLine()
        File.WriteAllText("devices.txt", RECEIVER_ROW)
    End Sub

    <Fact>
    Public Sub StartShowsTheMainWindowAndMessage11()
        ' Showing the form runs Load, whose message 11 box is the only one shown. Afterwards
        ' target 7 is chosen, the bar is hidden and the answer timeout is 500 ms.
        Assert.Equal("DWR-S02D Updater: DWR-S02D Version 1.07 Updater" & vbLf, Messages(AddressOf form.Show))
        Assert.Equal(7, TmpTarget)
        Assert.False(form.PrgBarUpdate.Visible)
        Assert.Equal(500, form.TimTimeout.Interval)
    End Sub

    <Fact>
    Public Sub ASecondCopyRefusesToStart()
        ' Mono names another process after its binary, so the program runs under a copy named as it is.
        File.Copy("/usr/bin/mono-sgen", "DWRS02DUpdater")
        Process.Start("chmod", "+x DWRS02DUpdater").WaitForExit()
        Dim exe As String = """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DWRS02DUpdater.exe") & """"
        Dim first As Process = Start("./DWRS02DUpdater", exe)
        ' Gives the first copy time to start before the second one checks. The second must exit by
        ' itself within 15 s while the first keeps running.
        Threading.Thread.Sleep(4000)
        Assert.True(Start("./DWRS02DUpdater", exe).WaitForExit(15000))
        Assert.False(first.HasExited)
    End Sub

    <Fact>
    Public Sub GetUseComNoFindsTheReceiverAmongOtherDevices()
        Dim port As String = "none"
        Dim others As String() = {
            "{4D36E978-E325-11CE-BFC1-08002BE10318}, USB\VID_0403&PID_6001\A1, USB Serial Port (COM1)",
            "{4D36E978-E325-11CE-BFC1-08002BE10318}, USB\VID_054C&PID_06AF\A2, USB Serial Port (COM2)",
            "{4D36E96D-E325-11CE-BFC1-08002BE10318}, USB\VID_054C&PID_06A6\A3, USB Modem (COM4)"}
        File.WriteAllLines("devices.txt", others)
        Assert.False(GetUseComNo(7, port))
        Assert.Equal("none", port)
        File.WriteAllLines("devices.txt", others.Concat({RECEIVER_ROW}))
        Assert.True(GetUseComNo(7, port))
        Assert.Equal("COM3", port)
    End Sub

    <Fact>
    Public Sub UpdateWithNoReceiverShowsMessage100()
        Messages(AddressOf form.Show)
        Assert.Contains("Please identify connection between DWR-S02D and PC.", Messages(AddressOf form.BtnUpdate.PerformClick))
    End Sub

    <Fact>
    Public Sub UpdateWithAnUnknownDestinationShowsMessage101()
        StartReceiver(7)
        Messages(AddressOf form.Show)
        Assert.Contains("Unknown destination was detected.", Messages(AddressOf form.BtnUpdate.PerformClick))
        ' The write never started, so the receiver saved no image.
        Assert.False(File.Exists("received.bin"))
    End Sub

    <Fact>
    Public Sub UpdateWritesTheImageAndAboutShowsWhatWasFound()
        StartReceiver(&H31)
        Messages(AddressOf form.Show)
        Assert.Contains("Firmware of DWR-S02D was updated in 1.07.", Messages(AddressOf form.BtnUpdate.PerformClick))
        Assert.Equal(100, barAtMessage)
        ' The receiver saves the image only after an end frame with the right length and sum. Its
        ' bytes, printed as hex, must equal the resource string.
        Assert.Equal(DWR_S02D_Updater.My.Resources.Resource1.DWR_S02D_CPU_V1_07_160729A,
                     String.Concat(File.ReadAllBytes("received.bin").Select(Function(b) b.ToString("X2"))))
        Dim about As String = Messages(AddressOf form.BtnAbout.PerformClick)
        Assert.Contains("Destination: CE2127", about)
        Assert.Contains("COM Port: COM3", about)
    End Sub

    <Fact>
    Public Sub WriteFailsWhenTheReceiverDoesNotAnswer()
        StartPort()
        Messages(AddressOf form.Show)
        strSelectComPort = "COM3"
        ' socat runs but no receiver answers, so the write must fail rather than hang.
        Assert.False(ReWrite_MainCPU(7))
    End Sub

End Class
