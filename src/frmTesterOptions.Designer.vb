<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTesterOptions
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdMaganetLoopAbort As System.Windows.Forms.Button
	Public WithEvents TxtMagnetResThresholdPct As System.Windows.Forms.TextBox
	Public WithEvents TxtMagnetResDelay As System.Windows.Forms.TextBox
	Public WithEvents _OptMagnetOverheatOptions_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptMagnetOverheatOptions_0 As System.Windows.Forms.RadioButton
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents TxtMagnetResThreshold As System.Windows.Forms.TextBox
	Public WithEvents ChkMagnetOverheat As System.Windows.Forms.CheckBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents CmbStepping As System.Windows.Forms.ComboBox
	Public WithEvents FrmProberStepping As System.Windows.Forms.GroupBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents ChkLightPoleAlert As System.Windows.Forms.CheckBox
    Public WithEvents _chkCH1_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkCH1_0 As System.Windows.Forms.CheckBox
    Public WithEvents FrmQstTesting As System.Windows.Forms.GroupBox
    Public WithEvents _chkAutoLogChange_4 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAutoLogChange_3 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAutoLogChange_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAutoLogChange_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAutoLogChange_0 As System.Windows.Forms.CheckBox
    Public WithEvents fmeAutoLogFileChange As System.Windows.Forms.GroupBox
    Public WithEvents cmdConnect As System.Windows.Forms.Button
    Public WithEvents txtGPIBAddress As System.Windows.Forms.TextBox
    Public WithEvents cmdCloseForm As System.Windows.Forms.Button
    Public WithEvents txtDelaymS As System.Windows.Forms.TextBox
    Public WithEvents txtPreprobeXOffset As System.Windows.Forms.TextBox
    Public WithEvents txtPreprobeYOffset As System.Windows.Forms.TextBox
    Public WithEvents chkPreProbe As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents lblcapPreprobeOffset As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtWaferMapFile As System.Windows.Forms.TextBox
    Public WithEvents txtWaferSetupFile As System.Windows.Forms.TextBox
    Public WithEvents cmdVideoControl As System.Windows.Forms.Button
    Public WithEvents txtVideoDriver As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChkBxTemperaturWarn = New System.Windows.Forms.CheckBox()
        Me.TxtMagnetResThreshold = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.CmdMaganetLoopAbort = New System.Windows.Forms.Button()
        Me.TxtMagnetResThresholdPct = New System.Windows.Forms.TextBox()
        Me.TxtMagnetResDelay = New System.Windows.Forms.TextBox()
        Me._OptMagnetOverheatOptions_1 = New System.Windows.Forms.RadioButton()
        Me._OptMagnetOverheatOptions_0 = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ChkMagnetOverheat = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FrmProberStepping = New System.Windows.Forms.GroupBox()
        Me.CmbStepping = New System.Windows.Forms.ComboBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.ChkLightPoleAlert = New System.Windows.Forms.CheckBox()
        Me._chkCH1_1 = New System.Windows.Forms.CheckBox()
        Me.FrmQstTesting = New System.Windows.Forms.GroupBox()
        Me._chkCH1_0 = New System.Windows.Forms.CheckBox()
        Me.fmeAutoLogFileChange = New System.Windows.Forms.GroupBox()
        Me._chkAutoLogChange_4 = New System.Windows.Forms.CheckBox()
        Me._chkAutoLogChange_3 = New System.Windows.Forms.CheckBox()
        Me._chkAutoLogChange_2 = New System.Windows.Forms.CheckBox()
        Me._chkAutoLogChange_1 = New System.Windows.Forms.CheckBox()
        Me._chkAutoLogChange_0 = New System.Windows.Forms.CheckBox()
        Me.cmdConnect = New System.Windows.Forms.Button()
        Me.txtGPIBAddress = New System.Windows.Forms.TextBox()
        Me.cmdCloseForm = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.TxtProbeTimes = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDelaymS = New System.Windows.Forms.TextBox()
        Me.txtPreprobeXOffset = New System.Windows.Forms.TextBox()
        Me.txtPreprobeYOffset = New System.Windows.Forms.TextBox()
        Me.chkPreProbe = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lblcapPreprobeOffset = New System.Windows.Forms.Label()
        Me.txtWaferMapFile = New System.Windows.Forms.TextBox()
        Me.txtWaferSetupFile = New System.Windows.Forms.TextBox()
        Me.cmdVideoControl = New System.Windows.Forms.Button()
        Me.txtVideoDriver = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.FrmProberStepping.SuspendLayout()
        Me.FrmQstTesting.SuspendLayout()
        Me.fmeAutoLogFileChange.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkBxTemperaturWarn
        '
        Me.ChkBxTemperaturWarn.AutoSize = True
        Me.ChkBxTemperaturWarn.Location = New System.Drawing.Point(16, 267)
        Me.ChkBxTemperaturWarn.Name = "ChkBxTemperaturWarn"
        Me.ChkBxTemperaturWarn.Size = New System.Drawing.Size(258, 17)
        Me.ChkBxTemperaturWarn.TabIndex = 15
        Me.ChkBxTemperaturWarn.Text = "Disable Realign Probecard Temperature Warning"
        Me.ToolTip1.SetToolTip(Me.ChkBxTemperaturWarn, "Disables Warning to Reaalign probecard at temperature")
        '
        'TxtMagnetResThreshold
        '
        Me.TxtMagnetResThreshold.AcceptsReturn = True
        Me.TxtMagnetResThreshold.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMagnetResThreshold.Location = New System.Drawing.Point(156, 24)
        Me.TxtMagnetResThreshold.MaxLength = 0
        Me.TxtMagnetResThreshold.Name = "TxtMagnetResThreshold"
        Me.TxtMagnetResThreshold.Size = New System.Drawing.Size(59, 20)
        Me.TxtMagnetResThreshold.TabIndex = 2
        Me.TxtMagnetResThreshold.Text = "3.7"
        Me.ToolTip1.SetToolTip(Me.TxtMagnetResThreshold, "Threshold To Trigger Overheat Check")
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Frame3)
        Me.Frame2.Controls.Add(Me.TxtMagnetResThreshold)
        Me.Frame2.Controls.Add(Me.ChkMagnetOverheat)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Location = New System.Drawing.Point(10, 300)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.Size = New System.Drawing.Size(479, 151)
        Me.Frame2.TabIndex = 16
        Me.Frame2.TabStop = False
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.CmdMaganetLoopAbort)
        Me.Frame3.Controls.Add(Me.TxtMagnetResThresholdPct)
        Me.Frame3.Controls.Add(Me.TxtMagnetResDelay)
        Me.Frame3.Controls.Add(Me._OptMagnetOverheatOptions_1)
        Me.Frame3.Controls.Add(Me._OptMagnetOverheatOptions_0)
        Me.Frame3.Controls.Add(Me.Label9)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Location = New System.Drawing.Point(6, 50)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Size = New System.Drawing.Size(461, 92)
        Me.Frame3.TabIndex = 3
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "If Threshold Exceeded:"
        '
        'CmdMaganetLoopAbort
        '
        Me.CmdMaganetLoopAbort.AutoSize = True
        Me.CmdMaganetLoopAbort.Location = New System.Drawing.Point(324, 62)
        Me.CmdMaganetLoopAbort.Name = "CmdMaganetLoopAbort"
        Me.CmdMaganetLoopAbort.Size = New System.Drawing.Size(131, 23)
        Me.CmdMaganetLoopAbort.TabIndex = 6
        Me.CmdMaganetLoopAbort.Text = "Abort ReCheck Loop"
        '
        'TxtMagnetResThresholdPct
        '
        Me.TxtMagnetResThresholdPct.AcceptsReturn = True
        Me.TxtMagnetResThresholdPct.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMagnetResThresholdPct.Location = New System.Drawing.Point(364, 40)
        Me.TxtMagnetResThresholdPct.MaxLength = 0
        Me.TxtMagnetResThresholdPct.Name = "TxtMagnetResThresholdPct"
        Me.TxtMagnetResThresholdPct.Size = New System.Drawing.Size(65, 20)
        Me.TxtMagnetResThresholdPct.TabIndex = 5
        Me.TxtMagnetResThresholdPct.Text = "10"
        '
        'TxtMagnetResDelay
        '
        Me.TxtMagnetResDelay.AcceptsReturn = True
        Me.TxtMagnetResDelay.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMagnetResDelay.Location = New System.Drawing.Point(364, 14)
        Me.TxtMagnetResDelay.MaxLength = 0
        Me.TxtMagnetResDelay.Name = "TxtMagnetResDelay"
        Me.TxtMagnetResDelay.Size = New System.Drawing.Size(65, 20)
        Me.TxtMagnetResDelay.TabIndex = 3
        Me.TxtMagnetResDelay.Text = "2"
        '
        '_OptMagnetOverheatOptions_1
        '
        Me._OptMagnetOverheatOptions_1.AutoSize = True
        Me._OptMagnetOverheatOptions_1.Location = New System.Drawing.Point(12, 60)
        Me._OptMagnetOverheatOptions_1.Name = "_OptMagnetOverheatOptions_1"
        Me._OptMagnetOverheatOptions_1.Size = New System.Drawing.Size(273, 17)
        Me._OptMagnetOverheatOptions_1.TabIndex = 1
        Me._OptMagnetOverheatOptions_1.TabStop = True
        Me._OptMagnetOverheatOptions_1.Text = "Delay and Recheck Till Resistance below Threshold"
        '
        '_OptMagnetOverheatOptions_0
        '
        Me._OptMagnetOverheatOptions_0.AutoSize = True
        Me._OptMagnetOverheatOptions_0.Location = New System.Drawing.Point(12, 27)
        Me._OptMagnetOverheatOptions_0.Name = "_OptMagnetOverheatOptions_0"
        Me._OptMagnetOverheatOptions_0.Size = New System.Drawing.Size(66, 17)
        Me._OptMagnetOverheatOptions_0.TabIndex = 0
        Me._OptMagnetOverheatOptions_0.TabStop = True
        Me._OptMagnetOverheatOptions_0.Text = "Exit Test"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(192, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(153, 15)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "% BelowThreshold to Continue :"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(190, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(160, 17)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Delay Time Before Recheck (s):"
        '
        'ChkMagnetOverheat
        '
        Me.ChkMagnetOverheat.AutoSize = True
        Me.ChkMagnetOverheat.Location = New System.Drawing.Point(6, 0)
        Me.ChkMagnetOverheat.Name = "ChkMagnetOverheat"
        Me.ChkMagnetOverheat.Size = New System.Drawing.Size(161, 17)
        Me.ChkMagnetOverheat.TabIndex = 0
        Me.ChkMagnetOverheat.Text = "Check For Magnet Overheat"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(151, 15)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Resistance Threshold (Ohms):"
        '
        'FrmProberStepping
        '
        Me.FrmProberStepping.Controls.Add(Me.CmbStepping)
        Me.FrmProberStepping.Location = New System.Drawing.Point(10, 458)
        Me.FrmProberStepping.Name = "FrmProberStepping"
        Me.FrmProberStepping.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmProberStepping.Size = New System.Drawing.Size(293, 55)
        Me.FrmProberStepping.TabIndex = 17
        Me.FrmProberStepping.TabStop = False
        Me.FrmProberStepping.Text = "Prober Stepping Direction"
        '
        'CmbStepping
        '
        Me.CmbStepping.BackColor = System.Drawing.SystemColors.Window
        Me.CmbStepping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbStepping.Items.AddRange(New Object() {"Default: X=-1,Y=-1", " X=-1,Y=1", " X=1,Y=-1", " X=1,Y=1"})
        Me.CmbStepping.Location = New System.Drawing.Point(14, 20)
        Me.CmbStepping.Name = "CmbStepping"
        Me.CmbStepping.Size = New System.Drawing.Size(153, 21)
        Me.CmbStepping.TabIndex = 0
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Location = New System.Drawing.Point(344, 192)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(136, 17)
        Me.Check1.TabIndex = 13
        Me.Check1.Text = "Use Probe Card Layout"
        Me.Check1.Visible = False
        '
        'ChkLightPoleAlert
        '
        Me.ChkLightPoleAlert.AutoSize = True
        Me.ChkLightPoleAlert.Location = New System.Drawing.Point(16, 244)
        Me.ChkLightPoleAlert.Name = "ChkLightPoleAlert"
        Me.ChkLightPoleAlert.Size = New System.Drawing.Size(249, 17)
        Me.ChkLightPoleAlert.TabIndex = 14
        Me.ChkLightPoleAlert.Text = "Use Prober LightPole To Alert On Tester Issues"
        '
        '_chkCH1_1
        '
        Me._chkCH1_1.AutoSize = True
        Me._chkCH1_1.Location = New System.Drawing.Point(8, 40)
        Me._chkCH1_1.Name = "_chkCH1_1"
        Me._chkCH1_1.Size = New System.Drawing.Size(72, 17)
        Me._chkCH1_1.TabIndex = 1
        Me._chkCH1_1.Text = "Use CH 1"
        '
        'FrmQstTesting
        '
        Me.FrmQstTesting.Controls.Add(Me._chkCH1_0)
        Me.FrmQstTesting.Controls.Add(Me._chkCH1_1)
        Me.FrmQstTesting.Location = New System.Drawing.Point(342, 120)
        Me.FrmQstTesting.Name = "FrmQstTesting"
        Me.FrmQstTesting.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmQstTesting.Size = New System.Drawing.Size(97, 63)
        Me.FrmQstTesting.TabIndex = 12
        Me.FrmQstTesting.TabStop = False
        Me.FrmQstTesting.Text = "Qst Testing"
        '
        '_chkCH1_0
        '
        Me._chkCH1_0.AutoSize = True
        Me._chkCH1_0.Location = New System.Drawing.Point(8, 20)
        Me._chkCH1_0.Name = "_chkCH1_0"
        Me._chkCH1_0.Size = New System.Drawing.Size(72, 17)
        Me._chkCH1_0.TabIndex = 0
        Me._chkCH1_0.Text = "Use CH 0"
        '
        'fmeAutoLogFileChange
        '
        Me.fmeAutoLogFileChange.Controls.Add(Me._chkAutoLogChange_4)
        Me.fmeAutoLogFileChange.Controls.Add(Me._chkAutoLogChange_3)
        Me.fmeAutoLogFileChange.Controls.Add(Me._chkAutoLogChange_2)
        Me.fmeAutoLogFileChange.Controls.Add(Me._chkAutoLogChange_1)
        Me.fmeAutoLogFileChange.Controls.Add(Me._chkAutoLogChange_0)
        Me.fmeAutoLogFileChange.Location = New System.Drawing.Point(168, 120)
        Me.fmeAutoLogFileChange.Name = "fmeAutoLogFileChange"
        Me.fmeAutoLogFileChange.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeAutoLogFileChange.Size = New System.Drawing.Size(165, 103)
        Me.fmeAutoLogFileChange.TabIndex = 11
        Me.fmeAutoLogFileChange.TabStop = False
        Me.fmeAutoLogFileChange.Text = "Auto Log File Change"
        '
        '_chkAutoLogChange_4
        '
        Me._chkAutoLogChange_4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._chkAutoLogChange_4.Location = New System.Drawing.Point(8, 82)
        Me._chkAutoLogChange_4.Name = "_chkAutoLogChange_4"
        Me._chkAutoLogChange_4.Size = New System.Drawing.Size(143, 17)
        Me._chkAutoLogChange_4.TabIndex = 4
        Me._chkAutoLogChange_4.Text = "Every Column"
        '
        '_chkAutoLogChange_3
        '
        Me._chkAutoLogChange_3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._chkAutoLogChange_3.Location = New System.Drawing.Point(8, 66)
        Me._chkAutoLogChange_3.Name = "_chkAutoLogChange_3"
        Me._chkAutoLogChange_3.Size = New System.Drawing.Size(143, 17)
        Me._chkAutoLogChange_3.TabIndex = 3
        Me._chkAutoLogChange_3.Text = "Every Row"
        '
        '_chkAutoLogChange_2
        '
        Me._chkAutoLogChange_2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._chkAutoLogChange_2.Location = New System.Drawing.Point(8, 50)
        Me._chkAutoLogChange_2.Name = "_chkAutoLogChange_2"
        Me._chkAutoLogChange_2.Size = New System.Drawing.Size(143, 17)
        Me._chkAutoLogChange_2.TabIndex = 2
        Me._chkAutoLogChange_2.Text = "Every Block"
        '
        '_chkAutoLogChange_1
        '
        Me._chkAutoLogChange_1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._chkAutoLogChange_1.Location = New System.Drawing.Point(8, 34)
        Me._chkAutoLogChange_1.Name = "_chkAutoLogChange_1"
        Me._chkAutoLogChange_1.Size = New System.Drawing.Size(143, 17)
        Me._chkAutoLogChange_1.TabIndex = 1
        Me._chkAutoLogChange_1.Text = "Every Block Type"
        '
        '_chkAutoLogChange_0
        '
        Me._chkAutoLogChange_0.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._chkAutoLogChange_0.Location = New System.Drawing.Point(8, 18)
        Me._chkAutoLogChange_0.Name = "_chkAutoLogChange_0"
        Me._chkAutoLogChange_0.Size = New System.Drawing.Size(143, 17)
        Me._chkAutoLogChange_0.TabIndex = 0
        Me._chkAutoLogChange_0.Text = "Every Wafer"
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(300, 10)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(145, 23)
        Me.cmdConnect.TabIndex = 4
        Me.cmdConnect.Text = "Connect"
        '
        'txtGPIBAddress
        '
        Me.txtGPIBAddress.AcceptsReturn = True
        Me.txtGPIBAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtGPIBAddress.Location = New System.Drawing.Point(98, 14)
        Me.txtGPIBAddress.MaxLength = 0
        Me.txtGPIBAddress.Name = "txtGPIBAddress"
        Me.txtGPIBAddress.Size = New System.Drawing.Size(185, 20)
        Me.txtGPIBAddress.TabIndex = 1
        Me.txtGPIBAddress.Text = "2"
        '
        'cmdCloseForm
        '
        Me.cmdCloseForm.Location = New System.Drawing.Point(360, 469)
        Me.cmdCloseForm.Name = "cmdCloseForm"
        Me.cmdCloseForm.Size = New System.Drawing.Size(87, 25)
        Me.cmdCloseForm.TabIndex = 18
        Me.cmdCloseForm.Text = "Close"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.TxtProbeTimes)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.txtDelaymS)
        Me.Frame1.Controls.Add(Me.txtPreprobeXOffset)
        Me.Frame1.Controls.Add(Me.txtPreprobeYOffset)
        Me.Frame1.Controls.Add(Me.chkPreProbe)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label25)
        Me.Frame1.Controls.Add(Me.lblcapPreprobeOffset)
        Me.Frame1.Location = New System.Drawing.Point(14, 120)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Size = New System.Drawing.Size(149, 120)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        '
        'TxtProbeTimes
        '
        Me.TxtProbeTimes.Location = New System.Drawing.Point(76, 94)
        Me.TxtProbeTimes.Name = "TxtProbeTimes"
        Me.TxtProbeTimes.Size = New System.Drawing.Size(55, 20)
        Me.TxtProbeTimes.TabIndex = 8
        Me.TxtProbeTimes.Text = "1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "# Of Times"
        '
        'txtDelaymS
        '
        Me.txtDelaymS.AcceptsReturn = True
        Me.txtDelaymS.BackColor = System.Drawing.SystemColors.Window
        Me.txtDelaymS.Location = New System.Drawing.Point(76, 68)
        Me.txtDelaymS.MaxLength = 0
        Me.txtDelaymS.Name = "txtDelaymS"
        Me.txtDelaymS.Size = New System.Drawing.Size(55, 20)
        Me.txtDelaymS.TabIndex = 6
        Me.txtDelaymS.Text = "100"
        '
        'txtPreprobeXOffset
        '
        Me.txtPreprobeXOffset.AcceptsReturn = True
        Me.txtPreprobeXOffset.BackColor = System.Drawing.SystemColors.Window
        Me.txtPreprobeXOffset.Location = New System.Drawing.Point(76, 22)
        Me.txtPreprobeXOffset.MaxLength = 0
        Me.txtPreprobeXOffset.Name = "txtPreprobeXOffset"
        Me.txtPreprobeXOffset.Size = New System.Drawing.Size(55, 20)
        Me.txtPreprobeXOffset.TabIndex = 2
        Me.txtPreprobeXOffset.Text = "0"
        '
        'txtPreprobeYOffset
        '
        Me.txtPreprobeYOffset.AcceptsReturn = True
        Me.txtPreprobeYOffset.BackColor = System.Drawing.SystemColors.Window
        Me.txtPreprobeYOffset.Location = New System.Drawing.Point(76, 45)
        Me.txtPreprobeYOffset.MaxLength = 0
        Me.txtPreprobeYOffset.Name = "txtPreprobeYOffset"
        Me.txtPreprobeYOffset.Size = New System.Drawing.Size(55, 20)
        Me.txtPreprobeYOffset.TabIndex = 4
        Me.txtPreprobeYOffset.Text = "0"
        '
        'chkPreProbe
        '
        Me.chkPreProbe.AutoSize = True
        Me.chkPreProbe.Location = New System.Drawing.Point(4, 0)
        Me.chkPreProbe.Name = "chkPreProbe"
        Me.chkPreProbe.Size = New System.Drawing.Size(70, 17)
        Me.chkPreProbe.TabIndex = 0
        Me.chkPreProbe.Text = "PreProbe"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(20, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 17)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "X Offset"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(20, 71)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(56, 13)
        Me.Label25.TabIndex = 5
        Me.Label25.Text = "delay (mS)"
        '
        'lblcapPreprobeOffset
        '
        Me.lblcapPreprobeOffset.AutoSize = True
        Me.lblcapPreprobeOffset.Location = New System.Drawing.Point(20, 48)
        Me.lblcapPreprobeOffset.Name = "lblcapPreprobeOffset"
        Me.lblcapPreprobeOffset.Size = New System.Drawing.Size(48, 13)
        Me.lblcapPreprobeOffset.TabIndex = 3
        Me.lblcapPreprobeOffset.Text = "Y Offset "
        '
        'txtWaferMapFile
        '
        Me.txtWaferMapFile.AcceptsReturn = True
        Me.txtWaferMapFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtWaferMapFile.Location = New System.Drawing.Point(156, 90)
        Me.txtWaferMapFile.MaxLength = 0
        Me.txtWaferMapFile.Name = "txtWaferMapFile"
        Me.txtWaferMapFile.Size = New System.Drawing.Size(289, 20)
        Me.txtWaferMapFile.TabIndex = 9
        '
        'txtWaferSetupFile
        '
        Me.txtWaferSetupFile.AcceptsReturn = True
        Me.txtWaferSetupFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtWaferSetupFile.Location = New System.Drawing.Point(156, 67)
        Me.txtWaferSetupFile.MaxLength = 0
        Me.txtWaferSetupFile.Name = "txtWaferSetupFile"
        Me.txtWaferSetupFile.Size = New System.Drawing.Size(289, 20)
        Me.txtWaferSetupFile.TabIndex = 7
        '
        'cmdVideoControl
        '
        Me.cmdVideoControl.Location = New System.Drawing.Point(300, 36)
        Me.cmdVideoControl.Name = "cmdVideoControl"
        Me.cmdVideoControl.Size = New System.Drawing.Size(145, 23)
        Me.cmdVideoControl.TabIndex = 5
        Me.cmdVideoControl.Text = "Show Control Window"
        '
        'txtVideoDriver
        '
        Me.txtVideoDriver.AcceptsReturn = True
        Me.txtVideoDriver.BackColor = System.Drawing.SystemColors.Window
        Me.txtVideoDriver.Location = New System.Drawing.Point(98, 38)
        Me.txtVideoDriver.MaxLength = 0
        Me.txtVideoDriver.Name = "txtVideoDriver"
        Me.txtVideoDriver.Size = New System.Drawing.Size(185, 20)
        Me.txtVideoDriver.TabIndex = 3
        Me.txtVideoDriver.Text = "VideoDriver"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 23)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "GPIB Address"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 21)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Video Driver"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 21)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Default Wafer Setup File:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 21)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Default Wafer Map File:"
        '
        'frmTesterOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 522)
        Me.Controls.Add(Me.ChkBxTemperaturWarn)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.FrmProberStepping)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.ChkLightPoleAlert)
        Me.Controls.Add(Me.FrmQstTesting)
        Me.Controls.Add(Me.fmeAutoLogFileChange)
        Me.Controls.Add(Me.cmdConnect)
        Me.Controls.Add(Me.txtGPIBAddress)
        Me.Controls.Add(Me.cmdCloseForm)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.txtWaferMapFile)
        Me.Controls.Add(Me.txtWaferSetupFile)
        Me.Controls.Add(Me.cmdVideoControl)
        Me.Controls.Add(Me.txtVideoDriver)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Location = New System.Drawing.Point(4, 30)
        Me.MaximizeBox = False
        Me.Name = "frmTesterOptions"
        Me.Text = "Tester Options"
        Me.ToolTip1.SetToolTip(Me, "Threshold to ")
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.FrmProberStepping.ResumeLayout(False)
        Me.FrmQstTesting.ResumeLayout(False)
        Me.FrmQstTesting.PerformLayout()
        Me.fmeAutoLogFileChange.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TxtProbeTimes As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents ChkBxTemperaturWarn As System.Windows.Forms.CheckBox
#End Region
End Class
