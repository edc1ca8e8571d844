' Stand-in for System.IO.Ports.SerialPort, which under Mono cannot open a pseudo-terminal and raises
' no DataReceived. It opens PortName as a path (the pseudo-terminal that socat links under that name
' in the working folder) and raises DataReceived once ReceivedBytesThreshold bytes are waiting.
Public Class SerialPort

    Public Event DataReceived As SerialDataReceivedEventHandler

    Public PortName As String
    Public BaudRate As Integer
    Public Parity As System.IO.Ports.Parity
    Public StopBits As System.IO.Ports.StopBits
    Public RtsEnable As Boolean
    Public DtrEnable As Boolean
    Public ReceivedBytesThreshold As Integer = 1

    Private port As FileStream
    Private portOut As FileStream
    Private ReadOnly inBuffer As New List(Of Byte)

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
    End Sub

    Public Sub Open()
        ' Mono's FileStream writes back what it has read before a write: read and write apart.
        port = New FileStream(PortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        portOut = New FileStream(PortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        ' A pseudo-terminal's settings go back to cooked, with echo, at its last close: set them raw.
        Diagnostics.Process.Start("stty", "-F " & PortName & " raw -echo").WaitForExit()
        Dim reader As New Threading.Thread(AddressOf ReadPort)
        reader.IsBackground = True
        reader.Start(port)
    End Sub

    ' A read still waiting on a closed port hands what it gets to the port opened since.
    Private Sub ReadPort(ByVal stream As Object)
        Dim buf(255) As Byte
        Dim n As Integer
        Try
            Do
                n = DirectCast(stream, FileStream).Read(buf, 0, buf.Length)
                SyncLock inBuffer
                    If port IsNot Nothing Then inBuffer.AddRange(buf.Take(n))
                End SyncLock
                If port IsNot Nothing AndAlso BytesToRead >= ReceivedBytesThreshold Then
                    RaiseEvent DataReceived(Me, Nothing)
                End If
            Loop While n > 0 AndAlso stream Is port
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property BytesToRead() As Integer
        Get
            SyncLock inBuffer
                Return inBuffer.Count
            End SyncLock
        End Get
    End Property

    Public Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        SyncLock inBuffer
            count = Math.Min(count, inBuffer.Count)
            inBuffer.CopyTo(0, buffer, offset, count)
            inBuffer.RemoveRange(0, count)
        End SyncLock
        Return count
    End Function

    Public Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        portOut.Write(buffer, offset, count)
        portOut.Flush()
    End Sub

    Public Sub DiscardInBuffer()
        SyncLock inBuffer
            inBuffer.Clear()
        End SyncLock
    End Sub

    Public Sub DiscardOutBuffer()
    End Sub

    Public Sub Close()
        If port IsNot Nothing Then
            port.Close()
            portOut.Close()
            port = Nothing
        End If
        DiscardInBuffer()
    End Sub

End Class
