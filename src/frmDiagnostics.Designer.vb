<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagnostics
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents LblProberID As System.Windows.Forms.Label
    Public WithEvents TxtProberID As System.Windows.Forms.TextBox
    Public WithEvents LblMotorPos As System.Windows.Forms.Label
    Public WithEvents TxtMotorX As System.Windows.Forms.TextBox
    Public WithEvents TxtMotorY As System.Windows.Forms.TextBox
    Public WithEvents LblListeners As System.Windows.Forms.Label
    Public WithEvents LstListeners As System.Windows.Forms.ListBox
    Public WithEvents CmdRefresh As System.Windows.Forms.Button
    Public WithEvents FrmCommand As System.Windows.Forms.GroupBox
    Public WithEvents LblCommand As System.Windows.Forms.Label
    Public WithEvents TxtCommand As System.Windows.Forms.TextBox
    Public WithEvents CmdSend As System.Windows.Forms.Button
    Public WithEvents LblReply As System.Windows.Forms.Label
    Public WithEvents TxtReply As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblProberID = New System.Windows.Forms.Label()
        Me.TxtProberID = New System.Windows.Forms.TextBox()
        Me.LblMotorPos = New System.Windows.Forms.Label()
        Me.TxtMotorX = New System.Windows.Forms.TextBox()
        Me.TxtMotorY = New System.Windows.Forms.TextBox()
        Me.LblListeners = New System.Windows.Forms.Label()
        Me.LstListeners = New System.Windows.Forms.ListBox()
        Me.CmdRefresh = New System.Windows.Forms.Button()
        Me.FrmCommand = New System.Windows.Forms.GroupBox()
        Me.LblCommand = New System.Windows.Forms.Label()
        Me.TxtCommand = New System.Windows.Forms.TextBox()
        Me.CmdSend = New System.Windows.Forms.Button()
        Me.LblReply = New System.Windows.Forms.Label()
        Me.TxtReply = New System.Windows.Forms.TextBox()
        Me.FrmCommand.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblProberID
        '
        Me.LblProberID.Location = New System.Drawing.Point(8, 12)
        Me.LblProberID.Name = "LblProberID"
        Me.LblProberID.Size = New System.Drawing.Size(90, 17)
        Me.LblProberID.TabIndex = 0
        Me.LblProberID.Text = "Prober ID:"
        '
        'TxtProberID
        '
        Me.TxtProberID.Location = New System.Drawing.Point(104, 9)
        Me.TxtProberID.Name = "TxtProberID"
        Me.TxtProberID.ReadOnly = True
        Me.TxtProberID.Size = New System.Drawing.Size(200, 20)
        Me.TxtProberID.TabIndex = 1
        '
        'LblMotorPos
        '
        Me.LblMotorPos.Location = New System.Drawing.Point(8, 40)
        Me.LblMotorPos.Name = "LblMotorPos"
        Me.LblMotorPos.Size = New System.Drawing.Size(90, 17)
        Me.LblMotorPos.TabIndex = 2
        Me.LblMotorPos.Text = "Motor X / Y:"
        '
        'TxtMotorX
        '
        Me.TxtMotorX.Location = New System.Drawing.Point(104, 37)
        Me.TxtMotorX.Name = "TxtMotorX"
        Me.TxtMotorX.ReadOnly = True
        Me.TxtMotorX.Size = New System.Drawing.Size(96, 20)
        Me.TxtMotorX.TabIndex = 3
        '
        'TxtMotorY
        '
        Me.TxtMotorY.Location = New System.Drawing.Point(208, 37)
        Me.TxtMotorY.Name = "TxtMotorY"
        Me.TxtMotorY.ReadOnly = True
        Me.TxtMotorY.Size = New System.Drawing.Size(96, 20)
        Me.TxtMotorY.TabIndex = 4
        '
        'LblListeners
        '
        Me.LblListeners.Location = New System.Drawing.Point(8, 68)
        Me.LblListeners.Name = "LblListeners"
        Me.LblListeners.Size = New System.Drawing.Size(90, 17)
        Me.LblListeners.TabIndex = 5
        Me.LblListeners.Text = "Bus listeners:"
        '
        'LstListeners
        '
        Me.LstListeners.Location = New System.Drawing.Point(104, 65)
        Me.LstListeners.Name = "LstListeners"
        Me.LstListeners.Size = New System.Drawing.Size(200, 69)
        Me.LstListeners.TabIndex = 6
        '
        'CmdRefresh
        '
        Me.CmdRefresh.Location = New System.Drawing.Point(312, 9)
        Me.CmdRefresh.Name = "CmdRefresh"
        Me.CmdRefresh.Size = New System.Drawing.Size(75, 23)
        Me.CmdRefresh.TabIndex = 7
        Me.CmdRefresh.Text = "Refresh"
        '
        'FrmCommand
        '
        Me.FrmCommand.Controls.Add(Me.LblCommand)
        Me.FrmCommand.Controls.Add(Me.TxtCommand)
        Me.FrmCommand.Controls.Add(Me.CmdSend)
        Me.FrmCommand.Controls.Add(Me.LblReply)
        Me.FrmCommand.Controls.Add(Me.TxtReply)
        Me.FrmCommand.Location = New System.Drawing.Point(8, 142)
        Me.FrmCommand.Name = "FrmCommand"
        Me.FrmCommand.Size = New System.Drawing.Size(379, 80)
        Me.FrmCommand.TabIndex = 8
        Me.FrmCommand.TabStop = False
        Me.FrmCommand.Text = "GPIB Command"
        '
        'LblCommand
        '
        Me.LblCommand.Location = New System.Drawing.Point(8, 22)
        Me.LblCommand.Name = "LblCommand"
        Me.LblCommand.Size = New System.Drawing.Size(60, 17)
        Me.LblCommand.TabIndex = 0
        Me.LblCommand.Text = "Command:"
        '
        'TxtCommand
        '
        Me.TxtCommand.Location = New System.Drawing.Point(74, 19)
        Me.TxtCommand.Name = "TxtCommand"
        Me.TxtCommand.Size = New System.Drawing.Size(214, 20)
        Me.TxtCommand.TabIndex = 1
        '
        'CmdSend
        '
        Me.CmdSend.Location = New System.Drawing.Point(296, 17)
        Me.CmdSend.Name = "CmdSend"
        Me.CmdSend.Size = New System.Drawing.Size(75, 23)
        Me.CmdSend.TabIndex = 2
        Me.CmdSend.Text = "Send"
        '
        'LblReply
        '
        Me.LblReply.Location = New System.Drawing.Point(8, 50)
        Me.LblReply.Name = "LblReply"
        Me.LblReply.Size = New System.Drawing.Size(60, 17)
        Me.LblReply.TabIndex = 3
        Me.LblReply.Text = "Reply:"
        '
        'TxtReply
        '
        Me.TxtReply.Location = New System.Drawing.Point(74, 47)
        Me.TxtReply.Name = "TxtReply"
        Me.TxtReply.ReadOnly = True
        Me.TxtReply.Size = New System.Drawing.Size(297, 20)
        Me.TxtReply.TabIndex = 4
        '
        'frmDiagnostics
        '
        Me.AcceptButton = Me.CmdSend
        Me.ClientSize = New System.Drawing.Size(395, 230)
        Me.Controls.Add(Me.LblProberID)
        Me.Controls.Add(Me.TxtProberID)
        Me.Controls.Add(Me.LblMotorPos)
        Me.Controls.Add(Me.TxtMotorX)
        Me.Controls.Add(Me.TxtMotorY)
        Me.Controls.Add(Me.LblListeners)
        Me.Controls.Add(Me.LstListeners)
        Me.Controls.Add(Me.CmdRefresh)
        Me.Controls.Add(Me.FrmCommand)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmDiagnostics"
        Me.Text = "Prober Diagnostics"
        Me.FrmCommand.ResumeLayout(False)
        Me.FrmCommand.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
