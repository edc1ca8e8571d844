' Thin wrappers that drive FrmMain's PrgBarUpdate bar and LblProgress label, so other modules can
' reset, restyle, show, fill and caption the progress display without touching the form directly.
Option Explicit On

Imports System

Module modProgressBar

    Public Sub InitProgressBar()

        FrmMain.PrgBarUpdate.Value = 0
        FrmMain.PrgBarUpdate.Visible = False

    End Sub

    ''' <summary>
    ''' Maps 1, 2 and 3 to Blocks, Continuous and Marquee; any other value leaves the current style
    ''' unchanged.
    ''' </summary>
    Public Sub ControlBarStyleProgressBar(ByVal style As Integer)

        Select Case style

            Case 1
                FrmMain.PrgBarUpdate.Style = ProgressBarStyle.Blocks
            Case 2
                FrmMain.PrgBarUpdate.Style = ProgressBarStyle.Continuous
            Case 3
                FrmMain.PrgBarUpdate.Style = ProgressBarStyle.Marquee
        End Select

    End Sub

    Public Sub ControlVisibleProgressBar(ByVal bVisible As Boolean)

        FrmMain.PrgBarUpdate.Visible = bVisible

    End Sub

    ''' <summary>
    ''' The value is not clamped; a value outside the bar's Minimum to Maximum range makes the
    ''' ProgressBar throw, and nothing here catches it.
    ''' </summary>
    Public Sub SetProgressBarValue(ByVal val As Integer)

        FrmMain.PrgBarUpdate.Value = val

    End Sub

    Public Sub InitProgressBarMsg()

        FrmMain.LblProgress.Text = ""

    End Sub

    Public Sub PutProgressBarMsg(ByVal strMsg As String)

        FrmMain.LblProgress.Text = strMsg

    End Sub

End Module
