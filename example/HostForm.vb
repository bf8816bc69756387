' The host's part only, standing in for the host tester program (which is not rebuilt): it creates the host
' object and the add-in's Driver, starts the add-in, and offers the host's own actions that lead into it.
Public Class HostForm
    Inherits Form
    Private ReadOnly QST As New Quasi97.Application
    Private ReadOnly AddIn As New SolbeZa.Driver
    Private ReadOnly Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New HostForm)
    End Sub

    Public Sub New()
        Text = "Host tester"
        Size = New Size(260, 260)
        Controls.Add(Buttons)
        AddAction("Start production", Sub() QST.QuasiParameters.Start = True)
        AddAction("Stop / abort", Sub() QST.QuasiParameters.AbortTest = True)
        AddAction("Device setup menu", Sub() AddIn.ShowDeviceSetupMenu())
        AddAction("Diagnostics", Sub() AddIn.ShowDiagnostics())
        AddAction("Open mech-driver setup...", AddressOf OpenMechDriverSetup)
    End Sub

    Private Sub AddAction(ByVal caption As String, ByVal action As Action)
        Dim b As New Button With {.Text = caption, .Width = 220}
        AddHandler b.Click, Sub() action()
        Buttons.Controls.Add(b)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' The station has the video installed: its "AlignVideo" option is configured before the add-in starts.
        QST.HOptionManager.AddModule("vdMatrox9Opt.Driver", "*", "AlignVideo", "")
        QST.LoadOption(AddIn)
        AddIn.Initialize3("", QST)
        AddIn.OpenSetupFileTerminate("", Nothing)
        AddIn.ShowUserMenu()
    End Sub

    ' Opens a wafer setup by file: mode 0 tests the one block named, any other mode the whole wafer.
    Private Sub OpenMechDriverSetup()
        Using dlg As New OpenFileDialog With {.Filter = "Wafer setup (*.mdb)|*.mdb"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim names() As String = Nothing
            AddIn.GetMechDriverBlockNames(dlg.FileName, names)
            Dim block As String = InputBox("Block to test (empty for the whole wafer):" & vbCrLf & String.Join(", ", names), Text)
            Dim started As Boolean
            AddIn.OpenMechDriverSetup(dlg.FileName, CShort(If(block = "", 1, 0)), block, started)
        End Using
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        AddIn.Terminate()
        MyBase.OnFormClosed(e)
    End Sub
End Class
