<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWaferDescription
	Inherits System.Windows.Forms.Form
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
    Public WithEvents cmdSave1 As System.Windows.Forms.Button
    Public WithEvents cmdAddChild2 As System.Windows.Forms.Button
    Public WithEvents txtRefDieYOffs As System.Windows.Forms.TextBox
    Public WithEvents txtRefDieXOffs As System.Windows.Forms.TextBox
    Public WithEvents cmdSetRefDieOffs As System.Windows.Forms.Button
    Public WithEvents cmdRemoveMap As System.Windows.Forms.Button
    Public WithEvents cmbMapNumber As System.Windows.Forms.ComboBox
    Public WithEvents cmdAddMap As System.Windows.Forms.Button
    Public WithEvents cmbProdOrder As System.Windows.Forms.ComboBox
    Public WithEvents txtOperatorDesc As System.Windows.Forms.TextBox
    Public WithEvents txtWaferSize As System.Windows.Forms.TextBox
    Public WithEvents txtWaferSN As System.Windows.Forms.TextBox
    Public WithEvents lblCapMapNumber As System.Windows.Forms.Label
    Public WithEvents lblCapProductionORder As System.Windows.Forms.Label
    Public WithEvents lblCapOperatorDescription As System.Windows.Forms.Label
    Public WithEvents lblCapWaferSize As System.Windows.Forms.Label
    Public WithEvents lblCapWaferSN As System.Windows.Forms.Label
    Public WithEvents fmeCommonSettings As System.Windows.Forms.GroupBox
    Public WithEvents cmdBuildWaferSetup1 As System.Windows.Forms.Button
    Public WithEvents cmdCalculateRefXYPos1 As System.Windows.Forms.Button
    Public WithEvents txtRefYPos As System.Windows.Forms.TextBox
    Public WithEvents txtRefXPos As System.Windows.Forms.TextBox
    Public WithEvents txtRefY As System.Windows.Forms.TextBox
    Public WithEvents txtRefX As System.Windows.Forms.TextBox
    Public WithEvents txtYPitch As System.Windows.Forms.TextBox
    Public WithEvents txtXPitch As System.Windows.Forms.TextBox
    Public WithEvents txtYDies As System.Windows.Forms.TextBox
    Public WithEvents txtXDies As System.Windows.Forms.TextBox
    Public WithEvents cmdColorSelect1 As System.Windows.Forms.Button
    Public WithEvents txtColor As System.Windows.Forms.TextBox
    Public WithEvents txtPrefix As System.Windows.Forms.TextBox
    Public WithEvents txtComment As System.Windows.Forms.TextBox
    Public WithEvents txtBlockName As System.Windows.Forms.TextBox
    Public WithEvents cmdAddBlock2 As System.Windows.Forms.Button
    Public WithEvents tvWFBlocks As System.Windows.Forms.TreeView
    Public WithEvents lblCapRefYPos As System.Windows.Forms.Label
    Public WithEvents lblParent As System.Windows.Forms.Label
    Public WithEvents lblCapParent As System.Windows.Forms.Label
    Public WithEvents lblCapRefXPos As System.Windows.Forms.Label
    Public WithEvents lblCapRefY As System.Windows.Forms.Label
    Public WithEvents lblCapRefX As System.Windows.Forms.Label
    Public WithEvents lblCapYDiePitch As System.Windows.Forms.Label
    Public WithEvents lblXPitch As System.Windows.Forms.Label
    Public WithEvents lblCapYDies As System.Windows.Forms.Label
    Public WithEvents lblCapXDies As System.Windows.Forms.Label
    Public WithEvents lblCapColor As System.Windows.Forms.Label
    Public WithEvents lblCapPrefix As System.Windows.Forms.Label
    Public WithEvents lblCapComment As System.Windows.Forms.Label
    Public WithEvents lblCapWfBlockName As System.Windows.Forms.Label
    Public WithEvents lblCapWaferBlocks As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWaferDescription))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.shpRefBlock1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.shpWafer1 = New Microsoft.VisualBasic.PowerPacks.OvalShape
        Me.cmdSave1 = New System.Windows.Forms.Button
        Me.cmdAddChild2 = New System.Windows.Forms.Button
        Me.fmeCommonSettings = New System.Windows.Forms.GroupBox
        Me.ChkBoxLoadMapFromFile = New System.Windows.Forms.CheckBox
        Me.txtRefDieYOffs = New System.Windows.Forms.TextBox
        Me.txtRefDieXOffs = New System.Windows.Forms.TextBox
        Me.cmdSetRefDieOffs = New System.Windows.Forms.Button
        Me.cmdRemoveMap = New System.Windows.Forms.Button
        Me.cmbMapNumber = New System.Windows.Forms.ComboBox
        Me.cmdAddMap = New System.Windows.Forms.Button
        Me.cmbProdOrder = New System.Windows.Forms.ComboBox
        Me.txtOperatorDesc = New System.Windows.Forms.TextBox
        Me.txtWaferSize = New System.Windows.Forms.TextBox
        Me.txtWaferSN = New System.Windows.Forms.TextBox
        Me.lblCapMapNumber = New System.Windows.Forms.Label
        Me.lblCapProductionORder = New System.Windows.Forms.Label
        Me.lblCapOperatorDescription = New System.Windows.Forms.Label
        Me.lblCapWaferSize = New System.Windows.Forms.Label
        Me.lblCapWaferSN = New System.Windows.Forms.Label
        Me.cmdBuildWaferSetup1 = New System.Windows.Forms.Button
        Me.cmdCalculateRefXYPos1 = New System.Windows.Forms.Button
        Me.txtRefYPos = New System.Windows.Forms.TextBox
        Me.txtRefXPos = New System.Windows.Forms.TextBox
        Me.txtRefY = New System.Windows.Forms.TextBox
        Me.txtRefX = New System.Windows.Forms.TextBox
        Me.txtYPitch = New System.Windows.Forms.TextBox
        Me.txtXPitch = New System.Windows.Forms.TextBox
        Me.txtYDies = New System.Windows.Forms.TextBox
        Me.txtXDies = New System.Windows.Forms.TextBox
        Me.cmdColorSelect1 = New System.Windows.Forms.Button
        Me.txtColor = New System.Windows.Forms.TextBox
        Me.txtPrefix = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.txtBlockName = New System.Windows.Forms.TextBox
        Me.cmdAddBlock2 = New System.Windows.Forms.Button
        Me.tvWFBlocks = New System.Windows.Forms.TreeView
        Me.lblCapRefYPos = New System.Windows.Forms.Label
        Me.lblParent = New System.Windows.Forms.Label
        Me.lblCapParent = New System.Windows.Forms.Label
        Me.lblCapRefXPos = New System.Windows.Forms.Label
        Me.lblCapRefY = New System.Windows.Forms.Label
        Me.lblCapRefX = New System.Windows.Forms.Label
        Me.lblCapYDiePitch = New System.Windows.Forms.Label
        Me.lblXPitch = New System.Windows.Forms.Label
        Me.lblCapYDies = New System.Windows.Forms.Label
        Me.lblCapXDies = New System.Windows.Forms.Label
        Me.lblCapColor = New System.Windows.Forms.Label
        Me.lblCapPrefix = New System.Windows.Forms.Label
        Me.lblCapComment = New System.Windows.Forms.Label
        Me.lblCapWfBlockName = New System.Windows.Forms.Label
        Me.lblCapWaferBlocks = New System.Windows.Forms.Label
        Me.GrpBxLoadFromFile = New System.Windows.Forms.GroupBox
        Me.GrpBxDie = New System.Windows.Forms.GroupBox
        Me.BtnLoadMapFromFile = New System.Windows.Forms.Button
        Me.cmdSave2 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TxtBxRotateXY = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.BtnBuildMap = New System.Windows.Forms.Button
        Me.BtnChangeRefDie = New System.Windows.Forms.Button
        Me.BtnGetDieOffsets = New System.Windows.Forms.Button
        Me.GrpBxDie2 = New System.Windows.Forms.GroupBox
        Me.TxtBxRefDieYoffset = New System.Windows.Forms.TextBox
        Me.TxtBxRefDieXoffset = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtBxRefDieYLoc = New System.Windows.Forms.TextBox
        Me.TxtBxRefDieXLoc = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LstBxDieData = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.shpRefBlock2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.shpWafer2 = New Microsoft.VisualBasic.PowerPacks.OvalShape
        Me.GrpBxWaferMap = New System.Windows.Forms.GroupBox
        Me.cmdAddChild = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdBuildWaferSetup = New System.Windows.Forms.Button
        Me.cmdCalculateRefXYPos = New System.Windows.Forms.Button
        Me.cmdAddBlock = New System.Windows.Forms.Button
        Me.cmdRemoveBlock = New System.Windows.Forms.Button
        Me.cmdColorSelect = New System.Windows.Forms.Button
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.shpRefBlock = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.shpWafer = New Microsoft.VisualBasic.PowerPacks.OvalShape
        Me.fmeCommonSettings.SuspendLayout()
        Me.GrpBxLoadFromFile.SuspendLayout()
        Me.GrpBxDie.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GrpBxDie2.SuspendLayout()
        Me.GrpBxWaferMap.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.shpRefBlock1, Me.shpWafer1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(1124, 517)
        Me.ShapeContainer1.TabIndex = 0
        Me.ShapeContainer1.TabStop = False
        '
        'shpRefBlock1
        '
        Me.shpRefBlock1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.shpRefBlock1.BorderColor = System.Drawing.Color.Red
        Me.shpRefBlock1.FillColor = System.Drawing.Color.Blue
        Me.shpRefBlock1.Location = New System.Drawing.Point(948, 576)
        Me.shpRefBlock1.Name = "shpRefBlock1"
        Me.shpRefBlock1.Size = New System.Drawing.Size(43, 65)
        Me.shpRefBlock1.Visible = False
        '
        'shpWafer1
        '
        Me.shpWafer1.BackColor = System.Drawing.SystemColors.Window
        Me.shpWafer1.BorderColor = System.Drawing.Color.Black
        Me.shpWafer1.FillColor = System.Drawing.Color.Black
        Me.shpWafer1.Location = New System.Drawing.Point(902, 542)
        Me.shpWafer1.Name = "shpWafer1"
        Me.shpWafer1.Size = New System.Drawing.Size(167, 167)
        Me.shpWafer1.Visible = False
        '
        'cmdSave1
        '
        Me.cmdSave1.Image = CType(resources.GetObject("cmdSave1.Image"), System.Drawing.Image)
        Me.cmdSave1.Location = New System.Drawing.Point(501, 542)
        Me.cmdSave1.Name = "cmdSave1"
        Me.cmdSave1.Size = New System.Drawing.Size(39, 37)
        Me.cmdSave1.TabIndex = 47
        Me.cmdSave1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSave1.Visible = False
        '
        'cmdAddChild2
        '
        Me.cmdAddChild2.AutoSize = True
        Me.cmdAddChild2.Location = New System.Drawing.Point(105, 548)
        Me.cmdAddChild2.Name = "cmdAddChild2"
        Me.cmdAddChild2.Size = New System.Drawing.Size(62, 31)
        Me.cmdAddChild2.TabIndex = 40
        Me.cmdAddChild2.Text = "Add Child"
        Me.cmdAddChild2.Visible = False
        '
        'fmeCommonSettings
        '
        Me.fmeCommonSettings.Controls.Add(Me.ChkBoxLoadMapFromFile)
        Me.fmeCommonSettings.Controls.Add(Me.txtRefDieYOffs)
        Me.fmeCommonSettings.Controls.Add(Me.txtRefDieXOffs)
        Me.fmeCommonSettings.Controls.Add(Me.cmdSetRefDieOffs)
        Me.fmeCommonSettings.Controls.Add(Me.cmdRemoveMap)
        Me.fmeCommonSettings.Controls.Add(Me.cmbMapNumber)
        Me.fmeCommonSettings.Controls.Add(Me.cmdAddMap)
        Me.fmeCommonSettings.Controls.Add(Me.cmbProdOrder)
        Me.fmeCommonSettings.Controls.Add(Me.txtOperatorDesc)
        Me.fmeCommonSettings.Controls.Add(Me.txtWaferSize)
        Me.fmeCommonSettings.Controls.Add(Me.txtWaferSN)
        Me.fmeCommonSettings.Controls.Add(Me.lblCapMapNumber)
        Me.fmeCommonSettings.Controls.Add(Me.lblCapProductionORder)
        Me.fmeCommonSettings.Controls.Add(Me.lblCapOperatorDescription)
        Me.fmeCommonSettings.Controls.Add(Me.lblCapWaferSize)
        Me.fmeCommonSettings.Controls.Add(Me.lblCapWaferSN)
        Me.fmeCommonSettings.Location = New System.Drawing.Point(2, 0)
        Me.fmeCommonSettings.Name = "fmeCommonSettings"
        Me.fmeCommonSettings.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeCommonSettings.Size = New System.Drawing.Size(551, 105)
        Me.fmeCommonSettings.TabIndex = 1
        Me.fmeCommonSettings.TabStop = False
        Me.fmeCommonSettings.Text = "Common Settings"
        '
        'ChkBoxLoadMapFromFile
        '
        Me.ChkBoxLoadMapFromFile.AutoSize = True
        Me.ChkBoxLoadMapFromFile.Location = New System.Drawing.Point(390, 86)
        Me.ChkBoxLoadMapFromFile.Name = "ChkBoxLoadMapFromFile"
        Me.ChkBoxLoadMapFromFile.Size = New System.Drawing.Size(119, 17)
        Me.ChkBoxLoadMapFromFile.TabIndex = 15
        Me.ChkBoxLoadMapFromFile.Text = "Load Map From File"
        Me.ChkBoxLoadMapFromFile.UseVisualStyleBackColor = True
        '
        'txtRefDieYOffs
        '
        Me.txtRefDieYOffs.AcceptsReturn = True
        Me.txtRefDieYOffs.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefDieYOffs.Location = New System.Drawing.Point(191, 80)
        Me.txtRefDieYOffs.MaxLength = 0
        Me.txtRefDieYOffs.Name = "txtRefDieYOffs"
        Me.txtRefDieYOffs.Size = New System.Drawing.Size(81, 20)
        Me.txtRefDieYOffs.TabIndex = 8
        Me.txtRefDieYOffs.Text = "0"
        '
        'txtRefDieXOffs
        '
        Me.txtRefDieXOffs.AcceptsReturn = True
        Me.txtRefDieXOffs.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefDieXOffs.Location = New System.Drawing.Point(108, 80)
        Me.txtRefDieXOffs.MaxLength = 0
        Me.txtRefDieXOffs.Name = "txtRefDieXOffs"
        Me.txtRefDieXOffs.Size = New System.Drawing.Size(81, 20)
        Me.txtRefDieXOffs.TabIndex = 7
        Me.txtRefDieXOffs.Text = "0"
        '
        'cmdSetRefDieOffs
        '
        Me.cmdSetRefDieOffs.Location = New System.Drawing.Point(4, 80)
        Me.cmdSetRefDieOffs.Name = "cmdSetRefDieOffs"
        Me.cmdSetRefDieOffs.Size = New System.Drawing.Size(103, 23)
        Me.cmdSetRefDieOffs.TabIndex = 6
        Me.cmdSetRefDieOffs.Text = "Set Ref Die Offs"
        '
        'cmdRemoveMap
        '
        Me.cmdRemoveMap.AutoSize = True
        Me.cmdRemoveMap.Location = New System.Drawing.Point(464, 56)
        Me.cmdRemoveMap.Name = "cmdRemoveMap"
        Me.cmdRemoveMap.Size = New System.Drawing.Size(81, 23)
        Me.cmdRemoveMap.TabIndex = 14
        Me.cmdRemoveMap.Text = "Remove Map"
        '
        'cmbMapNumber
        '
        Me.cmbMapNumber.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMapNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapNumber.Location = New System.Drawing.Point(388, 32)
        Me.cmbMapNumber.Name = "cmbMapNumber"
        Me.cmbMapNumber.Size = New System.Drawing.Size(157, 21)
        Me.cmbMapNumber.TabIndex = 12
        '
        'cmdAddMap
        '
        Me.cmdAddMap.AutoSize = True
        Me.cmdAddMap.Location = New System.Drawing.Point(388, 56)
        Me.cmdAddMap.Name = "cmdAddMap"
        Me.cmdAddMap.Size = New System.Drawing.Size(77, 23)
        Me.cmdAddMap.TabIndex = 13
        Me.cmdAddMap.Text = "Add Map"
        '
        'cmbProdOrder
        '
        Me.cmbProdOrder.BackColor = System.Drawing.SystemColors.Window
        Me.cmbProdOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProdOrder.Items.AddRange(New Object() {"Col->Row", "Row->Col"})
        Me.cmbProdOrder.Location = New System.Drawing.Point(424, 10)
        Me.cmbProdOrder.Name = "cmbProdOrder"
        Me.cmbProdOrder.Size = New System.Drawing.Size(121, 21)
        Me.cmbProdOrder.TabIndex = 10
        '
        'txtOperatorDesc
        '
        Me.txtOperatorDesc.AcceptsReturn = True
        Me.txtOperatorDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtOperatorDesc.Location = New System.Drawing.Point(108, 38)
        Me.txtOperatorDesc.MaxLength = 0
        Me.txtOperatorDesc.Name = "txtOperatorDesc"
        Me.txtOperatorDesc.Size = New System.Drawing.Size(81, 20)
        Me.txtOperatorDesc.TabIndex = 3
        Me.txtOperatorDesc.Text = "?"
        '
        'txtWaferSize
        '
        Me.txtWaferSize.AcceptsReturn = True
        Me.txtWaferSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtWaferSize.Location = New System.Drawing.Point(108, 17)
        Me.txtWaferSize.MaxLength = 0
        Me.txtWaferSize.Name = "txtWaferSize"
        Me.txtWaferSize.Size = New System.Drawing.Size(81, 20)
        Me.txtWaferSize.TabIndex = 1
        Me.txtWaferSize.Text = "100"
        '
        'txtWaferSN
        '
        Me.txtWaferSN.AcceptsReturn = True
        Me.txtWaferSN.BackColor = System.Drawing.SystemColors.Window
        Me.txtWaferSN.Location = New System.Drawing.Point(108, 58)
        Me.txtWaferSN.MaxLength = 0
        Me.txtWaferSN.Name = "txtWaferSN"
        Me.txtWaferSN.Size = New System.Drawing.Size(185, 20)
        Me.txtWaferSN.TabIndex = 5
        '
        'lblCapMapNumber
        '
        Me.lblCapMapNumber.AutoSize = True
        Me.lblCapMapNumber.Location = New System.Drawing.Point(349, 35)
        Me.lblCapMapNumber.Name = "lblCapMapNumber"
        Me.lblCapMapNumber.Size = New System.Drawing.Size(33, 13)
        Me.lblCapMapNumber.TabIndex = 11
        Me.lblCapMapNumber.Text = "Maps"
        '
        'lblCapProductionORder
        '
        Me.lblCapProductionORder.AutoSize = True
        Me.lblCapProductionORder.Location = New System.Drawing.Point(331, 13)
        Me.lblCapProductionORder.Name = "lblCapProductionORder"
        Me.lblCapProductionORder.Size = New System.Drawing.Size(87, 13)
        Me.lblCapProductionORder.TabIndex = 9
        Me.lblCapProductionORder.Text = "Production Order"
        '
        'lblCapOperatorDescription
        '
        Me.lblCapOperatorDescription.AutoSize = True
        Me.lblCapOperatorDescription.Location = New System.Drawing.Point(6, 41)
        Me.lblCapOperatorDescription.Name = "lblCapOperatorDescription"
        Me.lblCapOperatorDescription.Size = New System.Drawing.Size(104, 13)
        Me.lblCapOperatorDescription.TabIndex = 2
        Me.lblCapOperatorDescription.Text = "Operator Description"
        '
        'lblCapWaferSize
        '
        Me.lblCapWaferSize.AutoSize = True
        Me.lblCapWaferSize.Location = New System.Drawing.Point(6, 18)
        Me.lblCapWaferSize.Name = "lblCapWaferSize"
        Me.lblCapWaferSize.Size = New System.Drawing.Size(59, 13)
        Me.lblCapWaferSize.TabIndex = 0
        Me.lblCapWaferSize.Text = "Wafer Size"
        '
        'lblCapWaferSN
        '
        Me.lblCapWaferSN.AutoSize = True
        Me.lblCapWaferSN.Location = New System.Drawing.Point(6, 62)
        Me.lblCapWaferSN.Name = "lblCapWaferSN"
        Me.lblCapWaferSN.Size = New System.Drawing.Size(76, 13)
        Me.lblCapWaferSN.TabIndex = 4
        Me.lblCapWaferSN.Text = "Wafer SN App"
        '
        'cmdBuildWaferSetup1
        '
        Me.cmdBuildWaferSetup1.Location = New System.Drawing.Point(354, 542)
        Me.cmdBuildWaferSetup1.Name = "cmdBuildWaferSetup1"
        Me.cmdBuildWaferSetup1.Size = New System.Drawing.Size(135, 37)
        Me.cmdBuildWaferSetup1.TabIndex = 32
        Me.cmdBuildWaferSetup1.Text = "Build Wafer Map"
        Me.cmdBuildWaferSetup1.Visible = False
        '
        'cmdCalculateRefXYPos1
        '
        Me.cmdCalculateRefXYPos1.Location = New System.Drawing.Point(173, 548)
        Me.cmdCalculateRefXYPos1.Name = "cmdCalculateRefXYPos1"
        Me.cmdCalculateRefXYPos1.Size = New System.Drawing.Size(175, 31)
        Me.cmdCalculateRefXYPos1.TabIndex = 31
        Me.cmdCalculateRefXYPos1.Text = "Calculate Ref X and Y Pos"
        Me.cmdCalculateRefXYPos1.Visible = False
        '
        'txtRefYPos
        '
        Me.txtRefYPos.AcceptsReturn = True
        Me.txtRefYPos.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefYPos.Location = New System.Drawing.Point(286, 280)
        Me.txtRefYPos.MaxLength = 0
        Me.txtRefYPos.Name = "txtRefYPos"
        Me.txtRefYPos.Size = New System.Drawing.Size(85, 20)
        Me.txtRefYPos.TabIndex = 32
        Me.txtRefYPos.Text = "Text1"
        '
        'txtRefXPos
        '
        Me.txtRefXPos.AcceptsReturn = True
        Me.txtRefXPos.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefXPos.Location = New System.Drawing.Point(286, 259)
        Me.txtRefXPos.MaxLength = 0
        Me.txtRefXPos.Name = "txtRefXPos"
        Me.txtRefXPos.Size = New System.Drawing.Size(85, 20)
        Me.txtRefXPos.TabIndex = 30
        Me.txtRefXPos.Text = "Text1"
        '
        'txtRefY
        '
        Me.txtRefY.AcceptsReturn = True
        Me.txtRefY.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefY.Location = New System.Drawing.Point(286, 238)
        Me.txtRefY.MaxLength = 0
        Me.txtRefY.Name = "txtRefY"
        Me.txtRefY.Size = New System.Drawing.Size(85, 20)
        Me.txtRefY.TabIndex = 28
        Me.txtRefY.Text = "Text1"
        '
        'txtRefX
        '
        Me.txtRefX.AcceptsReturn = True
        Me.txtRefX.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefX.Location = New System.Drawing.Point(286, 217)
        Me.txtRefX.MaxLength = 0
        Me.txtRefX.Name = "txtRefX"
        Me.txtRefX.Size = New System.Drawing.Size(85, 20)
        Me.txtRefX.TabIndex = 26
        Me.txtRefX.Text = "Text1"
        '
        'txtYPitch
        '
        Me.txtYPitch.AcceptsReturn = True
        Me.txtYPitch.BackColor = System.Drawing.SystemColors.Window
        Me.txtYPitch.Location = New System.Drawing.Point(286, 196)
        Me.txtYPitch.MaxLength = 0
        Me.txtYPitch.Name = "txtYPitch"
        Me.txtYPitch.Size = New System.Drawing.Size(85, 20)
        Me.txtYPitch.TabIndex = 24
        Me.txtYPitch.Text = "Text1"
        '
        'txtXPitch
        '
        Me.txtXPitch.AcceptsReturn = True
        Me.txtXPitch.BackColor = System.Drawing.SystemColors.Window
        Me.txtXPitch.Location = New System.Drawing.Point(286, 175)
        Me.txtXPitch.MaxLength = 0
        Me.txtXPitch.Name = "txtXPitch"
        Me.txtXPitch.Size = New System.Drawing.Size(85, 20)
        Me.txtXPitch.TabIndex = 22
        Me.txtXPitch.Text = "Text1"
        '
        'txtYDies
        '
        Me.txtYDies.AcceptsReturn = True
        Me.txtYDies.BackColor = System.Drawing.SystemColors.Window
        Me.txtYDies.Location = New System.Drawing.Point(286, 154)
        Me.txtYDies.MaxLength = 0
        Me.txtYDies.Name = "txtYDies"
        Me.txtYDies.Size = New System.Drawing.Size(85, 20)
        Me.txtYDies.TabIndex = 20
        Me.txtYDies.Text = "Text1"
        '
        'txtXDies
        '
        Me.txtXDies.AcceptsReturn = True
        Me.txtXDies.BackColor = System.Drawing.SystemColors.Window
        Me.txtXDies.Location = New System.Drawing.Point(286, 133)
        Me.txtXDies.MaxLength = 0
        Me.txtXDies.Name = "txtXDies"
        Me.txtXDies.Size = New System.Drawing.Size(85, 20)
        Me.txtXDies.TabIndex = 18
        Me.txtXDies.Text = "Text1"
        '
        'cmdColorSelect1
        '
        Me.cmdColorSelect1.AutoSize = True
        Me.cmdColorSelect1.Enabled = False
        Me.cmdColorSelect1.Location = New System.Drawing.Point(458, 594)
        Me.cmdColorSelect1.Name = "cmdColorSelect1"
        Me.cmdColorSelect1.Size = New System.Drawing.Size(135, 23)
        Me.cmdColorSelect1.TabIndex = 12
        Me.cmdColorSelect1.Text = "Select"
        Me.cmdColorSelect1.Visible = False
        '
        'txtColor
        '
        Me.txtColor.AcceptsReturn = True
        Me.txtColor.BackColor = System.Drawing.SystemColors.Window
        Me.txtColor.Location = New System.Drawing.Point(286, 99)
        Me.txtColor.MaxLength = 0
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(85, 20)
        Me.txtColor.TabIndex = 15
        Me.txtColor.Text = "Text1"
        '
        'txtPrefix
        '
        Me.txtPrefix.AcceptsReturn = True
        Me.txtPrefix.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrefix.Location = New System.Drawing.Point(286, 78)
        Me.txtPrefix.MaxLength = 0
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(263, 20)
        Me.txtPrefix.TabIndex = 13
        Me.txtPrefix.Text = "Text1"
        '
        'txtComment
        '
        Me.txtComment.AcceptsReturn = True
        Me.txtComment.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment.Location = New System.Drawing.Point(286, 57)
        Me.txtComment.MaxLength = 0
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(263, 20)
        Me.txtComment.TabIndex = 11
        Me.txtComment.Text = "Text1"
        '
        'txtBlockName
        '
        Me.txtBlockName.AcceptsReturn = True
        Me.txtBlockName.BackColor = System.Drawing.SystemColors.Window
        Me.txtBlockName.Location = New System.Drawing.Point(286, 14)
        Me.txtBlockName.MaxLength = 0
        Me.txtBlockName.Name = "txtBlockName"
        Me.txtBlockName.Size = New System.Drawing.Size(85, 20)
        Me.txtBlockName.TabIndex = 7
        Me.txtBlockName.Text = "Text1"
        '
        'cmdAddBlock2
        '
        Me.cmdAddBlock2.AutoSize = True
        Me.cmdAddBlock2.Location = New System.Drawing.Point(42, 548)
        Me.cmdAddBlock2.Name = "cmdAddBlock2"
        Me.cmdAddBlock2.Size = New System.Drawing.Size(57, 31)
        Me.cmdAddBlock2.TabIndex = 2
        Me.cmdAddBlock2.Text = "Add"
        Me.cmdAddBlock2.Visible = False
        '
        'tvWFBlocks
        '
        Me.tvWFBlocks.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvWFBlocks.HideSelection = False
        Me.tvWFBlocks.LabelEdit = True
        Me.tvWFBlocks.Location = New System.Drawing.Point(9, 37)
        Me.tvWFBlocks.Name = "tvWFBlocks"
        Me.tvWFBlocks.Size = New System.Drawing.Size(171, 283)
        Me.tvWFBlocks.TabIndex = 2
        '
        'lblCapRefYPos
        '
        Me.lblCapRefYPos.AutoSize = True
        Me.lblCapRefYPos.Location = New System.Drawing.Point(190, 287)
        Me.lblCapRefYPos.Name = "lblCapRefYPos"
        Me.lblCapRefYPos.Size = New System.Drawing.Size(70, 13)
        Me.lblCapRefYPos.TabIndex = 31
        Me.lblCapRefYPos.Text = "Ref Row Pos"
        '
        'lblParent
        '
        Me.lblParent.BackColor = System.Drawing.SystemColors.Window
        Me.lblParent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblParent.Location = New System.Drawing.Point(286, 36)
        Me.lblParent.Name = "lblParent"
        Me.lblParent.Size = New System.Drawing.Size(87, 19)
        Me.lblParent.TabIndex = 9
        Me.lblParent.Text = "-"
        '
        'lblCapParent
        '
        Me.lblCapParent.AutoSize = True
        Me.lblCapParent.Location = New System.Drawing.Point(190, 42)
        Me.lblCapParent.Name = "lblCapParent"
        Me.lblCapParent.Size = New System.Drawing.Size(38, 13)
        Me.lblCapParent.TabIndex = 8
        Me.lblCapParent.Text = "Parent"
        '
        'lblCapRefXPos
        '
        Me.lblCapRefXPos.AutoSize = True
        Me.lblCapRefXPos.Location = New System.Drawing.Point(190, 266)
        Me.lblCapRefXPos.Name = "lblCapRefXPos"
        Me.lblCapRefXPos.Size = New System.Drawing.Size(63, 13)
        Me.lblCapRefXPos.TabIndex = 29
        Me.lblCapRefXPos.Text = "Ref Col Pos"
        '
        'lblCapRefY
        '
        Me.lblCapRefY.AutoSize = True
        Me.lblCapRefY.Location = New System.Drawing.Point(190, 245)
        Me.lblCapRefY.Name = "lblCapRefY"
        Me.lblCapRefY.Size = New System.Drawing.Size(78, 13)
        Me.lblCapRefY.TabIndex = 27
        Me.lblCapRefY.Text = "Ref Row Die #"
        '
        'lblCapRefX
        '
        Me.lblCapRefX.AutoSize = True
        Me.lblCapRefX.Location = New System.Drawing.Point(190, 224)
        Me.lblCapRefX.Name = "lblCapRefX"
        Me.lblCapRefX.Size = New System.Drawing.Size(71, 13)
        Me.lblCapRefX.TabIndex = 25
        Me.lblCapRefX.Text = "Ref Col Die #"
        '
        'lblCapYDiePitch
        '
        Me.lblCapYDiePitch.AutoSize = True
        Me.lblCapYDiePitch.Location = New System.Drawing.Point(190, 203)
        Me.lblCapYDiePitch.Name = "lblCapYDiePitch"
        Me.lblCapYDiePitch.Size = New System.Drawing.Size(56, 13)
        Me.lblCapYDiePitch.TabIndex = 23
        Me.lblCapYDiePitch.Text = "Row Pitch"
        '
        'lblXPitch
        '
        Me.lblXPitch.AutoSize = True
        Me.lblXPitch.Location = New System.Drawing.Point(190, 182)
        Me.lblXPitch.Name = "lblXPitch"
        Me.lblXPitch.Size = New System.Drawing.Size(69, 13)
        Me.lblXPitch.TabIndex = 21
        Me.lblXPitch.Text = "Column Pitch"
        '
        'lblCapYDies
        '
        Me.lblCapYDies.AutoSize = True
        Me.lblCapYDies.Location = New System.Drawing.Point(190, 161)
        Me.lblCapYDies.Name = "lblCapYDies"
        Me.lblCapYDies.Size = New System.Drawing.Size(34, 13)
        Me.lblCapYDies.TabIndex = 19
        Me.lblCapYDies.Text = "Rows"
        '
        'lblCapXDies
        '
        Me.lblCapXDies.AutoSize = True
        Me.lblCapXDies.Location = New System.Drawing.Point(190, 140)
        Me.lblCapXDies.Name = "lblCapXDies"
        Me.lblCapXDies.Size = New System.Drawing.Size(47, 13)
        Me.lblCapXDies.TabIndex = 17
        Me.lblCapXDies.Text = "Columns"
        '
        'lblCapColor
        '
        Me.lblCapColor.AutoSize = True
        Me.lblCapColor.Location = New System.Drawing.Point(190, 105)
        Me.lblCapColor.Name = "lblCapColor"
        Me.lblCapColor.Size = New System.Drawing.Size(31, 13)
        Me.lblCapColor.TabIndex = 14
        Me.lblCapColor.Text = "Color"
        '
        'lblCapPrefix
        '
        Me.lblCapPrefix.AutoSize = True
        Me.lblCapPrefix.Location = New System.Drawing.Point(190, 84)
        Me.lblCapPrefix.Name = "lblCapPrefix"
        Me.lblCapPrefix.Size = New System.Drawing.Size(90, 13)
        Me.lblCapPrefix.TabIndex = 12
        Me.lblCapPrefix.Text = "Enumerator Prefix"
        '
        'lblCapComment
        '
        Me.lblCapComment.AutoSize = True
        Me.lblCapComment.Location = New System.Drawing.Point(190, 63)
        Me.lblCapComment.Name = "lblCapComment"
        Me.lblCapComment.Size = New System.Drawing.Size(51, 13)
        Me.lblCapComment.TabIndex = 10
        Me.lblCapComment.Text = "Comment"
        '
        'lblCapWfBlockName
        '
        Me.lblCapWfBlockName.AutoSize = True
        Me.lblCapWfBlockName.Location = New System.Drawing.Point(190, 21)
        Me.lblCapWfBlockName.Name = "lblCapWfBlockName"
        Me.lblCapWfBlockName.Size = New System.Drawing.Size(65, 13)
        Me.lblCapWfBlockName.TabIndex = 6
        Me.lblCapWfBlockName.Text = "Block Name"
        '
        'lblCapWaferBlocks
        '
        Me.lblCapWaferBlocks.AutoSize = True
        Me.lblCapWaferBlocks.Location = New System.Drawing.Point(6, 21)
        Me.lblCapWaferBlocks.Name = "lblCapWaferBlocks"
        Me.lblCapWaferBlocks.Size = New System.Drawing.Size(71, 13)
        Me.lblCapWaferBlocks.TabIndex = 1
        Me.lblCapWaferBlocks.Text = "Wafer Blocks"
        '
        'GrpBxLoadFromFile
        '
        Me.GrpBxLoadFromFile.Controls.Add(Me.GrpBxDie)
        Me.GrpBxLoadFromFile.Location = New System.Drawing.Point(563, 109)
        Me.GrpBxLoadFromFile.Name = "GrpBxLoadFromFile"
        Me.GrpBxLoadFromFile.Size = New System.Drawing.Size(551, 367)
        Me.GrpBxLoadFromFile.TabIndex = 3
        Me.GrpBxLoadFromFile.TabStop = False
        Me.GrpBxLoadFromFile.Text = "Load From File"
        '
        'GrpBxDie
        '
        Me.GrpBxDie.BackColor = System.Drawing.SystemColors.Control
        Me.GrpBxDie.Controls.Add(Me.BtnLoadMapFromFile)
        Me.GrpBxDie.Controls.Add(Me.cmdSave2)
        Me.GrpBxDie.Controls.Add(Me.GroupBox3)
        Me.GrpBxDie.Controls.Add(Me.BtnBuildMap)
        Me.GrpBxDie.Controls.Add(Me.BtnChangeRefDie)
        Me.GrpBxDie.Controls.Add(Me.BtnGetDieOffsets)
        Me.GrpBxDie.Controls.Add(Me.GrpBxDie2)
        Me.GrpBxDie.Controls.Add(Me.LstBxDieData)
        Me.GrpBxDie.Controls.Add(Me.Label2)
        Me.GrpBxDie.Controls.Add(Me.ShapeContainer3)
        Me.GrpBxDie.Location = New System.Drawing.Point(6, 19)
        Me.GrpBxDie.Name = "GrpBxDie"
        Me.GrpBxDie.Size = New System.Drawing.Size(545, 346)
        Me.GrpBxDie.TabIndex = 0
        Me.GrpBxDie.TabStop = False
        Me.GrpBxDie.Text = "Die Settings"
        '
        'BtnLoadMapFromFile
        '
        Me.BtnLoadMapFromFile.Location = New System.Drawing.Point(238, 307)
        Me.BtnLoadMapFromFile.Name = "BtnLoadMapFromFile"
        Me.BtnLoadMapFromFile.Size = New System.Drawing.Size(111, 31)
        Me.BtnLoadMapFromFile.TabIndex = 7
        Me.BtnLoadMapFromFile.Text = "Load Map From File"
        Me.BtnLoadMapFromFile.UseVisualStyleBackColor = True
        '
        'cmdSave2
        '
        Me.cmdSave2.Image = CType(resources.GetObject("cmdSave2.Image"), System.Drawing.Image)
        Me.cmdSave2.Location = New System.Drawing.Point(500, 305)
        Me.cmdSave2.Name = "cmdSave2"
        Me.cmdSave2.Size = New System.Drawing.Size(39, 37)
        Me.cmdSave2.TabIndex = 9
        Me.cmdSave2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.TxtBxRotateXY)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(276, 38)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(265, 73)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Setup Parameters"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(215, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Degrees"
        '
        'TxtBxRotateXY
        '
        Me.TxtBxRotateXY.Location = New System.Drawing.Point(157, 20)
        Me.TxtBxRotateXY.Name = "TxtBxRotateXY"
        Me.TxtBxRotateXY.Size = New System.Drawing.Size(52, 20)
        Me.TxtBxRotateXY.TabIndex = 1
        Me.TxtBxRotateXY.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Rotate File XY Coordinates by :"
        '
        'BtnBuildMap
        '
        Me.BtnBuildMap.Location = New System.Drawing.Point(393, 305)
        Me.BtnBuildMap.Name = "BtnBuildMap"
        Me.BtnBuildMap.Size = New System.Drawing.Size(106, 37)
        Me.BtnBuildMap.TabIndex = 8
        Me.BtnBuildMap.Text = "Build Wafer Map"
        Me.BtnBuildMap.UseVisualStyleBackColor = True
        '
        'BtnChangeRefDie
        '
        Me.BtnChangeRefDie.Location = New System.Drawing.Point(6, 307)
        Me.BtnChangeRefDie.Name = "BtnChangeRefDie"
        Me.BtnChangeRefDie.Size = New System.Drawing.Size(91, 31)
        Me.BtnChangeRefDie.TabIndex = 5
        Me.BtnChangeRefDie.Text = "Set As Ref Die"
        Me.BtnChangeRefDie.UseVisualStyleBackColor = True
        '
        'BtnGetDieOffsets
        '
        Me.BtnGetDieOffsets.Location = New System.Drawing.Point(98, 307)
        Me.BtnGetDieOffsets.Name = "BtnGetDieOffsets"
        Me.BtnGetDieOffsets.Size = New System.Drawing.Size(139, 31)
        Me.BtnGetDieOffsets.TabIndex = 6
        Me.BtnGetDieOffsets.Text = "Get Ref Die Wafer Offset"
        Me.BtnGetDieOffsets.UseVisualStyleBackColor = True
        '
        'GrpBxDie2
        '
        Me.GrpBxDie2.Controls.Add(Me.TxtBxRefDieYoffset)
        Me.GrpBxDie2.Controls.Add(Me.TxtBxRefDieXoffset)
        Me.GrpBxDie2.Controls.Add(Me.Label6)
        Me.GrpBxDie2.Controls.Add(Me.Label5)
        Me.GrpBxDie2.Controls.Add(Me.TxtBxRefDieYLoc)
        Me.GrpBxDie2.Controls.Add(Me.TxtBxRefDieXLoc)
        Me.GrpBxDie2.Controls.Add(Me.Label4)
        Me.GrpBxDie2.Controls.Add(Me.Label3)
        Me.GrpBxDie2.Location = New System.Drawing.Point(6, 43)
        Me.GrpBxDie2.Name = "GrpBxDie2"
        Me.GrpBxDie2.Size = New System.Drawing.Size(264, 68)
        Me.GrpBxDie2.TabIndex = 2
        Me.GrpBxDie2.TabStop = False
        Me.GrpBxDie2.Text = "Reference Die"
        '
        'TxtBxRefDieYoffset
        '
        Me.TxtBxRefDieYoffset.Location = New System.Drawing.Point(187, 40)
        Me.TxtBxRefDieYoffset.Name = "TxtBxRefDieYoffset"
        Me.TxtBxRefDieYoffset.Size = New System.Drawing.Size(70, 20)
        Me.TxtBxRefDieYoffset.TabIndex = 7
        '
        'TxtBxRefDieXoffset
        '
        Me.TxtBxRefDieXoffset.Location = New System.Drawing.Point(187, 14)
        Me.TxtBxRefDieXoffset.Name = "TxtBxRefDieXoffset"
        Me.TxtBxRefDieXoffset.Size = New System.Drawing.Size(70, 20)
        Me.TxtBxRefDieXoffset.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(130, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Y-Offset :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(130, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "X-Offset :"
        '
        'TxtBxRefDieYLoc
        '
        Me.TxtBxRefDieYLoc.Enabled = False
        Me.TxtBxRefDieYLoc.Location = New System.Drawing.Point(50, 40)
        Me.TxtBxRefDieYLoc.Name = "TxtBxRefDieYLoc"
        Me.TxtBxRefDieYLoc.Size = New System.Drawing.Size(70, 20)
        Me.TxtBxRefDieYLoc.TabIndex = 3
        '
        'TxtBxRefDieXLoc
        '
        Me.TxtBxRefDieXLoc.Enabled = False
        Me.TxtBxRefDieXLoc.Location = New System.Drawing.Point(50, 17)
        Me.TxtBxRefDieXLoc.Name = "TxtBxRefDieXLoc"
        Me.TxtBxRefDieXLoc.Size = New System.Drawing.Size(70, 20)
        Me.TxtBxRefDieXLoc.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Y-Loc :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "X-Loc :"
        '
        'LstBxDieData
        '
        Me.LstBxDieData.FormattingEnabled = True
        Me.LstBxDieData.Location = New System.Drawing.Point(6, 117)
        Me.LstBxDieData.Name = "LstBxDieData"
        Me.LstBxDieData.Size = New System.Drawing.Size(228, 186)
        Me.LstBxDieData.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(796, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.shpRefBlock2, Me.shpWafer2})
        Me.ShapeContainer3.Size = New System.Drawing.Size(539, 327)
        Me.ShapeContainer3.TabIndex = 50
        Me.ShapeContainer3.TabStop = False
        '
        'shpRefBlock2
        '
        Me.shpRefBlock2.BackColor = System.Drawing.Color.Navy
        Me.shpRefBlock2.BorderColor = System.Drawing.Color.Red
        Me.shpRefBlock2.FillColor = System.Drawing.Color.Blue
        Me.shpRefBlock2.Location = New System.Drawing.Point(432, 182)
        Me.shpRefBlock2.Name = "shpRefBlock2"
        Me.shpRefBlock2.Size = New System.Drawing.Size(28, 17)
        '
        'shpWafer2
        '
        Me.shpWafer2.BackColor = System.Drawing.SystemColors.Window
        Me.shpWafer2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.shpWafer2.FillColor = System.Drawing.Color.Black
        Me.shpWafer2.Location = New System.Drawing.Point(363, 112)
        Me.shpWafer2.Name = "shpWafer2"
        Me.shpWafer2.Size = New System.Drawing.Size(167, 167)
        '
        'GrpBxWaferMap
        '
        Me.GrpBxWaferMap.Controls.Add(Me.cmdAddChild)
        Me.GrpBxWaferMap.Controls.Add(Me.cmdSave)
        Me.GrpBxWaferMap.Controls.Add(Me.cmdBuildWaferSetup)
        Me.GrpBxWaferMap.Controls.Add(Me.cmdCalculateRefXYPos)
        Me.GrpBxWaferMap.Controls.Add(Me.cmdAddBlock)
        Me.GrpBxWaferMap.Controls.Add(Me.cmdRemoveBlock)
        Me.GrpBxWaferMap.Controls.Add(Me.txtRefYPos)
        Me.GrpBxWaferMap.Controls.Add(Me.txtRefXPos)
        Me.GrpBxWaferMap.Controls.Add(Me.txtRefY)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapRefYPos)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapRefXPos)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapRefY)
        Me.GrpBxWaferMap.Controls.Add(Me.cmdColorSelect)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapWaferBlocks)
        Me.GrpBxWaferMap.Controls.Add(Me.tvWFBlocks)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapWfBlockName)
        Me.GrpBxWaferMap.Controls.Add(Me.txtBlockName)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapParent)
        Me.GrpBxWaferMap.Controls.Add(Me.lblParent)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapComment)
        Me.GrpBxWaferMap.Controls.Add(Me.txtComment)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapPrefix)
        Me.GrpBxWaferMap.Controls.Add(Me.txtPrefix)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapColor)
        Me.GrpBxWaferMap.Controls.Add(Me.txtRefX)
        Me.GrpBxWaferMap.Controls.Add(Me.txtColor)
        Me.GrpBxWaferMap.Controls.Add(Me.txtYPitch)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapXDies)
        Me.GrpBxWaferMap.Controls.Add(Me.txtXPitch)
        Me.GrpBxWaferMap.Controls.Add(Me.txtXDies)
        Me.GrpBxWaferMap.Controls.Add(Me.txtYDies)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapYDies)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapRefX)
        Me.GrpBxWaferMap.Controls.Add(Me.lblXPitch)
        Me.GrpBxWaferMap.Controls.Add(Me.lblCapYDiePitch)
        Me.GrpBxWaferMap.Controls.Add(Me.ShapeContainer2)
        Me.GrpBxWaferMap.Location = New System.Drawing.Point(6, 109)
        Me.GrpBxWaferMap.Name = "GrpBxWaferMap"
        Me.GrpBxWaferMap.Size = New System.Drawing.Size(551, 367)
        Me.GrpBxWaferMap.TabIndex = 2
        Me.GrpBxWaferMap.TabStop = False
        Me.GrpBxWaferMap.Text = "Wafer Map Setup"
        '
        'cmdAddChild
        '
        Me.cmdAddChild.Location = New System.Drawing.Point(124, 326)
        Me.cmdAddChild.Name = "cmdAddChild"
        Me.cmdAddChild.Size = New System.Drawing.Size(62, 31)
        Me.cmdAddChild.TabIndex = 5
        Me.cmdAddChild.Text = "Add Child"
        Me.cmdAddChild.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.Location = New System.Drawing.Point(506, 326)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(39, 37)
        Me.cmdSave.TabIndex = 35
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmdBuildWaferSetup
        '
        Me.cmdBuildWaferSetup.Location = New System.Drawing.Point(369, 326)
        Me.cmdBuildWaferSetup.Name = "cmdBuildWaferSetup"
        Me.cmdBuildWaferSetup.Size = New System.Drawing.Size(135, 37)
        Me.cmdBuildWaferSetup.TabIndex = 34
        Me.cmdBuildWaferSetup.Text = "Build Wafer Map"
        Me.cmdBuildWaferSetup.UseVisualStyleBackColor = True
        '
        'cmdCalculateRefXYPos
        '
        Me.cmdCalculateRefXYPos.Location = New System.Drawing.Point(188, 326)
        Me.cmdCalculateRefXYPos.Name = "cmdCalculateRefXYPos"
        Me.cmdCalculateRefXYPos.Size = New System.Drawing.Size(175, 31)
        Me.cmdCalculateRefXYPos.TabIndex = 33
        Me.cmdCalculateRefXYPos.Text = "Calculate Ref X and Y Pos"
        Me.cmdCalculateRefXYPos.UseVisualStyleBackColor = True
        '
        'cmdAddBlock
        '
        Me.cmdAddBlock.Location = New System.Drawing.Point(65, 326)
        Me.cmdAddBlock.Name = "cmdAddBlock"
        Me.cmdAddBlock.Size = New System.Drawing.Size(57, 31)
        Me.cmdAddBlock.TabIndex = 4
        Me.cmdAddBlock.Text = "Add"
        Me.cmdAddBlock.UseVisualStyleBackColor = True
        '
        'cmdRemoveBlock
        '
        Me.cmdRemoveBlock.AutoSize = True
        Me.cmdRemoveBlock.Location = New System.Drawing.Point(6, 326)
        Me.cmdRemoveBlock.Name = "cmdRemoveBlock"
        Me.cmdRemoveBlock.Size = New System.Drawing.Size(57, 31)
        Me.cmdRemoveBlock.TabIndex = 3
        Me.cmdRemoveBlock.Text = "Remove"
        Me.cmdRemoveBlock.UseVisualStyleBackColor = True
        '
        'cmdColorSelect
        '
        Me.cmdColorSelect.Location = New System.Drawing.Point(377, 99)
        Me.cmdColorSelect.Name = "cmdColorSelect"
        Me.cmdColorSelect.Size = New System.Drawing.Size(135, 23)
        Me.cmdColorSelect.TabIndex = 16
        Me.cmdColorSelect.Text = "Select"
        Me.cmdColorSelect.UseVisualStyleBackColor = True
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.shpRefBlock, Me.shpWafer})
        Me.ShapeContainer2.Size = New System.Drawing.Size(545, 348)
        Me.ShapeContainer2.TabIndex = 29
        Me.ShapeContainer2.TabStop = False
        '
        'shpRefBlock
        '
        Me.shpRefBlock.BackColor = System.Drawing.Color.Navy
        Me.shpRefBlock.BorderColor = System.Drawing.Color.Red
        Me.shpRefBlock.FillColor = System.Drawing.Color.Blue
        Me.shpRefBlock.Location = New System.Drawing.Point(456, 197)
        Me.shpRefBlock.Name = "shpRefBlock"
        Me.shpRefBlock.Size = New System.Drawing.Size(5, 5)
        '
        'shpWafer
        '
        Me.shpWafer.BackColor = System.Drawing.SystemColors.Window
        Me.shpWafer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.shpWafer.FillColor = System.Drawing.Color.Black
        Me.shpWafer.Location = New System.Drawing.Point(374, 120)
        Me.shpWafer.Name = "shpWafer"
        Me.shpWafer.Size = New System.Drawing.Size(167, 167)
        '
        'frmWaferDescription
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1124, 517)
        Me.Controls.Add(Me.GrpBxWaferMap)
        Me.Controls.Add(Me.GrpBxLoadFromFile)
        Me.Controls.Add(Me.cmdSave1)
        Me.Controls.Add(Me.cmdAddChild2)
        Me.Controls.Add(Me.fmeCommonSettings)
        Me.Controls.Add(Me.cmdBuildWaferSetup1)
        Me.Controls.Add(Me.cmdCalculateRefXYPos1)
        Me.Controls.Add(Me.cmdColorSelect1)
        Me.Controls.Add(Me.cmdAddBlock2)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "frmWaferDescription"
        Me.Text = "Wafer Structures"
        Me.fmeCommonSettings.ResumeLayout(False)
        Me.fmeCommonSettings.PerformLayout()
        Me.GrpBxLoadFromFile.ResumeLayout(False)
        Me.GrpBxDie.ResumeLayout(False)
        Me.GrpBxDie.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GrpBxDie2.ResumeLayout(False)
        Me.GrpBxDie2.PerformLayout()
        Me.GrpBxWaferMap.ResumeLayout(False)
        Me.GrpBxWaferMap.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChkBoxLoadMapFromFile As System.Windows.Forms.CheckBox
    Friend WithEvents GrpBxWaferMap As System.Windows.Forms.GroupBox
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdAddBlock As System.Windows.Forms.Button
    Public WithEvents cmdRemoveBlock As System.Windows.Forms.Button
    Public WithEvents cmdAddChild As System.Windows.Forms.Button
    Public WithEvents cmdCalculateRefXYPos As System.Windows.Forms.Button
    Public WithEvents cmdBuildWaferSetup As System.Windows.Forms.Button
    Public WithEvents cmdColorSelect As System.Windows.Forms.Button
    Friend WithEvents GrpBxDie As System.Windows.Forms.GroupBox
    Public WithEvents cmdSave2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxtBxRotateXY As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BtnBuildMap As System.Windows.Forms.Button
    Friend WithEvents BtnChangeRefDie As System.Windows.Forms.Button
    Friend WithEvents BtnGetDieOffsets As System.Windows.Forms.Button
    Friend WithEvents GrpBxDie2 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtBxRefDieYoffset As System.Windows.Forms.TextBox
    Friend WithEvents TxtBxRefDieXoffset As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtBxRefDieYLoc As System.Windows.Forms.TextBox
    Friend WithEvents TxtBxRefDieXLoc As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LstBxDieData As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents GrpBxLoadFromFile As System.Windows.Forms.GroupBox
    Friend WithEvents BtnLoadMapFromFile As System.Windows.Forms.Button
    Private WithEvents shpRefBlock1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Private WithEvents shpWafer1 As Microsoft.VisualBasic.PowerPacks.OvalShape
    Private WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Private WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Private WithEvents shpRefBlock As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Private WithEvents shpWafer As Microsoft.VisualBasic.PowerPacks.OvalShape
    Private WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Private WithEvents shpRefBlock2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Private WithEvents shpWafer2 As Microsoft.VisualBasic.PowerPacks.OvalShape
#End Region
End Class
