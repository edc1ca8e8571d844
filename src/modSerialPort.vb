' Configures and opens FrmMain's shared SerialPort1 at 38400 baud, no parity and one stop bit,
' with RTS and DTR off. It can open either the globally selected port or a given port name, and
' can close the port again. Both open functions report failure as False instead of raising an
' error.
Option Explicit On

Module modSerialPort

    'ポートの設定とオープン
    Public Function PortOpen(ByRef PortSettings As String, ByRef Mode As Short) As Boolean

        On Error GoTo ErrHandler

        ' An empty selected port returns False before any port property is touched.
        If strSelectComPort = "" Then
            Exit Function
        End If
        FrmMain.SerialPort1.PortName = strSelectComPort
        FrmMain.SerialPort1.BaudRate = 38400
        FrmMain.SerialPort1.Parity = System.IO.Ports.Parity.None '奇偶ビットなし
        FrmMain.SerialPort1.StopBits = System.IO.Ports.StopBits.One
        FrmMain.SerialPort1.RtsEnable = False
        FrmMain.SerialPort1.DtrEnable = False
        ' The DataReceived event fires once at least two bytes are waiting.
        FrmMain.SerialPort1.ReceivedBytesThreshold = 2 '2byte
        FrmMain.SerialPort1.Open()
        ' Clearing both buffers right after Open drops any leftover bytes, so the first read sees
        ' only new traffic.
        FrmMain.SerialPort1.DiscardOutBuffer()
        FrmMain.SerialPort1.DiscardInBuffer()

        PortOpen = True
        Exit Function

ErrHandler:
        Exit Function

    End Function

    Public Function PortOpen2(ByVal strPortName As String) As Boolean

        On Error GoTo ErrHandler

        With FrmMain
            .SerialPort1.PortName = strPortName
            .SerialPort1.BaudRate = 38400
            .SerialPort1.Parity = System.IO.Ports.Parity.None '奇偶ビットなし
            .SerialPort1.StopBits = System.IO.Ports.StopBits.One
            .SerialPort1.RtsEnable = False
            .SerialPort1.DtrEnable = False
            .SerialPort1.ReceivedBytesThreshold = 2 '2byte
            ' Open throws if the port is already open or cannot be opened; the handler turns that
            ' into a False result.
            .SerialPort1.Open()
            .SerialPort1.DiscardOutBuffer()
            .SerialPort1.DiscardInBuffer()
        End With

        PortOpen2 = True
        Exit Function

ErrHandler:
        Exit Function

    End Function

    'ポートクローズ
    Public Sub PortClose()

        ' There is no error handler here, so an exception from Close reaches the caller.
        FrmMain.SerialPort1.Close()

    End Sub

End Module
