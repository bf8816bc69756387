Friend Class frmDiagnostics
    Inherits System.Windows.Forms.Form

    Private Const ErrModId As String = "frmDiagnostics: "

    Private Sub frmDiagnostics_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        RefreshDiagnostics()
    End Sub

    Private Sub CmdRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRefresh.Click
        RefreshDiagnostics()
    End Sub

    ''' <summary>
    ''' Reads the prober ID, the motor position and the listeners on the bus.
    ''' </summary>
    Sub RefreshDiagnostics()
        Dim devs() As String = Nothing
        Dim pos As PointF
        Try
            TxtProberID.Text = objProber.GetProberID()

            pos = objProber.ReadXYMotorPos()
            TxtMotorX.Text = CStr(pos.X)
            TxtMotorY.Text = CStr(pos.Y)

            ' Entry 0 of the scan is always empty.
            objProber.ScanBus(devs)
            LstListeners.Items.Clear()
            For ii As Integer = 1 To devs.Length - 1
                LstListeners.Items.Add(devs(ii))
            Next
        Catch ex As Exception
            ExceptionHandler("RefreshDiagnostics", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the typed command to the prober and shows its reply.
    ''' </summary>
    Private Sub CmdSend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSend.Click
        Try
            IBWrite(TxtCommand.Text & objProber.EOString)
            TxtReply.Text = IBRead(-1, True)
        Catch ex As Exception
            ExceptionHandler("CmdSend_Click", ex, ErrModId)
        End Try
    End Sub

End Class
