''' <summary>
''' Edits objTester.BarSetupParams, one row per block in the order of objWaferDesc.Blocks (the
''' index DieXYPosition looks up with objProber.CurrentBlock). Edits go straight into the list.
''' </summary>
Friend Class frmBarSetup
    Inherits System.Windows.Forms.Form

    Private Const ErrModId As String = "frmBarSetup: "

    Private Sub frmBarSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' One entry per block: blocks without an entry get an empty one.
            While objTester.BarSetupParams.Count < objWaferDesc.Blocks.Length
                objTester.BarSetupParams.Add(New clsTester.BarSetupParam)
            End While
            grdBarSetup.DataSource = New BindingSource(objTester.BarSetupParams, Nothing)
        Catch ex As Exception
            ExceptionHandler("Load", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Each row header shows the name of its block.
    ''' </summary>
    Private Sub grdBarSetup_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles grdBarSetup.DataBindingComplete
        Try
            For ii As Integer = 0 To Math.Min(grdBarSetup.Rows.Count, objWaferDesc.Blocks.Length) - 1
                grdBarSetup.Rows(ii).HeaderCell.Value = objWaferDesc.Blocks(ii).BlockName
            Next
        Catch ex As Exception
            ExceptionHandler("grdBarSetup_DataBindingComplete", ex, ErrModId)
        End Try
    End Sub

End Class
