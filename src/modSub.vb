' Holds the steps around a unit update: opening a port and reading an address table, turning a
' read byte into a destination label, running the main CPU write, matching port names and
' detecting a second running copy. GetDestination leaves the port open and fills the address array
' that CheckDestination then reads with. Both rely on the shared TargetType and on the
' SubSendReadEepromPage_ calls.
Option Explicit On

Imports System.IO.Ports

Module modSub

    '接続中の機種を抽出
    '戻り値:
    'True(OK)  False(NG)
    '引数
    'pStrPortName : Comポート名
    'pReadAdr     : 読み出しアドレス配列
    Public Function GetDestination(ByRef pStrPortName As String, _
                                   ByRef pReadAdr() As Integer) As Boolean

        ' This function never closes the port, whether it succeeds or fails; any failure returns
        ' False.
        On Error GoTo ErrHandler

        If (PortOpen2(pStrPortName) <> True) Then
            Exit Function
        End If

        ' The value 512 and the ByRef array are passed to SubSendReadEepromPage_Address, so
        ' pReadAdr ends up holding whatever that call writes into it.
        If (SubSendReadEepromPage_Address(TargetType, _
                                          512, _
                                          pReadAdr) <> True) Then
            Exit Function
        End If
        GetDestination = True

        Exit Function

ErrHandler:
        Exit Function

    End Function

    '接続中の機種を抽出
    '戻り値:
    'True(OK)  False(NG)
    '引数
    'pStrPortName : Comポート名
    'readAdr      : 読み出しアドレス配列
    Public Function CheckDestination(ByVal strPortName As String, _
                                    ByVal readAdr() As Integer, _
                                    ByRef pStrDestination As String) As Boolean

        Dim readData() As Byte
        Dim i As Integer
        Dim iMaxCount As Integer 'Max長

        ' The loop below stops at iMaxCount - 1, so the last element of readAdr is never read; for
        ' example, an array with UBound 3 reads indices 0, 1 and 2. With UBound 0 nothing is read
        ' and the result stays False.
        iMaxCount = UBound(readAdr)
        CheckDestination = False
        ReDim readData(iMaxCount)

        On Error GoTo ErrHandler
        For i = 0 To (iMaxCount - 1)
            ' The first failed read ends the loop with a False result.
            If (SubSendReadEepromPage_Destination(TargetType, _
                                                  readAdr(i), _
                                                  readData(i))) Then
                CheckDestination = True
            Else
                CheckDestination = False
                Exit For
            End If
        Next i

        If (CheckDestination = True) Then
            ' Only readData(0) chooses the label. A byte outside this table gives False and leaves
            ' pStrDestination unchanged.
            Select Case readData(0)
                Case &H31       '49
                    pStrDestination = "CE2127"
                Case &H29       '41
                    pStrDestination = "CE3338"
                Case &H25       '37
                    pStrDestination = "CE4248"
                Case &H2D       '45
                    pStrDestination = "CE5157"
                Case &H21       '33
                    pStrDestination = "CE6267"
                Case &H19       '25
                    pStrDestination = "U1424"
                Case &H11       '17
                    pStrDestination = "U3040"
                Case &H14       '20
                    pStrDestination = "U4250"
                Case &H3        ' 3
                    pStrDestination = "JB"
                Case &H41       '65
                    pStrDestination = "J1234B"
                Case &H44       '68
                    pStrDestination = "J34B"
                Case Else
                    CheckDestination = False
            End Select
        End If

        Exit Function

ErrHandler:
        Exit Function

    End Function

    'Main-CPUのIri書きこみを行う
    '戻り値:
    'True(OK)  False(NG)
    'tgt 対象機種
    Public Function ReWrite_MainCPU(ByVal tgt As Short) As Boolean

        Dim tmpMode As Short = 0

        On Error GoTo ErrHandler

        'Progress Bar Init
        SetProgressBarValue(0)

        ' tmpMode starts at 0 and is passed to SubWriteMainCPU. A False result or any error
        ' returns False; only a True result returns True.
        If SubWriteMainCPU(tgt, tmpMode) = False Then
            Exit Function
        End If

        '成功と判断
        ReWrite_MainCPU = True
        Exit Function

ErrHandler:
        ReWrite_MainCPU = False
        Exit Function
    End Function

    ''' <summary>
    ''' Checks each pair of strings and reports the first match in strTmpPortName order: {"COM1",
    ''' "COM3"} against {"COM3"} returns True with pIndex 1. When nothing matches, pIndex keeps its
    ''' old value and the result is False.
    ''' </summary>
    Private Function is_OK_ComPort(ByVal strTmpPortName() As String, _
                                   ByVal strRegValue() As String, _
                                   ByRef pIndex As Integer) As Boolean

        Dim i As Integer
        Dim j As Integer
        On Error GoTo ErrHandler

        is_OK_ComPort = False
        For i = 0 To UBound(strTmpPortName)
            For j = 0 To UBound(strRegValue)
                If strTmpPortName(i) = strRegValue(j) Then
                    is_OK_ComPort = True
                    pIndex = i
                    Exit Function
                End If
            Next j
        Next i

        Exit Function

ErrHandler:
        Exit Function
    End Function

    'インスタンスチェック
    Public Function PrevInstance() As Boolean

        Dim ProcessName As String
        Dim RetFoundFlg As Boolean

        ProcessName = System.Diagnostics.Process.GetCurrentProcess.ProcessName
        RetFoundFlg = False
        ' The current process is counted as well, so more than one process with the same name
        ' means another copy is running.
        If System.Diagnostics.Process.GetProcessesByName(ProcessName).Length > 1 Then
            RetFoundFlg = True
        End If
        PrevInstance = RetFoundFlg

    End Function

End Module
