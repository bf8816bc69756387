' Stand-in for the host's video device module (the "AlignVideo" option that
' HOptionManager.AddModule("vdMatrox9Opt.Driver", ...) loads): a window for the video screen and
' one for its controls.
Namespace vdMatrox9Opt
    Public Class Driver
        Public Active As Boolean = True
        ''' <summary>Nothing until Initialize brings the module up.</summary>
        Public GetHandle As DeviceHandle
        Public ScreenWindow As Form
        Public ControlWindow As Form

        Public Sub Initialize()
            If GetHandle IsNot Nothing Then Exit Sub
            GetHandle = New DeviceHandle With {.ID = Me.GetType.FullName}
            ScreenWindow = New Form With {.Text = "Video: " & GetHandle.ID}
            ControlWindow = New Form With {.Text = "Video Controls: " & GetHandle.ID}
            AddHandler ScreenWindow.FormClosing, AddressOf HideOnClose
            AddHandler ControlWindow.FormClosing, AddressOf HideOnClose
        End Sub

        ' Closing a window by hand only hides it, so it can be shown again.
        Private Sub HideOnClose(ByVal sender As Object, ByVal e As FormClosingEventArgs)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                CType(sender, Form).Hide()
            End If
        End Sub
    End Class

    Public Class DeviceHandle
        Public ID As String
    End Class
End Namespace
