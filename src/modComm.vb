Option Explicit On

' The receiver's serial protocol.
' A request is a frame: STX(&H02) CMD ADR_H ADR_L LEN DATA(LEN bytes) SUM, where SUM is the low 8 bits
' of the sum of the bytes from CMD to the last DATA byte.
'   "R"(&H52) reads the EEPROM: ADR is the first address, DATA one byte, the number of bytes to read.
'   "W"(&H57) writes one block of the CPU image: ADR is the block number, DATA the block (128 bytes,
'             the last one may be shorter).
'   "E"(&H45) ends the write: ADR is 0, DATA the image's length (4 bytes) and the low 16 bits of the
'             sum of its bytes (2 bytes), high byte first; the receiver checks both.
' The answer is ACK(&H06), or NAK(&H15) for a refused frame, then COUNT, then COUNT bytes of data
' (COUNT is 0 but for "R").
Module modComm

    Private Const STX As Byte = &H2
    Private Const ACK As Byte = &H6
    Private Const CMD_READ As Byte = &H52
    Private Const CMD_WRITE As Byte = &H57
    Private Const CMD_END As Byte = &H45
    Private Const BLOCK_SIZE As Integer = 128

    '受信データ(FrmMain.SerialPort1_DataReceived)
    Public RecvData As New List(Of Byte)
    'タイムアウト(FrmMain.TimTimeout_Tick)
    Public bTimeout As Boolean
    'ポート待ち(FrmMain.TimComportWait_Tick)
    Public bComportWait As Boolean

    'フレームを送り応答を待つ
    '戻り値:
    'True(ACK)  False(NAK, タイムアウト)
    Private Function SendFrame(ByVal cmd As Byte, ByVal adr As Integer, ByVal data() As Byte, _
                               ByRef pAnswer() As Byte) As Boolean

        Dim frame(data.Length + 5) As Byte
        Dim sum As Integer = 0
        Dim i As Integer

        frame(0) = STX
        frame(1) = cmd
        frame(2) = CByte(adr \ 256)
        frame(3) = CByte(adr Mod 256)
        frame(4) = CByte(data.Length)
        data.CopyTo(frame, 5)
        For i = 1 To data.Length + 4
            sum += frame(i)
        Next i
        frame(data.Length + 5) = CByte(sum And &HFF)

        SyncLock RecvData
            RecvData.Clear()
        End SyncLock
        FrmMain.SerialPort1.Write(frame, 0, frame.Length)

        bTimeout = False
        FrmMain.TimTimeout.Enabled = True
        Do Until bTimeout
            bComportWait = True
            FrmMain.TimComportWait.Enabled = True
            Do While bComportWait
                Application.DoEvents()
            Loop
            SyncLock RecvData
                If RecvData.Count >= 2 AndAlso RecvData.Count >= RecvData(1) + 2 Then
                    pAnswer = RecvData.GetRange(2, RecvData(1)).ToArray()
                    SendFrame = (RecvData(0) = ACK)
                    Exit Do
                End If
            End SyncLock
        Loop
        FrmMain.TimTimeout.Enabled = False

    End Function

    'EEPROMのアドレスページを読み出す
    'pReadAdr : 読み出したアドレス(2byte毎, 上位byteから)
    Public Function SubSendReadEepromPage_Address(ByVal tgt As Short, ByVal adr As Integer, _
                                                  ByRef pReadAdr() As Integer) As Boolean

        Dim answer() As Byte = Nothing
        Dim i As Integer

        On Error GoTo ErrHandler

        If SendFrame(CMD_READ, adr, New Byte() {CByte((UBound(pReadAdr) + 1) * 2)}, answer) = False Then
            Exit Function
        End If
        For i = 0 To UBound(pReadAdr)
            pReadAdr(i) = answer(i * 2) * 256 + answer(i * 2 + 1)
        Next i
        SubSendReadEepromPage_Address = True
        Exit Function

ErrHandler:
        Exit Function

    End Function

    'EEPROMの仕向けを1byte読み出す
    Public Function SubSendReadEepromPage_Destination(ByVal tgt As Short, ByVal adr As Integer, _
                                                      ByRef data As Byte) As Boolean

        Dim answer() As Byte = Nothing

        On Error GoTo ErrHandler

        If SendFrame(CMD_READ, adr, New Byte() {1}, answer) = False Then
            Exit Function
        End If
        data = answer(0)
        SubSendReadEepromPage_Destination = True
        Exit Function

ErrHandler:
        Exit Function

    End Function

    'Resource1のCPUイメージをブロック毎に書きこみ、長さと和を確認させる
    Public Function SubWriteMainCPU(ByVal tgt As Short, ByRef mode As Short) As Boolean

        Dim strImage As String = My.Resources.Resource1.DWR_S02D_CPU_V1_07_160729A
        Dim image(strImage.Length \ 2 - 1) As Byte
        Dim answer() As Byte = Nothing
        Dim block() As Byte
        Dim iBlocks As Integer
        Dim sum As Integer = 0
        Dim i As Integer

        On Error GoTo ErrHandler

        If PortOpen(strSelectComPort, mode) = False Then
            Exit Function
        End If

        For i = 0 To UBound(image)
            image(i) = Convert.ToByte(strImage.Substring(i * 2, 2), 16)
            sum += image(i)
        Next i

        iBlocks = (image.Length + BLOCK_SIZE - 1) \ BLOCK_SIZE
        For i = 0 To iBlocks - 1
            block = image.Skip(i * BLOCK_SIZE).Take(BLOCK_SIZE).ToArray()
            If SendFrame(CMD_WRITE, i, block, answer) = False Then
                Exit Function
            End If
            Call SetProgressBarValue((i + 1) * 100 \ iBlocks)
        Next i

        SubWriteMainCPU = SendFrame(CMD_END, 0, BitConverter.GetBytes(image.Length).Reverse() _
                                    .Concat(BitConverter.GetBytes(CUShort(sum And &HFFFF)).Reverse()).ToArray(), answer)
        Exit Function

ErrHandler:
        Exit Function

    End Function

End Module
