Option Explicit On

Module modTimer

    '前準備後処理的なタイマー設定
    Public Sub InitTimer()

        ' Intervals are in milliseconds, so the port wait timer ticks every 0.1 s and the timeout
        ' timer every 0.5 s.
        FrmMain.TimComportWait.Interval = 100
        FrmMain.TimTimeout.Interval = 500 'タイムアウト時間

    End Sub

End Module
