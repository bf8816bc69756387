' Windows form for aligning a probe card by hand: it jogs the prober in X and Y by typed steps,
' raises and lowers Z, reads two pin-to-pin resistances, runs a timed soak and moves to a typed
' target position. Load must run first, because it builds the button and label arrays that the
' move and resistance handlers index into. The prober, tester, front-end board and video objects
' live outside the form and are shared with it. The only state shared between handlers is the
' abort flag, which the abort button sets and the soak loop polls. Each handler reports errors
' through ExceptionHandler, tagged with the module prefix.
Option Strict Off
Option Explicit On
Imports Quasi97
Imports NationalInstruments.NI4882
Imports ISIServdotNet

Friend Class frmProbeCardAlign
	Inherits System.Windows.Forms.Form
	
	Const ErrModId As String = "frmProbeCardAlign: "
	''' <summary>
	''' Filled in Load; the array position of the clicked button picks the direction, with index 0
	''' moving by the typed step and index 1 by its negative.
	''' </summary>
	Public CmdMoveX() As System.Windows.Forms.Button
	Public CmdMoveY() As System.Windows.Forms.Button
	Public lblRes() As System.Windows.Forms.Label
	
	''' <summary>
	''' Cleared at the start of each soak, set by BtnAbortSoak_Click and read on every pass of the
	''' soak loop.
	''' </summary>
	Dim mvarAbortSoak As Boolean = False
	
    Private Sub cmdGetResistance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGetResistance.Click
        ReadResistances()
    End Sub
	
    ''' <summary>
    ''' The step text is converted with CInt and sent as the X value with Y at 0; the prober's
    ''' coordinates are then read back into the position boxes. For example, a step of 50 on button
    ''' index 1 sends -50.
    ''' </summary>
    Private Sub CmdMoveX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _CmdMoveX_0.Click, _CmdMoveX_1.Click
        Dim Index As Integer = System.Array.IndexOf(CmdMoveX, eventSender)
        Dim i_XMove As Integer
        Dim fXPos, FYPos As Single

        i_XMove = CInt(txtXStep.Text)
        If Index = 1 Then i_XMove = -1 * i_XMove

        objProber.GoToAbsolutePosition(i_XMove, 0)
        objProber.GetXYCoordinates(fXPos, FYPos)
        txtXPos.Text = CStr(fXPos)
        txtYPos.Text = CStr(FYPos)

    End Sub
	
    ''' <summary>
    ''' Same as the X handler with the axes swapped; here a bad step text is caught and reported
    ''' instead of leaving the handler.
    ''' </summary>
    Private Sub CmdMoveY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _CmdMoveY_0.Click, _CmdMoveY_1.Click
        Dim Index As Integer = System.Array.IndexOf(CmdMoveY, eventSender)
        Dim i_YMove As Integer
        Dim FXPos, FYPos As Single

        Try
            i_YMove = CInt(txtYStep.Text)
            If Index = 1 Then i_YMove = -1 * i_YMove

            objProber.GoToAbsolutePosition(0, i_YMove)
            objProber.GetXYCoordinates(FXPos, FYPos)
            txtXPos.Text = CStr(FXPos)
            txtYPos.Text = CStr(FYPos)
        Catch ex As Exception
            ExceptionHandler("CmdMoveY", ex, ErrModId)
        End Try

    End Sub
	
    ''' <summary>
    ''' SetZProbePos returns False on failure, and the prober's error list is appended to the
    ''' message.
    ''' </summary>
    Private Sub cmdSetZPos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetZPos.Click
        Try

            If Not objProber.SetZProbePos() Then
                Dim strMessage As String
                strMessage = "Could Not Set Z Probe Position" & vbNewLine
                strMessage = strMessage & objProber.ErrorStringList
                gUserMSGBox(strMessage, MsgBoxStyle.OkOnly, "SolbeZa")
            End If

        Catch ex As Exception
            ExceptionHandler("cmdSetZPos", ex, ErrModId)

        End Try
    End Sub
	
	
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, and only the checked state does work.
    ''' Setting Checked back to False inside this handler therefore re-enters it and falls straight
    ''' through. The soak first moves to the reference die and syncs the prober's current block and
    ''' die vector with the wafer description.
    ''' </summary>
    Private Sub cmdSoak_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSoak.CheckedChanged
        Dim SoakTime As Double
        Dim objSTimer As CStopWatchMM
        Dim fXPos, FyPos As Single

        objSTimer = New CStopWatchMM
        Try

            If cmdSoak.Checked = True Then 'Start Soak Mode
                objProber.MoveToReferenceDie(False, 0, 0)
                objProber.CurrentBlock = objWaferDesc.BlockRef
                objProber.CurDieVector = New Point(CInt(objWaferDesc.XRef), CInt(objWaferDesc.YRef))
                gfrmMain.Refresh()
                ProgressBar1.Visible = True
                ProgressBar1.Value = 0
                SoakTime = CDbl(txtSoakTime.Text) 'In Minutes
                mvarAbortSoak = False
                objSTimer.Reset()

                Do
                    ' The soak time is typed in minutes and becomes milliseconds through 60000;
                    ' for example, 2 minutes gives 120000 ms, so 30000 ms elapsed shows 25
                    ' percent.
                    ProgressBar1.Value = CInt((objSTimer.ElapsedTimems / (SoakTime * 60000)) * 100)
                    ' DoEvents lets the abort button's click run while this loop spins, which is
                    ' the only way mvarAbortSoak can become True.
                    System.Windows.Forms.Application.DoEvents()
                    If mvarAbortSoak Then
                        Me.ProgressBar1.Visible = False
                        Me.cmdSoak.Checked = False
                        Exit Do
                    End If
                Loop Until objSTimer.ElapsedTimems >= SoakTime * 60000

                ProgressBar1.Visible = False
                cmdSoak.Checked = False

            End If
        Catch ex As Exception
            ExceptionHandler("cmdSoak", ex, ErrModId)

        End Try

    End Sub
	
    Private Sub cmdVideo_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVideo.CheckedChanged
        Try
            objVideo.Screen = cmdVideo.Checked
        Catch ex As Exception
            ExceptionHandler("cmdVideo", ex, ErrModId)

        End Try

    End Sub
	
    ''' <summary>
    ''' Index 0 matches no case, so it leaves the board as it is; Load selects it, and the early
    ''' exit covers a missing board. Case 3 changes only the mux address and keeps whichever slider
    ''' type was set last.
    ''' </summary>
    Private Sub cmbUPDown_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbUPDown.SelectedIndexChanged
        Try
            If FrontEndBoard Is Nothing Then Exit Sub
            Select Case cmbUPDown.SelectedIndex
                Case 1 ' Up
                    FrontEndBoard.SliderType = CShort(1)
                    FrontEndBoard.MuxAddr = CShort(0)
                Case 2 ' Down
                    FrontEndBoard.SliderType = CShort(0)
                    FrontEndBoard.MuxAddr = CShort(1)
                Case 3 '2 PT
                    FrontEndBoard.MuxAddr = CShort(2)
            End Select
        Catch ex As Exception
            ExceptionHandler("cmbUpDown", ex, ErrModId)
        End Try

    End Sub
	
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub
	
    ''' <summary>
    ''' Unprocessed SRQs are handled before the move. The step passes through Abs, so Probe always
    ''' moves in the positive direction, and MoveZ returns the new Z position through iZPos.
    ''' </summary>
    Private Sub CmdProbe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProbe.Click
        Dim iZPos As Short
        Try
            Dim strMessage As String
            objProber.HandleUnproccessedSRQs()
            If objProber.MoveZ(System.Math.Abs(CShort(txtZStep.Text)), iZPos) Then
                txtZPos.Text = CStr(iZPos)
            Else
                strMessage = "Could Not Move Z" & vbNewLine
                strMessage = strMessage & "Make Sure Z-Contact Settint is set to Auto; and GPIB Control Enabled" & vbNewLine
                strMessage = strMessage & objProber.ErrorStringList
                gUserMSGBox(strMessage, MsgBoxStyle.OkOnly, "SolbeZa")
            End If

        Catch ex As Exception
            ExceptionHandler("cmdProbe", ex, ErrModId)

        End Try
    End Sub
	
    Private Sub CmdUnprobe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnprobe.Click
        Dim strMessage As String
        Dim iZPos As Short
        Try
            ' Negating the absolute step makes Unprobe always move in the negative direction,
            ' whatever sign was typed.
            If objProber.MoveZ(-1 * System.Math.Abs(CDbl(txtZStep.Text)), iZPos) Then
                txtZPos.Text = CStr(iZPos)
            Else
                strMessage = "Could Not Move Z" & vbNewLine
                strMessage = strMessage & objProber.ErrorStringList
                gUserMSGBox(strMessage, MsgBoxStyle.OkOnly, "SolbeZa")
            End If

        Catch ex As Exception
            ExceptionHandler("cmdUnprobe", ex, ErrModId)
        End Try

    End Sub
	
    ''' <summary>
    ''' Read bias is switched on if it is off, and the head ground is lifted only for the two reads.
    ''' The Finally block restores it even when a read throws. Each channel's default bias is
    ''' divided by 1000 before use, so a setting of 150 is passed as 0.15. Results go to lblRes(0)
    ''' and lblRes(1) with two decimals.
    ''' </summary>
    Private Sub ReadResistances()
        Dim fRes1, fRes2 As Single

        Try
            If QST Is Nothing Then Exit Sub
            If QST.QuasiParameters.ReadBias = False Then QST.QuasiParameters.ReadBias = True

            QST.Barx2G3Parameters.FastReadHeadGround(False)
            Try
                fRes1 = QST.Barx2G3Parameters.ReadPinPinRes(0, 10, QST.SystemParameters.DefaultReadBiasCh1 / 1000.0F, 1, 3)
                fRes2 = QST.Barx2G3Parameters.ReadPinPinRes(1, 10, QST.SystemParameters.DefaultReadBiasCh2 / 1000.0F, 1, 3)
            Finally
                QST.Barx2G3Parameters.FastReadHeadGround(True)
            End Try

            lblRes(0).Text = fRes1.ToString("F2")
            lblRes(1).Text = fRes2.ToString("F2")


        Catch ex As Exception
            ExceptionHandler("cmdRead", ex, ErrModId)

        End Try

    End Sub

    ''' <summary>
    ''' The inner Try lets a failed coordinate read show "-" in both boxes while the rest of Load
    ''' still completes.
    ''' </summary>
    Private Sub frmProbeCardAlign_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim pointProbeAlign As PointF

        Try

            CmdMoveX = New System.Windows.Forms.Button() {_CmdMoveX_0, _CmdMoveX_1}
            CmdMoveY = New System.Windows.Forms.Button() {_CmdMoveY_0, _CmdMoveY_1}
            lblRes = New System.Windows.Forms.Label() {_lblRes_0, _lblRes_1}

            cmbUPDown.SelectedIndex = 0
            txtZPos.Text = objProber.ReadZPos().ToString("F2")
            ' Option Strict Off allows these integer literals to be assigned straight to Text.
            TxtGotoX.Text = 123861
            TxtGotoY.Text = 115710

            Try
                objProber.GetXYCoordinates(pointProbeAlign.X, pointProbeAlign.Y)

                txtXPos.Text = pointProbeAlign.X.ToString("F2")
                txtYPos.Text = pointProbeAlign.Y.ToString("F2")
            Catch
                txtXPos.Text = "-"
                txtYPos.Text = "-"
            End Try

            txtZStep.Enabled = True


        Catch ex As Exception
            ExceptionHandler("frmProbeCardAlign_Load", ex, ErrModId)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the absolute value on leaving, so the move handlers always get a non-negative step
    ''' and take direction from the button alone.
    ''' </summary>
    Private Sub txtXStep_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXStep.Leave
        If IsNumeric(txtXStep.Text) Then
            txtXStep.Text = System.Math.Abs(CDbl(txtXStep.Text))
        End If

    End Sub

    ''' <summary>
    ''' Non-numeric text cancels validation, which keeps focus in the box until a number is entered.
    ''' </summary>
    Private Sub txtXStep_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtXStep.Validating
        Dim Cancel As Boolean = eventArgs.Cancel

        If IsNumeric(txtXStep.Text) Then
            txtXStep.Text = System.Math.Abs(CDbl(txtXStep.Text))
        Else
            Cancel = True
        End If
        eventArgs.Cancel = Cancel

    End Sub

    ''' <summary>
    ''' Asks the prober for its position over GPIB, parses the reply, and passes the difference
    ''' between the current and the target position to GoToAbsolutePosition.
    ''' </summary>
    Private Sub BtnGoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGoto.Click
        Dim iXMove, iYMove As Single
        Dim fGotoY, fGotoX As Single
        Dim FXPos, FYPos As Single

        Dim sbuf As String
        Dim SBufSub() As String

        Try
            'GetPosition
            Call IBWrite("R" & objProber.EOString)
            sbuf = IBRead(-1, False)
            ' After the prefix and terminator are stripped, the reply is split on "X". The first
            ' part loses its first character and gives Y, the second part gives X, and both are
            ' divided by 10. For example, parts of "?1200" and "3400" give Y 120 and X 340.
            sbuf = ProcessStringStripLeftnRight(sbuf, "R", objProber.EOString)
            If sbuf <> "" Then
                SBufSub = Split(sbuf, "X")
                'Get X
                fGotoY = CSng(Mid(SBufSub(0), 2, Len(SBufSub(0)) - 1)) / 10
                fGotoX = CSng(SBufSub(1)) / 10
                'move
                iYMove = fGotoY - CDbl(TxtGotoY.Text)
                ' The move is the current position minus the target; for example, a current X of
                ' 340 with a target of 300 gives 40. It is rounded by CInt when passed on.
                iXMove = fGotoX - CDbl(TxtGotoX.Text)
                objProber.GoToAbsolutePosition(CInt(iXMove), CInt(iYMove))
            End If

            ' This runs whenever the reply is empty or the move was made, so the target fields end
            ' up showing the actual position.
            objProber.GetXYCoordinates(FXPos, FYPos)
            TxtGotoX.Text = FXPos
            TxtGotoY.Text = FYPos
        Catch ex As Exception
            ExceptionHandler("BtnGoto", ex, ErrModId)
        End Try
    End Sub

    Private Sub BtnAbortSoak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAbortSoak.Click
        ' The soak loop sees this on its next pass after DoEvents, then hides the progress bar and
        ' unchecks the soak button.
        mvarAbortSoak = True
    End Sub

    Private Sub BtnProbeCardChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProbeCardChange.Click

        Try
            GShowForm(gfrmProbeCardChange, GetType(FrmProbeCardChange))

        Catch ex As Exception
            ExceptionHandler("BtnProbeCardChange_Click", ex, ErrModId)
        End Try

    End Sub
End Class
