<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProbeCardChange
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
    Public WithEvents LstResult As System.Windows.Forms.ListBox
    Public WithEvents CmdRead As System.Windows.Forms.Button
    Public WithEvents LblStatus As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LstResult = New System.Windows.Forms.ListBox()
        Me.CmdRead = New System.Windows.Forms.Button()
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LstResult
        '
        Me.LstResult.Location = New System.Drawing.Point(8, 8)
        Me.LstResult.Name = "LstResult"
        Me.LstResult.Size = New System.Drawing.Size(330, 290)
        Me.LstResult.TabIndex = 0
        '
        'CmdRead
        '
        Me.CmdRead.Location = New System.Drawing.Point(263, 306)
        Me.CmdRead.Name = "CmdRead"
        Me.CmdRead.Size = New System.Drawing.Size(75, 23)
        Me.CmdRead.TabIndex = 1
        Me.CmdRead.Text = "Read"
        '
        'LblStatus
        '
        Me.LblStatus.Location = New System.Drawing.Point(8, 310)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(249, 17)
        Me.LblStatus.TabIndex = 2
        '
        'FrmProbeCardChange
        '
        Me.ClientSize = New System.Drawing.Size(346, 336)
        Me.Controls.Add(Me.LstResult)
        Me.Controls.Add(Me.CmdRead)
        Me.Controls.Add(Me.LblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FrmProbeCardChange"
        Me.Text = "Probe Card Change"
        Me.ResumeLayout(False)

    End Sub
End Class
