<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SerialPort1 = New SerialPort(Me.components)
        Me.TimComportWait = New System.Windows.Forms.Timer(Me.components)
        Me.TimTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.PrgBarUpdate = New System.Windows.Forms.ProgressBar
        Me.LblProgress = New System.Windows.Forms.Label
        Me.BtnUpdate = New System.Windows.Forms.Button
        Me.BtnAbout = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PrgBarUpdate
        '
        Me.PrgBarUpdate.Location = New System.Drawing.Point(12, 36)
        Me.PrgBarUpdate.Name = "PrgBarUpdate"
        Me.PrgBarUpdate.Size = New System.Drawing.Size(320, 23)
        Me.PrgBarUpdate.TabIndex = 0
        '
        'LblProgress
        '
        Me.LblProgress.Location = New System.Drawing.Point(12, 12)
        Me.LblProgress.Name = "LblProgress"
        Me.LblProgress.Size = New System.Drawing.Size(320, 18)
        Me.LblProgress.TabIndex = 1
        '
        'BtnUpdate
        '
        Me.BtnUpdate.Location = New System.Drawing.Point(12, 72)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.Size = New System.Drawing.Size(150, 28)
        Me.BtnUpdate.TabIndex = 2
        Me.BtnUpdate.Text = "Update"
        Me.BtnUpdate.UseVisualStyleBackColor = True
        '
        'BtnAbout
        '
        Me.BtnAbout.Location = New System.Drawing.Point(182, 72)
        Me.BtnAbout.Name = "BtnAbout"
        Me.BtnAbout.Size = New System.Drawing.Size(150, 28)
        Me.BtnAbout.TabIndex = 3
        Me.BtnAbout.Text = "About"
        Me.BtnAbout.UseVisualStyleBackColor = True
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 112)
        Me.Controls.Add(Me.BtnAbout)
        Me.Controls.Add(Me.BtnUpdate)
        Me.Controls.Add(Me.LblProgress)
        Me.Controls.Add(Me.PrgBarUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DWR-S02D Updater"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SerialPort1 As SerialPort
    Friend WithEvents TimComportWait As System.Windows.Forms.Timer
    Friend WithEvents TimTimeout As System.Windows.Forms.Timer
    Friend WithEvents PrgBarUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents LblProgress As System.Windows.Forms.Label
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents BtnAbout As System.Windows.Forms.Button

End Class
