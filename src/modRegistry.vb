' Finds the COM port a connected unit is using by querying WMI for Plug and Play entities and
' matching the vendor and product IDs embedded in each DeviceID. The target code chooses the
' expected product ID. Codes 5 and 6 try two IDs in turn and also set the shared TmpTarget on the
' second try. On success the port name, such as COM5, is returned through the ByRef argument.
Option Explicit On

Imports System
Imports Microsoft.Win32
Imports System.Security.Permissions

Module modRegistry

    ''' <summary>
    ''' Compared against the eight characters that start at "VID_" in each DeviceID, so every ID
    ''' constant here must keep its four-character prefix plus four characters.
    ''' </summary>
    Private Const STR_VID_SONY_DWX As String = "VID_054C"

    'DWT-B01用
    Private Const STR_PID_DWT_B01 As String = "PID_0363"
    'DWR-S01D用
    Private Const STR_PID_DWR_S01D As String = "PID_0364"
    'DWT-P01用
    Private Const STR_PID_DWT_P01 As String = "PID_03D2"
    'DWM-01用
    Private Const STR_PID_DWM_01 As String = "PID_03F5"
    'DWT-B01用
    Private Const STR_PID_DWT_B01_E As String = "PID_04C5"
    'DWT-P01用
    Private Const STR_PID_DWT_P01_E As String = "PID_04EC"
    'DWR-S02D用
    Private Const STR_PID_DWR_S02D As String = "PID_06A6"
    'DWM-02用
    Private Const STR_PID_DWM_02 As String = "PID_06AF"
    'DWT-B01用(New)
    Private Const STR_PID_DWT_B01_N As String = "PID_097F"
    'DWM-02用(New)
    Private Const STR_PID_DWM_02_N As String = "PID_0980"

    '使用中のCOM番号を求める
    '戻り値:
    'True(OK)  False(NG)
    '引数:
    'tgt    対象機種
    'p_StrComPort 使用中のCOM番号
    Public Function GetUseComNo(ByVal tgt As Short, ByRef pStrComPort As String) As Boolean

        Dim FoundFlag As Boolean = False
        Dim RetDeviceID As String
        Dim RetPID As String
        Dim RetVID As String
        Dim RetCOMID As String
        Dim j As Integer
        Dim IndexEnd As Integer
        Dim RetName As String
        Dim computer As String = "."
        Dim wmi As Object
        Dim instance As Object
        Dim instances As Object
        Dim strPID As String
        Dim i As Integer

        ' Connects to the local machine's root\cimv2 namespace ("." means this computer). The
        ' query below keeps only entities of one fixed device class whose Name contains "(COM", so
        ' every instance examined carries a COM suffix in its name.
        wmi = GetObject("winmgmts:\\" & computer & "\root\cimv2")

        'ドライバがインストールされているデバイスを抽出
        instances = _
            wmi.ExecQuery _
                ("Select * from Win32_PNPEntity " & _
                 "Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}')" _
                 & " and (Name like '%(COM%)')")

        ' strPID starts empty, which matters for target codes not listed below: an empty string
        ' never equals an eight-character PID, so the search finds nothing and the function
        ' returns False.
        RetName = ""
        RetCOMID = ""
        RetDeviceID = ""
        RetVID = ""
        RetPID = ""
        strPID = ""

        '対象機種はDWT-B01かDWT-P01か 旧仕様か新仕様か
        If (tgt = 5 Or tgt = 6) Then
            '旧仕様(古いVerの機種)でやってみて駄目なら新仕様でやってみる
            i = 0
            ' Two passes are made: pass 0 looks for the _E product ID and pass 1 for the plain
            ' one. The loop stops after the first pass that finds a port, so when devices with
            ' both IDs are present, the _E match wins.
            Do While (i <= 1)
                Select Case (i)
                    Case 0
                        'B01かP01か
                        Select Case (tgt)
                            Case 5
                                strPID = STR_PID_DWT_B01_E
                            Case 6
                                strPID = STR_PID_DWT_P01_E
                        End Select
                    Case 1
                        Select Case (tgt)
                            Case 5
                                ' TmpTarget is changed only in pass 1, and it stays changed even
                                ' if that pass also finds nothing; no other branch of this
                                ' function sets it.
                                TmpTarget = 1
                                strPID = STR_PID_DWT_B01
                            Case 6
                                TmpTarget = 3
                                strPID = STR_PID_DWT_P01
                        End Select
                End Select
                'Comポート取得
                For Each instance In instances
                    'Comポート名を取得
                    RetName = instance.Name
                    'デバイスのIDを取得
                    RetDeviceID = instance.DeviceID
                    'VIDを探す
                    j = RetDeviceID.IndexOf("VID_")
                    If (j <> -1) Then
                        'VIDを抽出
                        RetVID = RetDeviceID.Substring(j, 8)
                        If (RetVID = STR_VID_SONY_DWX) Then
                            'PIDを探す
                            j = RetDeviceID.IndexOf("PID_")
                            If (j <> -1) Then
                                'PIDを抽出
                                RetPID = RetDeviceID.Substring(j, 8)
                                If (RetPID = strPID) Then
                                    'Comポート名を見つけ
                                    j = RetName.IndexOf("(COM")
                                    IndexEnd = RetName.IndexOf(")", j)
                                    RetCOMID = RetName.Substring(j + 1, IndexEnd - j - 1)
                                    pStrComPort = RetCOMID
                                    FoundFlag = True
                                    ' The first matching entity ends the scan, and any later
                                    ' device with the same IDs is ignored.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next instance
                If (FoundFlag) Then
                    Exit Do
                End If
                i += 1
            Loop

        Else
            ' This is the single-pass case: codes 2, 4, 7, 8, 9 and 10 each map to one product ID,
            ' and TmpTarget is left alone.
            Select Case (tgt)
                Case 2
                    strPID = STR_PID_DWR_S01D
                Case 4
                    strPID = STR_PID_DWM_01
                Case 7
                    strPID = STR_PID_DWR_S02D
                Case 8
                    strPID = STR_PID_DWM_02
                Case 9
                    strPID = STR_PID_DWT_B01_N
                Case 10
                    strPID = STR_PID_DWM_02_N
            End Select
            'Comポート取得
            For Each instance In instances
                'Comポート名を取得
                RetName = instance.Name
                'デバイスのIDを取得
                RetDeviceID = instance.DeviceID
                'VIDを探す
                j = RetDeviceID.IndexOf("VID_")
                If (j <> -1) Then
                    'VIDを抽出
                    RetVID = RetDeviceID.Substring(j, 8)
                    If (RetVID = STR_VID_SONY_DWX) Then
                        'PIDを探す
                        j = RetDeviceID.IndexOf("PID_")
                        If (j <> -1) Then
                            'PIDを抽出
                            RetPID = RetDeviceID.Substring(j, 8)
                            If (RetPID = strPID) Then
                                'Comポート名を見つけ
                                j = RetName.IndexOf("(COM")
                                IndexEnd = RetName.IndexOf(")", j)
                                RetCOMID = RetName.Substring(j + 1, IndexEnd - j - 1)
                                pStrComPort = RetCOMID
                                FoundFlag = True
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next instance
        End If

        ' pStrComPort is written only on a match, so when the result is False it still holds
        ' whatever the caller passed in.
        GetUseComNo = FoundFlag

    End Function

End Module
