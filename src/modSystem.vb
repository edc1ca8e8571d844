' Sets program-wide defaults at startup by storing the default target code in the shared
' TmpTarget.
Option Explicit On

Module modSystem

    Public Sub InitSystem()

        Call InitDefaultTarget()

    End Sub

    'デフォルトのターゲットをセットする
    Public Sub InitDefaultTarget()

        ' The selector is the literal 7, so TmpTarget always becomes 7, a code that GetUseComNo
        ' handles in its single-pass branch.
        Select Case 7

            Case 1
                TmpTarget = 5
            Case 2
                TmpTarget = 2
            Case 3
                TmpTarget = 6
            Case 4
                TmpTarget = 4
            Case 7
                TmpTarget = 7
            Case 8
                TmpTarget = 8
        End Select

    End Sub

End Module
