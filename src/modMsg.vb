' Builds and shows the program's message boxes from a numeric code, using FrmMain's caption as the
' title. Codes 110 to 117 give notices that firmware was updated, codes 11 and 103 give
' informational text, and codes 100 to 102 give critical errors. Each branch only sets the text
' and the style, and a single MsgBox call at the end shows the result. Code 103 also reads the
' shared strSelectDestination and strSelectComPort values, so those should be set before it is
' requested.
Option Explicit On

Imports System

Module modMsg

    '処理区分
    Public Function SubMsg(ByRef intMsg As Short, ByRef strMsg As String) As Short

        Dim tmpString As String = ""
        Dim style As MsgBoxStyle

        On Error GoTo ErrHandler

        Dim title As String = FrmMain.Text

        Select Case intMsg

            ' Codes 110 to 117 all follow one pattern: a first line naming the model and the
            ' firmware version it reached, then a line asking the user to check that unit's
            ' version menu. All of them use the Information icon.
            Case 110
                tmpString = "Firmware of DWT-B01 was updated in 1.20." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWT-B01."
                style = MsgBoxStyle.Information

            Case 111
                tmpString = "Firmware of DWR-S01D was updated in 1.12." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWR-S01D."
                style = MsgBoxStyle.Information

            Case 112
                tmpString = "Firmware of DWT-P01 was updated in 1.20." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWT-P01."
                style = MsgBoxStyle.Information

            Case 113
                tmpString = "Firmware of DWM-01 was updated in 1.10." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWM-01."
                style = MsgBoxStyle.Information

            Case 114
                tmpString = "Firmware of DWT-B01 was updated in 2.10." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWT-B01."
                style = MsgBoxStyle.Information

            Case 115
                tmpString = "Firmware of DWT-P01 was updated in 2.10." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWT-P01."
                style = MsgBoxStyle.Information

            Case 116
                tmpString = "Firmware of DWR-S02D was updated in 1.07." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWR-S02D."
                style = MsgBoxStyle.Information

            Case 117
                tmpString = "Firmware of DWM-02 was updated in 1.01." & vbCrLf
                tmpString = tmpString & "Please confirm a version from a VERSION menu of DWM-02."
                style = MsgBoxStyle.Information

            Case 11

                ' The selector is the literal 7, so only the Case 7 line sets the text and the
                ' other cases cannot match. Codes 100, 102 and 103 use the same constant selector.
                Select Case 7
                    Case 1
                        tmpString = "Version 1.20 Updater for DWT-B01 Version 1.XX unit." & vbCrLf & vbCrLf
                        tmpString = tmpString & "                               and" & vbCrLf & vbCrLf
                        tmpString = tmpString & "Version 2.10 Updater for DWT-B01 Version 2.XX unit."
                    Case 2
                        tmpString = "DWR-S01D Version 1.12 Updater"
                    Case 3
                        tmpString = "Version 1.20 Updater for DWT-P01 Version 1.XX unit." & vbCrLf & vbCrLf
                        tmpString = tmpString & "                               and" & vbCrLf & vbCrLf
                        tmpString = tmpString & "Version 2.10 Updater for DWT-P01 Version 2.XX unit."
                    Case 4
                        tmpString = "DWM-01 Version 1.10 Updater"
                    Case 7
                        tmpString = "DWR-S02D Version 1.07 Updater"
                    Case 8
                        tmpString = "DWM-02 Version 1.01 Updater"
                End Select

                ' OkOnly carries no icon flag, so this box shows plain text with a single OK
                ' button.
                style = MsgBoxStyle.OkOnly

            Case 100

                ' Code 100 builds one sentence by placing the Case 7 model name between this
                ' opening and " and PC.", then adds a second line about the USB driver.
                tmpString = "Please identify connection between "

                Select Case 7
                    Case 1
                        tmpString = tmpString & "DWT-B01"
                    Case 2
                        tmpString = tmpString & "DWR-S01D"
                    Case 3
                        tmpString = tmpString & "DWT-P01"
                    Case 4
                        tmpString = tmpString & "DWM-01"
                    Case 7
                        tmpString = tmpString & "DWR-S02D"
                    Case 8
                        tmpString = tmpString & "DWM-02"
                End Select

                tmpString = tmpString & " and PC." & vbCrLf
                tmpString = tmpString & "Or please install USB driver."
                ' Codes 100, 101 and 102 all use the Critical icon.
                style = MsgBoxStyle.Critical

            Case 101
                tmpString = "Unknown destination was detected."
                style = MsgBoxStyle.Critical

            Case 102

                ' The model name is spliced between the two fixed halves, giving one sentence that
                ' asks the user to reboot the unit and update it again.
                tmpString = "An error occurred during update. After rebooting "
                Select Case 7
                    Case 1
                        tmpString = tmpString & "DWT-B01"
                    Case 2
                        tmpString = tmpString & "DWR-S01D"
                    Case 3
                        tmpString = tmpString & "DWT-P01"
                    Case 4
                        tmpString = tmpString & "DWM-01"
                    Case 7
                        tmpString = tmpString & "DWR-S02D"
                    Case 8
                        tmpString = tmpString & "DWM-02"
                End Select
                tmpString = tmpString & ", please update it again."
                style = MsgBoxStyle.Critical

            Case 103

                Select Case 7
                    Case 1
                        tmpString = "DWT-B01 Version 1.20/2.10 Updater" & vbCrLf & vbCrLf
                    Case 2
                        tmpString = "DWR-S01D Version 1.12 Updater" & vbCrLf & vbCrLf
                    Case 3
                        tmpString = "DWT-P01 Version 1.20/2.10 Updater" & vbCrLf & vbCrLf
                    Case 4
                        tmpString = "DWM-01 Version 1.10 Updater" & vbCrLf & vbCrLf
                    Case 7
                        tmpString = "DWR-S02D Version 1.07 Updater" & vbCrLf & vbCrLf
                    Case 8
                        tmpString = "DWM-02 Version 1.01 Updater" & vbCrLf & vbCrLf
                End Select

                ' Code 103 stacks its lines with a blank line between each one: the updater title
                ' from the Case 7 branch, the GUI version, a build label, the destination and the
                ' COM port.
                tmpString = tmpString & "GUI Version: 1.02" & vbCrLf & vbCrLf

                tmpString = tmpString & "Date: 170110A" & vbCrLf & vbCrLf

                ' strSelectDestination is inserted as it is, so an empty value leaves nothing
                ' after the label.
                tmpString = tmpString & "Destination: " & strSelectDestination & vbCrLf & vbCrLf

                tmpString = tmpString & "COM Port: "
                ' An empty port name is shown as the word Nothing instead of a blank, so the box
                ' always states a port value.
                If strSelectComPort <> "" Then
                    tmpString = tmpString & strSelectComPort
                Else
                    tmpString = tmpString & "Nothing"
                End If
                style = MsgBoxStyle.OkOnly

        End Select

        SubMsg = MsgBox(tmpString, style, title)
        Exit Function

' The error is swallowed and the return value stays at its default of 0, with no box shown.
ErrHandler:
        Exit Function

    End Function

End Module
