' Shows the probe-tip cleaning settings of objProber and writes each control change straight back
' to it. Loading tags the two clean-type radio buttons with PTCleanTypes values and then runs the
' refresh handler to fill the controls. Setting controls during a refresh fires their change
' handlers, which write the same values back to objProber. The test button runs a clean cycle and
' shows its result in the status strip. Closing the form calls objTester.StoreParameters.
Option Strict Off
Option Explicit On
Imports System.ComponentModel

Friend Class frmProbeTipClean
    Inherits System.Windows.Forms.Form

    Private Const ErrModId As String = "frmProbeTipClean: "

    Private Sub frmProbeTipClean_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tags must be set before the refresh below, because checking a radio button there
        ' fires OptCleanType_CheckedChanged, which converts the sender's Tag into the clean type.
        OptCleanType_Unit.Tag = ClsDRAVOFENProberUF300.PTCleanTypes.ctUnit
        OptCleanType_Brush.Tag = ClsDRAVOFENProberUF300.PTCleanTypes.ctBrush

        CmdRefresh_Click(Nothing, Nothing)
    End Sub

    Private Sub ChkEnableProbeTipClean_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkEnableProbeTipClean.CheckedChanged
        objProber.ProbeTipCleanEnabled = ChkEnableProbeTipClean.Checked
    End Sub

    Private Sub TxtCleanTipTouchdowns_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TxtCleanTipTouchdowns.Validating
        Try
            ' CInt rejects text such as "abc" and lands in the Catch, while "12.5" is accepted and
            ' rounds to 12.
            objProber.ProbeTipCleanEveryNTouchdowns = CInt(TxtCleanTipTouchdowns.Text)
        Catch ex As Exception
            gUserMSGBox(ex.Message, MsgBoxStyle.OkOnly, "SolbeZa")
            TxtCleanTipTouchdowns.Text = objProber.ProbeTipCleanEveryNTouchdowns.ToString
            ' Cancelling keeps focus in the box, and the text has already been reset to the
            ' prober's current value.
            e.Cancel = True
        End Try
    End Sub

    Private Sub CmdCleanTipTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCleanTipTest.Click
        If MsgBox("Proceed to Clean Probe Tips?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        Try
            Dim Msg As String = ""
            ' The button is disabled during the clean cycle and re-enabled in Finally, even if the
            ' routine throws.
            CmdCleanTipTest.Enabled = False
            ' On success the message becomes "Succeeded", otherwise whatever the routine put in
            ' Msg is shown.
            If objProber.ProbeTipCleanRoutine(tsslStatus, Msg) Then Msg = "Succeeded"
            tsslStatus.Text = Msg
            tsslStatus.ToolTipText = tsslStatus.Text
            LblTouchdownCount.Text = objProber.ProbeTipCleanTouchdownCount.ToString
        Catch ex As Exception
            gUserMSGBox(ex.Message, MsgBoxStyle.OkOnly, "SolbeZa")
        Finally
            CmdCleanTipTest.Enabled = True
        End Try
    End Sub

    Private Sub OptCleanType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptCleanType_Brush.CheckedChanged, OptCleanType_Unit.CheckedChanged
        ' Tag holds a PTCleanTypes value stored as Object, so it is converted to Integer and then
        ' cast to the enum.
        objProber.ProbeTipCleanType = CType(CInt(DirectCast(sender, RadioButton).Tag), ClsDRAVOFENProberUF300.PTCleanTypes)
    End Sub

    Private Sub CmdClean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Msg As String = ""
        ' This uses the same message handling as the test button, without the confirmation or the
        ' button disabling.
        If objProber.ProbeTipClean_CleanTip(tsslStatus, Msg) Then Msg = "Succeeded"
        tsslStatus.Text = Msg
        tsslStatus.ToolTipText = tsslStatus.Text
    End Sub

    Private Sub CmdTouchdownReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTouchdownReset.Click
        If MsgBox("Proceed to reset number of touchdown counter?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' The label is filled by reading the count back from the prober.
        objProber.ProbeTipCleanTouchdownCount = 0
        LblTouchdownCount.Text = objProber.ProbeTipCleanTouchdownCount.ToString
    End Sub

    Private Sub CmdRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRefresh.Click
        With objProber
            ChkEnableProbeTipClean.Checked = .ProbeTipCleanEnabled
            ChkCleanDuringTesting.Checked = .ProbeTipCleanEnabledInTests
            TxtCleanTipTouchdowns.Text = .ProbeTipCleanEveryNTouchdowns.ToString
            LblTouchdownCount.Text = .ProbeTipCleanTouchdownCount.ToString

            ' A clean type that is neither value leaves both radio buttons as they were.
            Select Case .ProbeTipCleanType
                Case ClsDRAVOFENProberUF300.PTCleanTypes.ctUnit : OptCleanType_Unit.Checked = True
                Case ClsDRAVOFENProberUF300.PTCleanTypes.ctBrush : OptCleanType_Brush.Checked = True
            End Select
        End With
    End Sub

    Private Sub frmProbeTipClean_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        objTester.StoreParameters()
    End Sub

    Private Sub ChkCleanDuringTesting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkCleanDuringTesting.CheckedChanged
        objProber.ProbeTipCleanEnabledInTests = ChkCleanDuringTesting.Checked
    End Sub

End Class
