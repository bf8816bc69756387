<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarSetup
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
    Public WithEvents grdBarSetup As System.Windows.Forms.DataGridView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdBarSetup = New System.Windows.Forms.DataGridView()
        CType(Me.grdBarSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdBarSetup
        '
        Me.grdBarSetup.AllowUserToAddRows = False
        Me.grdBarSetup.AllowUserToDeleteRows = False
        Me.grdBarSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBarSetup.Name = "grdBarSetup"
        Me.grdBarSetup.RowHeadersWidth = 120
        Me.grdBarSetup.TabIndex = 0
        '
        'frmBarSetup
        '
        Me.ClientSize = New System.Drawing.Size(900, 250)
        Me.Controls.Add(Me.grdBarSetup)
        Me.Name = "frmBarSetup"
        Me.Text = "Broken Bar Setup"
        CType(Me.grdBarSetup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
