' Stand-in for the receiver (a device): answers the updater's serial protocol, as laid out at the
' top of src/modComm.vb, on a pseudo-terminal.
' Usage: mono Receiver.exe PORT DESTINATION-BYTE IMAGE-FILE
' Its EEPROM's address page at 512 lists the destination addresses &H10 and &H11, which hold
' DESTINATION-BYTE. A firmware write that ends with the right length and checksum is saved to
' IMAGE-FILE.
Module Receiver

    Sub Main(ByVal args() As String)
        Dim port As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim portOut As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Diagnostics.Process.Start("stty", "-F " & args(0) & " raw -echo").WaitForExit()
        Console.WriteLine("receiver ready on {0}, destination byte {1}", args(0), args(1))
        Dim eeprom(1023) As Byte
        Dim image As New List(Of Byte)
        eeprom(513) = &H10
        eeprom(515) = &H11
        eeprom(&H10) = CByte(args(1))
        eeprom(&H11) = CByte(args(1))
        Do
            If ReadBytes(port, 1)(0) <> &H2 Then Continue Do
            Dim head() As Byte = ReadBytes(port, 4)
            Dim data() As Byte = ReadBytes(port, head(3))
            Dim sum As Byte = ReadBytes(port, 1)(0)
            Dim adr As Integer = head(1) * 256 + head(2)
            Dim answer() As Byte = {}
            Dim ok As Boolean = ((head.Sum(Function(b) CInt(b)) + data.Sum(Function(b) CInt(b))) And &HFF) = sum
            If ok Then
                Select Case ChrW(head(0))
                    Case "R"
                        answer = eeprom.Skip(adr).Take(data(0)).ToArray()
                    Case "W"
                        If adr = 0 Then image.Clear()
                        image.AddRange(data)
                    Case "E"
                        Dim imageSum As Integer = image.Sum(Function(b) CInt(b)) And &HFFFF
                        ok = (CInt(data(0)) << 24 Or CInt(data(1)) << 16 Or CInt(data(2)) << 8 Or data(3)) = image.Count AndAlso _
                             (data(4) * 256 + data(5)) = imageSum
                        If ok Then
                            File.WriteAllBytes(args(2), image.ToArray())
                            Console.WriteLine("image received: {0} bytes, checksum {1:X4}", image.Count, imageSum)
                        End If
                    Case Else
                        ok = False
                End Select
            End If
            Dim reply() As Byte = New Byte() {If(ok, &H6, &H15), CByte(answer.Length)}.Concat(answer).ToArray()
            portOut.Write(reply, 0, reply.Length)
            portOut.Flush()
        Loop
    End Sub

    Private Function ReadBytes(ByVal port As Stream, ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got As Integer = 0
        Do While got < count
            Dim n As Integer = port.Read(buf, got, count - got)
            If n = 0 Then Throw New EndOfStreamException()
            got += n
        Loop
        Return buf
    End Function

End Module
