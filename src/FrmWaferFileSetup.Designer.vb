<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmWaferFileSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWaferFileSetup))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BtnLoadFile = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GrpBxDie = New System.Windows.Forms.GroupBox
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
        Me.GroupBox1.SuspendLayout()
        Me.GrpBxDie.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GrpBxDie2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnLoadFile)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(343, 121)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'BtnLoadFile
        '
        Me.BtnLoadFile.Location = New System.Drawing.Point(254, 30)
        Me.BtnLoadFile.Name = "BtnLoadFile"
        Me.BtnLoadFile.Size = New System.Drawing.Size(83, 38)
        Me.BtnLoadFile.TabIndex = 2
        Me.BtnLoadFile.Text = "Open File"
        Me.BtnLoadFile.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(87, 49)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(114, 20)
        Me.TextBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(27, 144)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 76)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'GrpBxDie
        '
        Me.GrpBxDie.BackColor = System.Drawing.SystemColors.Control
        Me.GrpBxDie.Controls.Add(Me.GroupBox3)
        Me.GrpBxDie.Controls.Add(Me.BtnBuildMap)
        Me.GrpBxDie.Controls.Add(Me.BtnChangeRefDie)
        Me.GrpBxDie.Controls.Add(Me.BtnGetDieOffsets)
        Me.GrpBxDie.Controls.Add(Me.GrpBxDie2)
        Me.GrpBxDie.Controls.Add(Me.LstBxDieData)
        Me.GrpBxDie.Controls.Add(Me.Label2)
        Me.GrpBxDie.Location = New System.Drawing.Point(27, 239)
        Me.GrpBxDie.Name = "GrpBxDie"
        Me.GrpBxDie.Size = New System.Drawing.Size(836, 444)
        Me.GrpBxDie.TabIndex = 2
        Me.GrpBxDie.TabStop = False
        Me.GrpBxDie.Text = "GroupBox3"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.TxtBxRotateXY)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(375, 68)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(411, 96)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(233, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Degrees"
        '
        'TxtBxRotateXY
        '
        Me.TxtBxRotateXY.Location = New System.Drawing.Point(175, 31)
        Me.TxtBxRotateXY.Name = "TxtBxRotateXY"
        Me.TxtBxRotateXY.Size = New System.Drawing.Size(52, 20)
        Me.TxtBxRotateXY.TabIndex = 1
        Me.TxtBxRotateXY.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Rotate File XY Coordinates by :"
        '
        'BtnBuildMap
        '
        Me.BtnBuildMap.Location = New System.Drawing.Point(689, 352)
        Me.BtnBuildMap.Name = "BtnBuildMap"
        Me.BtnBuildMap.Size = New System.Drawing.Size(120, 41)
        Me.BtnBuildMap.TabIndex = 6
        Me.BtnBuildMap.Text = "Build Wafer Map"
        Me.BtnBuildMap.UseVisualStyleBackColor = True
        '
        'BtnChangeRefDie
        '
        Me.BtnChangeRefDie.Location = New System.Drawing.Point(22, 400)
        Me.BtnChangeRefDie.Name = "BtnChangeRefDie"
        Me.BtnChangeRefDie.Size = New System.Drawing.Size(110, 25)
        Me.BtnChangeRefDie.TabIndex = 4
        Me.BtnChangeRefDie.Text = "Set As Ref Die"
        Me.BtnChangeRefDie.UseVisualStyleBackColor = True
        '
        'BtnGetDieOffsets
        '
        Me.BtnGetDieOffsets.Location = New System.Drawing.Point(529, 352)
        Me.BtnGetDieOffsets.Name = "BtnGetDieOffsets"
        Me.BtnGetDieOffsets.Size = New System.Drawing.Size(138, 29)
        Me.BtnGetDieOffsets.TabIndex = 5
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
        Me.GrpBxDie2.Location = New System.Drawing.Point(16, 51)
        Me.GrpBxDie2.Name = "GrpBxDie2"
        Me.GrpBxDie2.Size = New System.Drawing.Size(353, 92)
        Me.GrpBxDie2.TabIndex = 1
        Me.GrpBxDie2.TabStop = False
        Me.GrpBxDie2.Text = "Reference Die"
        '
        'TxtBxRefDieYoffset
        '
        Me.TxtBxRefDieYoffset.Location = New System.Drawing.Point(248, 56)
        Me.TxtBxRefDieYoffset.Name = "TxtBxRefDieYoffset"
        Me.TxtBxRefDieYoffset.Size = New System.Drawing.Size(78, 20)
        Me.TxtBxRefDieYoffset.TabIndex = 7
        '
        'TxtBxRefDieXoffset
        '
        Me.TxtBxRefDieXoffset.Location = New System.Drawing.Point(247, 29)
        Me.TxtBxRefDieXoffset.Name = "TxtBxRefDieXoffset"
        Me.TxtBxRefDieXoffset.Size = New System.Drawing.Size(79, 20)
        Me.TxtBxRefDieXoffset.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(180, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Y-Offset :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(177, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "X-Offset :"
        '
        'TxtBxRefDieYLoc
        '
        Me.TxtBxRefDieYLoc.Enabled = False
        Me.TxtBxRefDieYLoc.Location = New System.Drawing.Point(74, 58)
        Me.TxtBxRefDieYLoc.Name = "TxtBxRefDieYLoc"
        Me.TxtBxRefDieYLoc.Size = New System.Drawing.Size(64, 20)
        Me.TxtBxRefDieYLoc.TabIndex = 3
        '
        'TxtBxRefDieXLoc
        '
        Me.TxtBxRefDieXLoc.Enabled = False
        Me.TxtBxRefDieXLoc.Location = New System.Drawing.Point(74, 32)
        Me.TxtBxRefDieXLoc.Name = "TxtBxRefDieXLoc"
        Me.TxtBxRefDieXLoc.Size = New System.Drawing.Size(69, 20)
        Me.TxtBxRefDieXLoc.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Y-Loc :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "X-Loc :"
        '
        'LstBxDieData
        '
        Me.LstBxDieData.FormattingEnabled = True
        Me.LstBxDieData.Location = New System.Drawing.Point(22, 169)
        Me.LstBxDieData.Name = "LstBxDieData"
        Me.LstBxDieData.Size = New System.Drawing.Size(228, 225)
        Me.LstBxDieData.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(796, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'FrmWaferFileSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(935, 723)
        Me.Controls.Add(Me.GrpBxDie)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "FrmWaferFileSetup"
        Me.Text = "FrmWaferFileSetup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GrpBxDie.ResumeLayout(False)
        Me.GrpBxDie.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GrpBxDie2.ResumeLayout(False)
        Me.GrpBxDie2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnLoadFile As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpBxDie As System.Windows.Forms.GroupBox
    Friend WithEvents LstBxDieData As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GrpBxDie2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnGetDieOffsets As System.Windows.Forms.Button
    Friend WithEvents TxtBxRefDieYoffset As System.Windows.Forms.TextBox
    Friend WithEvents TxtBxRefDieXoffset As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtBxRefDieYLoc As System.Windows.Forms.TextBox
    Friend WithEvents TxtBxRefDieXLoc As System.Windows.Forms.TextBox
    Friend WithEvents BtnChangeRefDie As System.Windows.Forms.Button
    Friend WithEvents BtnBuildMap As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxtBxRotateXY As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
