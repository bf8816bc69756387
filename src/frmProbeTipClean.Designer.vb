<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProbeTipClean
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents CmdCleanTipTest As System.Windows.Forms.Button
    Public WithEvents ChkEnableProbeTipClean As System.Windows.Forms.CheckBox
    Public WithEvents TxtCleanTipTouchdowns As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CmdCleanTipTest = New System.Windows.Forms.Button
        Me.ChkEnableProbeTipClean = New System.Windows.Forms.CheckBox
        Me.TxtCleanTipTouchdowns = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.OptCleanType_Brush = New System.Windows.Forms.RadioButton
        Me.OptCleanType_Unit = New System.Windows.Forms.RadioButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsslStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.CmdTouchdownReset = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.LblTouchdownCount = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CmdRefresh = New System.Windows.Forms.Button
        Me.ChkCleanDuringTesting = New System.Windows.Forms.CheckBox
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdCleanTipTest
        '
        Me.CmdCleanTipTest.Location = New System.Drawing.Point(129, 162)
        Me.CmdCleanTipTest.Name = "CmdCleanTipTest"
        Me.CmdCleanTipTest.Size = New System.Drawing.Size(76, 27)
        Me.CmdCleanTipTest.TabIndex = 8
        Me.CmdCleanTipTest.Text = "Clean Test"
        '
        'ChkEnableProbeTipClean
        '
        Me.ChkEnableProbeTipClean.AutoSize = True
        Me.ChkEnableProbeTipClean.Location = New System.Drawing.Point(12, 12)
        Me.ChkEnableProbeTipClean.Name = "ChkEnableProbeTipClean"
        Me.ChkEnableProbeTipClean.Size = New System.Drawing.Size(152, 17)
        Me.ChkEnableProbeTipClean.TabIndex = 0
        Me.ChkEnableProbeTipClean.Text = "Enable Probe Tip Cleaning"
        '
        'TxtCleanTipTouchdowns
        '
        Me.TxtCleanTipTouchdowns.AcceptsReturn = True
        Me.TxtCleanTipTouchdowns.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCleanTipTouchdowns.Location = New System.Drawing.Point(198, 56)
        Me.TxtCleanTipTouchdowns.MaxLength = 0
        Me.TxtCleanTipTouchdowns.Name = "TxtCleanTipTouchdowns"
        Me.TxtCleanTipTouchdowns.Size = New System.Drawing.Size(47, 20)
        Me.TxtCleanTipTouchdowns.TabIndex = 3
        Me.TxtCleanTipTouchdowns.Text = "0"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.OptCleanType_Brush)
        Me.GroupBox2.Controls.Add(Me.OptCleanType_Unit)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 116)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(111, 72)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Type"
        '
        'OptCleanType_Brush
        '
        Me.OptCleanType_Brush.AutoSize = True
        Me.OptCleanType_Brush.Location = New System.Drawing.Point(6, 46)
        Me.OptCleanType_Brush.Name = "OptCleanType_Brush"
        Me.OptCleanType_Brush.Size = New System.Drawing.Size(96, 17)
        Me.OptCleanType_Brush.TabIndex = 1
        Me.OptCleanType_Brush.TabStop = True
        Me.OptCleanType_Brush.Text = "Cleaning Brush"
        Me.OptCleanType_Brush.UseVisualStyleBackColor = True
        '
        'OptCleanType_Unit
        '
        Me.OptCleanType_Unit.AutoSize = True
        Me.OptCleanType_Unit.Location = New System.Drawing.Point(6, 20)
        Me.OptCleanType_Unit.Name = "OptCleanType_Unit"
        Me.OptCleanType_Unit.Size = New System.Drawing.Size(88, 17)
        Me.OptCleanType_Unit.TabIndex = 0
        Me.OptCleanType_Unit.TabStop = True
        Me.OptCleanType_Unit.Text = "Cleaning Pad"
        Me.OptCleanType_Unit.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 197)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(301, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsslStatus
        '
        Me.tsslStatus.AutoToolTip = True
        Me.tsslStatus.Name = "tsslStatus"
        Me.tsslStatus.Size = New System.Drawing.Size(286, 17)
        Me.tsslStatus.Spring = True
        Me.tsslStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdTouchdownReset
        '
        Me.CmdTouchdownReset.Location = New System.Drawing.Point(249, 81)
        Me.CmdTouchdownReset.Name = "CmdTouchdownReset"
        Me.CmdTouchdownReset.Size = New System.Drawing.Size(48, 22)
        Me.CmdTouchdownReset.TabIndex = 6
        Me.CmdTouchdownReset.Text = "Reset"
        Me.CmdTouchdownReset.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Accumulated # of touchdowns"
        '
        'LblTouchdownCount
        '
        Me.LblTouchdownCount.Location = New System.Drawing.Point(198, 82)
        Me.LblTouchdownCount.Name = "LblTouchdownCount"
        Me.LblTouchdownCount.Size = New System.Drawing.Size(47, 20)
        Me.LblTouchdownCount.TabIndex = 5
        Me.LblTouchdownCount.Text = "0"
        Me.LblTouchdownCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Clean when # of touchdowns >="
        '
        'CmdRefresh
        '
        Me.CmdRefresh.Location = New System.Drawing.Point(221, 162)
        Me.CmdRefresh.Name = "CmdRefresh"
        Me.CmdRefresh.Size = New System.Drawing.Size(76, 26)
        Me.CmdRefresh.TabIndex = 9
        Me.CmdRefresh.Text = "Refresh"
        '
        'ChkCleanDuringTesting
        '
        Me.ChkCleanDuringTesting.AutoSize = True
        Me.ChkCleanDuringTesting.Location = New System.Drawing.Point(12, 35)
        Me.ChkCleanDuringTesting.Name = "ChkCleanDuringTesting"
        Me.ChkCleanDuringTesting.Size = New System.Drawing.Size(174, 17)
        Me.ChkCleanDuringTesting.TabIndex = 1
        Me.ChkCleanDuringTesting.Text = "Clean Probe Tip During Testing"
        '
        'frmProbeTipClean
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 219)
        Me.Controls.Add(Me.ChkCleanDuringTesting)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LblTouchdownCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CmdTouchdownReset)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CmdRefresh)
        Me.Controls.Add(Me.CmdCleanTipTest)
        Me.Controls.Add(Me.ChkEnableProbeTipClean)
        Me.Controls.Add(Me.TxtCleanTipTouchdowns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Location = New System.Drawing.Point(4, 26)
        Me.MaximizeBox = False
        Me.Name = "frmProbeTipClean"
        Me.Text = "Probe Tip Clean Setup"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents OptCleanType_Brush As System.Windows.Forms.RadioButton
    Friend WithEvents OptCleanType_Unit As System.Windows.Forms.RadioButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsslStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CmdTouchdownReset As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LblTouchdownCount As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents CmdRefresh As System.Windows.Forms.Button
    Public WithEvents ChkCleanDuringTesting As System.Windows.Forms.CheckBox
End Class
