<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProberInterface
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents LblWafID As System.Windows.Forms.Label
    Public WithEvents LblCstStat As System.Windows.Forms.Label
    Public WithEvents LblProbStat As System.Windows.Forms.Label
    Public WithEvents LblProbMsg As System.Windows.Forms.Label
    Public WithEvents FrmProberStatus As System.Windows.Forms.GroupBox
    Public WithEvents CmdUpdateStatus As System.Windows.Forms.Button
    Public WithEvents LblZpos As System.Windows.Forms.Label
    Public WithEvents LblITrayStatus As System.Windows.Forms.Label
    Public WithEvents LblTrayStatus As System.Windows.Forms.Label
    Public WithEvents LblCassetteStatus As System.Windows.Forms.Label
    Public WithEvents LblTotal As System.Windows.Forms.Label
    Public WithEvents LblRemaining As System.Windows.Forms.Label
    Public WithEvents LblFinished As System.Windows.Forms.Label
    Public WithEvents LblLot As System.Windows.Forms.Label
    Public WithEvents LblGross As System.Windows.Forms.Label
    Public WithEvents LblYield As System.Windows.Forms.Label
    Public WithEvents FrmTestStatus As System.Windows.Forms.GroupBox
    Public WithEvents LblChuckTemp As System.Windows.Forms.Label
    Public WithEvents LblFlatDirection As System.Windows.Forms.Label
    Public WithEvents LblWafSize As System.Windows.Forms.Label
    Public WithEvents LblDevicename As System.Windows.Forms.Label
    Public WithEvents FrmDeviceParams As System.Windows.Forms.GroupBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.FrmProberStatus = New System.Windows.Forms.GroupBox()
        Me.LblWafID = New System.Windows.Forms.Label()
        Me.LblCstStat = New System.Windows.Forms.Label()
        Me.LblProbStat = New System.Windows.Forms.Label()
        Me.LblProbMsg = New System.Windows.Forms.Label()
        Me.CmdUpdateStatus = New System.Windows.Forms.Button()
        Me.FrmTestStatus = New System.Windows.Forms.GroupBox()
        Me.LblZpos = New System.Windows.Forms.Label()
        Me.LblITrayStatus = New System.Windows.Forms.Label()
        Me.LblTrayStatus = New System.Windows.Forms.Label()
        Me.LblCassetteStatus = New System.Windows.Forms.Label()
        Me.LblTotal = New System.Windows.Forms.Label()
        Me.LblRemaining = New System.Windows.Forms.Label()
        Me.LblFinished = New System.Windows.Forms.Label()
        Me.LblLot = New System.Windows.Forms.Label()
        Me.LblGross = New System.Windows.Forms.Label()
        Me.LblYield = New System.Windows.Forms.Label()
        Me.FrmDeviceParams = New System.Windows.Forms.GroupBox()
        Me.LblChuckTemp = New System.Windows.Forms.Label()
        Me.LblFlatDirection = New System.Windows.Forms.Label()
        Me.LblWafSize = New System.Windows.Forms.Label()
        Me.LblDevicename = New System.Windows.Forms.Label()
        Me.FrmProberStatus.SuspendLayout()
        Me.FrmTestStatus.SuspendLayout()
        Me.FrmDeviceParams.SuspendLayout()
        Me.SuspendLayout
        '
        'FrmProberStatus
        '
        Me.FrmProberStatus.Controls.Add(Me.LblWafID)
        Me.FrmProberStatus.Controls.Add(Me.LblCstStat)
        Me.FrmProberStatus.Controls.Add(Me.LblProbStat)
        Me.FrmProberStatus.Controls.Add(Me.LblProbMsg)
        Me.FrmProberStatus.Location = New System.Drawing.Point(6, 8)
        Me.FrmProberStatus.Name = "FrmProberStatus"
        Me.FrmProberStatus.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmProberStatus.Size = New System.Drawing.Size(371, 117)
        Me.FrmProberStatus.TabIndex = 0
        Me.FrmProberStatus.TabStop = false
        Me.FrmProberStatus.Text = "Prober State"
        '
        'LblWafID
        '
        Me.LblWafID.Location = New System.Drawing.Point(8, 96)
        Me.LblWafID.Name = "LblWafID"
        Me.LblWafID.Size = New System.Drawing.Size(355, 17)
        Me.LblWafID.TabIndex = 3
        Me.LblWafID.Text = "Current Wafer ID:"
        '
        'LblCstStat
        '
        Me.LblCstStat.Location = New System.Drawing.Point(8, 72)
        Me.LblCstStat.Name = "LblCstStat"
        Me.LblCstStat.Size = New System.Drawing.Size(355, 17)
        Me.LblCstStat.TabIndex = 2
        Me.LblCstStat.Text = "Cassette Status:"
        '
        'LblProbStat
        '
        Me.LblProbStat.Location = New System.Drawing.Point(8, 48)
        Me.LblProbStat.Name = "LblProbStat"
        Me.LblProbStat.Size = New System.Drawing.Size(355, 17)
        Me.LblProbStat.TabIndex = 1
        Me.LblProbStat.Text = "Prober Status:"
        '
        'LblProbMsg
        '
        Me.LblProbMsg.Location = New System.Drawing.Point(8, 24)
        Me.LblProbMsg.Name = "LblProbMsg"
        Me.LblProbMsg.Size = New System.Drawing.Size(355, 17)
        Me.LblProbMsg.TabIndex = 0
        Me.LblProbMsg.Text = "Prober Request:"
        '
        'CmdUpdateStatus
        '
        Me.CmdUpdateStatus.Location = New System.Drawing.Point(6, 440)
        Me.CmdUpdateStatus.Name = "CmdUpdateStatus"
        Me.CmdUpdateStatus.Size = New System.Drawing.Size(117, 41)
        Me.CmdUpdateStatus.TabIndex = 3
        Me.CmdUpdateStatus.Text = "Update Status"
        '
        'FrmTestStatus
        '
        Me.FrmTestStatus.Controls.Add(Me.LblZpos)
        Me.FrmTestStatus.Controls.Add(Me.LblITrayStatus)
        Me.FrmTestStatus.Controls.Add(Me.LblTrayStatus)
        Me.FrmTestStatus.Controls.Add(Me.LblCassetteStatus)
        Me.FrmTestStatus.Controls.Add(Me.LblTotal)
        Me.FrmTestStatus.Controls.Add(Me.LblRemaining)
        Me.FrmTestStatus.Controls.Add(Me.LblFinished)
        Me.FrmTestStatus.Controls.Add(Me.LblLot)
        Me.FrmTestStatus.Controls.Add(Me.LblGross)
        Me.FrmTestStatus.Controls.Add(Me.LblYield)
        Me.FrmTestStatus.Location = New System.Drawing.Point(6, 264)
        Me.FrmTestStatus.Name = "FrmTestStatus"
        Me.FrmTestStatus.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmTestStatus.Size = New System.Drawing.Size(371, 169)
        Me.FrmTestStatus.TabIndex = 2
        Me.FrmTestStatus.TabStop = false
        Me.FrmTestStatus.Text = "Test Status"
        '
        'LblZpos
        '
        Me.LblZpos.Location = New System.Drawing.Point(16, 48)
        Me.LblZpos.Name = "LblZpos"
        Me.LblZpos.Size = New System.Drawing.Size(115, 21)
        Me.LblZpos.TabIndex = 1
        Me.LblZpos.Text = "Z Position:"
        '
        'LblITrayStatus
        '
        Me.LblITrayStatus.Location = New System.Drawing.Point(14, 96)
        Me.LblITrayStatus.Name = "LblITrayStatus"
        Me.LblITrayStatus.Size = New System.Drawing.Size(159, 21)
        Me.LblITrayStatus.TabIndex = 3
        Me.LblITrayStatus.Text = "Inspection Tray Status:"
        '
        'LblTrayStatus
        '
        Me.LblTrayStatus.Location = New System.Drawing.Point(14, 72)
        Me.LblTrayStatus.Name = "LblTrayStatus"
        Me.LblTrayStatus.Size = New System.Drawing.Size(139, 21)
        Me.LblTrayStatus.TabIndex = 2
        Me.LblTrayStatus.Text = "Tray Status:"
        '
        'LblCassetteStatus
        '
        Me.LblCassetteStatus.Location = New System.Drawing.Point(16, 120)
        Me.LblCassetteStatus.Name = "LblCassetteStatus"
        Me.LblCassetteStatus.Size = New System.Drawing.Size(219, 45)
        Me.LblCassetteStatus.TabIndex = 4
        Me.LblCassetteStatus.Text = "Cassette Status:"
        '
        'LblTotal
        '
        Me.LblTotal.Location = New System.Drawing.Point(248, 112)
        Me.LblTotal.Name = "LblTotal"
        Me.LblTotal.Size = New System.Drawing.Size(83, 21)
        Me.LblTotal.TabIndex = 9
        Me.LblTotal.Text = "Total:"
        '
        'LblRemaining
        '
        Me.LblRemaining.Location = New System.Drawing.Point(248, 88)
        Me.LblRemaining.Name = "LblRemaining"
        Me.LblRemaining.Size = New System.Drawing.Size(83, 21)
        Me.LblRemaining.TabIndex = 8
        Me.LblRemaining.Text = "Remaining:"
        '
        'LblFinished
        '
        Me.LblFinished.Location = New System.Drawing.Point(248, 64)
        Me.LblFinished.Name = "LblFinished"
        Me.LblFinished.Size = New System.Drawing.Size(83, 21)
        Me.LblFinished.TabIndex = 7
        Me.LblFinished.Text = "Finished:"
        '
        'LblLot
        '
        Me.LblLot.Location = New System.Drawing.Point(16, 24)
        Me.LblLot.Name = "LblLot"
        Me.LblLot.Size = New System.Drawing.Size(83, 21)
        Me.LblLot.TabIndex = 0
        Me.LblLot.Text = "Lot #:"
        '
        'LblGross
        '
        Me.LblGross.Location = New System.Drawing.Point(248, 40)
        Me.LblGross.Name = "LblGross"
        Me.LblGross.Size = New System.Drawing.Size(83, 21)
        Me.LblGross.TabIndex = 6
        Me.LblGross.Text = "Gross:"
        '
        'LblYield
        '
        Me.LblYield.Location = New System.Drawing.Point(248, 16)
        Me.LblYield.Name = "LblYield"
        Me.LblYield.Size = New System.Drawing.Size(83, 21)
        Me.LblYield.TabIndex = 5
        Me.LblYield.Text = "Yield:"
        '
        'FrmDeviceParams
        '
        Me.FrmDeviceParams.Controls.Add(Me.LblChuckTemp)
        Me.FrmDeviceParams.Controls.Add(Me.LblFlatDirection)
        Me.FrmDeviceParams.Controls.Add(Me.LblWafSize)
        Me.FrmDeviceParams.Controls.Add(Me.LblDevicename)
        Me.FrmDeviceParams.Location = New System.Drawing.Point(8, 136)
        Me.FrmDeviceParams.Name = "FrmDeviceParams"
        Me.FrmDeviceParams.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmDeviceParams.Size = New System.Drawing.Size(371, 119)
        Me.FrmDeviceParams.TabIndex = 1
        Me.FrmDeviceParams.TabStop = false
        Me.FrmDeviceParams.Text = "Device Parameters"
        '
        'LblChuckTemp
        '
        Me.LblChuckTemp.Location = New System.Drawing.Point(12, 80)
        Me.LblChuckTemp.Name = "LblChuckTemp"
        Me.LblChuckTemp.Size = New System.Drawing.Size(107, 21)
        Me.LblChuckTemp.TabIndex = 2
        Me.LblChuckTemp.Text = "Chuck Temp:"
        '
        'LblFlatDirection
        '
        Me.LblFlatDirection.Location = New System.Drawing.Point(216, 24)
        Me.LblFlatDirection.Name = "LblFlatDirection"
        Me.LblFlatDirection.Size = New System.Drawing.Size(107, 25)
        Me.LblFlatDirection.TabIndex = 3
        Me.LblFlatDirection.Text = "Flat Dir:"
        '
        'LblWafSize
        '
        Me.LblWafSize.Location = New System.Drawing.Point(12, 50)
        Me.LblWafSize.Name = "LblWafSize"
        Me.LblWafSize.Size = New System.Drawing.Size(107, 21)
        Me.LblWafSize.TabIndex = 1
        Me.LblWafSize.Text = "Wafer Size"
        '
        'LblDevicename
        '
        Me.LblDevicename.Location = New System.Drawing.Point(12, 24)
        Me.LblDevicename.Name = "LblDevicename"
        Me.LblDevicename.Size = New System.Drawing.Size(155, 17)
        Me.LblDevicename.TabIndex = 0
        Me.LblDevicename.Text = "Device Name:"
        '
        'FrmProberInterface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 487)
        Me.Controls.Add(Me.FrmProberStatus)
        Me.Controls.Add(Me.CmdUpdateStatus)
        Me.Controls.Add(Me.FrmTestStatus)
        Me.Controls.Add(Me.FrmDeviceParams)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = false
        Me.Name = "FrmProberInterface"
        Me.Text = "Prober Interface"
        Me.FrmProberStatus.ResumeLayout(false)
        Me.FrmTestStatus.ResumeLayout(false)
        Me.FrmDeviceParams.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
End Class
