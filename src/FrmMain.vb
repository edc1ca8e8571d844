Option Explicit On

Public Class FrmMain

    ''' <summary>
    ''' Another running copy ends the process before any setup; otherwise setup runs in this order
    ''' and message 11 is shown last.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '二重起動禁止
        If PrevInstance() Then
            End
        End If

        Call InitSystem()
        Call InitTimer()
        Call InitProgressBar()
        Call InitProgressBarMsg()
        SubMsg(11, "")

    End Sub

    ''' <summary>
    ''' The button is disabled for the whole update, because modComm's waits pump events with
    ''' Application.DoEvents and a second click could start a nested update. The message shows
    ''' before the bar is reset, so the bar still holds its final value.
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        BtnUpdate.Enabled = False
        SubMsg(UpdateMainCPU(), "")
        Call InitProgressBar()
        Call InitProgressBarMsg()
        BtnUpdate.Enabled = True

    End Sub

    Private Sub BtnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAbout.Click

        SubMsg(103, "")

    End Sub

    'COMポート検出、仕向け読み出し、Main-CPU書きこみを行う
    '戻り値: 結果のメッセージ番号
    Friend Function UpdateMainCPU() As Short

        Dim readAdr(1) As Integer
        Dim bResult As Boolean

        ' Returns 100 when no port is found, 101 when the destination read or check fails, 116
        ' after a good write and 102 after a failed one.
        If GetUseComNo(TmpTarget, strSelectComPort) = False Then
            UpdateMainCPU = 100
            Exit Function
        End If
        TargetType = TmpTarget

        bResult = GetDestination(strSelectComPort, readAdr) AndAlso _
                  CheckDestination(strSelectComPort, readAdr, strSelectDestination)
        ' Closed on either outcome, so returning 101 leaves no port open.
        Call PortClose()
        If bResult = False Then
            UpdateMainCPU = 101
            Exit Function
        End If

        Call ControlVisibleProgressBar(True)
        Call PutProgressBarMsg("Updating Main-CPU (" & strSelectDestination & ") ...")
        bResult = ReWrite_MainCPU(TargetType)
        Call PortClose()
        If bResult Then
            UpdateMainCPU = 116
        Else
            UpdateMainCPU = 102
        End If

    End Function

    ''' <summary>
    ''' Appends whatever is waiting under the RecvData lock, which SendFrame also takes while it
    ''' looks for a complete answer.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived

        Dim buf(SerialPort1.BytesToRead - 1) As Byte

        SerialPort1.Read(buf, 0, buf.Length)
        SyncLock RecvData
            RecvData.AddRange(buf)
        End SyncLock

    End Sub

    Private Sub TimComportWait_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimComportWait.Tick

        TimComportWait.Enabled = False
        bComportWait = False

    End Sub

    Private Sub TimTimeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimTimeout.Tick

        TimTimeout.Enabled = False
        bTimeout = True

    End Sub

End Class
