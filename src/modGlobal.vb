Option Explicit On

''' <summary>
''' Shared state that UpdateMainCPU fills step by step and that later steps and messages read.
''' </summary>
Module modGlobal

    '対象機種(InitDefaultTarget, GetUseComNo)
    Public TmpTarget As Short
    '接続中の対象機種(TmpTargetを引き継ぐ)
    Public TargetType As Short
    '使用中のCOM番号
    Public strSelectComPort As String
    '仕向け
    Public strSelectDestination As String

End Module
