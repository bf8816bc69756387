' Main window of a wafer prober control program. It turns operator actions into calls on the
' program-wide objProber, objWaferDesc, objTester and QST objects, and shows their state back on
' the form. Navigation handlers work out a target die in a block, can skip disabled dies, and lift
' the probe around the move when a broken bar is probed with custom Z in contact. They all go
' through GoToSlider, which moves the stage, picks the head channel and, during a test run, writes
' the head's part data. CrossRefAr maps combo entries to block indexes and is rebuilt by
' SubFilterBlocks on each activation. The form hides instead of closing unless AllowClose is set,
' and the notify icon brings it back.
Imports System
Imports Quasi97.QuasiCls
Imports System.Drawing.FontStyle
Imports System.Windows.Forms.Form
Imports System.Math
Imports System.Threading

Friend Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Prefix passed with each handler's own name to ExceptionHandler, so a reported error names
    ''' both the form and the routine it came from.
    ''' </summary>
    Const ErrModId As String = "frmMain: "
    ''' <summary>
    ''' KeepVisible follows the push-pin button and drives TopMost. FormHidden records whether
    ''' ToggleForm last hid the form. AllowClose decides whether FormClosing really closes the
    ''' window or only hides it.
    ''' </summary>
    Public KeepVisible, FormHidden, AllowClose As Boolean
    ''' <summary>
    ''' Maps a cmbMoveToBlock entry index to the index of its block in objWaferDesc.Blocks. It is
    ''' filled only in block mode, and only the first Items.Count entries belong to the current
    ''' list.
    ''' </summary>
    Private CrossRefAr() As Short
    ''' <summary>
    ''' Control arrays built in frmMain_Load. Each pair shares one click handler, which finds its
    ''' button with Array.IndexOf: 0 is one direction or variant, 1 the other. A sender not in the
    ''' array gives -1.
    ''' </summary>
    Private cmdNextCol() As System.Windows.Forms.Button
    Private cmdNextRow() As System.Windows.Forms.Button
    Private mnuTester() As System.Windows.Forms.ToolStripMenuItem
    Private mnuLoadWafer() As System.Windows.Forms.ToolStripMenuItem
    Private mnuOpenSetup() As System.Windows.Forms.ToolStripMenuItem
    Private mnuSaveSetup() As System.Windows.Forms.ToolStripMenuItem
    Private pctHiddenIcon() As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Re-entry guard for tmrRestartTest_Tick. It is set while a tick's body runs, so a tick
    ''' arriving meanwhile only disables the timer.
    ''' </summary>
    Private TimerCurrentlyRunning As Boolean = False

    ''' <summary>
    ''' Sets how many heads the tester sees, and how they map to channels, for the current slider
    ''' mode. EnableHeads is then called, so it sees the new NumberOfHeads.
    ''' </summary>
    Private Sub chk1SliderMode_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chk1SliderMode.CheckedChanged
        'Can be called from frmTesterOptions too
        Try
            gOneSliderMode = chk1SliderMode.Checked()

            If gOneSliderMode = True Then
                ' With both channels probed, heads 0 and 1 are both enabled in hdSelect column 1,
                ' and column 5 gets channel 0 and 1. Otherwise only head 0 is used, and it is
                ' mapped to the single channel objTester.ChToProbe.
                If objTester.PrbBothChannels = True Then
                    QST.SystemParameters.NumberOfHeads = 2
                    QST.OptionsParameters.hdSelect(0, 1) = True
                    QST.OptionsParameters.hdSelect(0, 5) = 0
                    QST.OptionsParameters.hdSelect(1, 1) = True
                    QST.OptionsParameters.hdSelect(1, 5) = 1
                    QST.QuasiParameters.CurrentHead = 0
                Else
                    QST.OptionsParameters.hdSelect(0, 1) = True
                    QST.OptionsParameters.hdSelect(0, 5) = objTester.ChToProbe
                    QST.QuasiParameters.CurrentHead = 0
                    QST.SystemParameters.NumberOfHeads = 1
                End If
            Else
                ' In multi-slider mode the head count is the broken bar slider count, or the heads
                ' per row (RowThenCol) or per column.
                If objProber.BrokenBar Then
                    QST.SystemParameters.NumberOfHeads = objProber.BrokenBarNumSliders
                Else
                    If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                        ' left to right probe, so the sliders are barpitches
                        QST.SystemParameters.NumberOfHeads = objWaferDesc.MaxNumberofHeadsperRow
                    Else
                        QST.SystemParameters.NumberOfHeads = objWaferDesc.MaxNumberofHeadsperCol
                    End If
                End If
            End If
            ' Runs after NumberOfHeads is set in every branch, so the head enabling matches the
            ' mode just chosen.
            objProber.EnableHeads(-1, -1, -1)

        Catch ex As Exception
            ExceptionHandler("chk1SliderMode", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Also runs when frmMain_Load assigns chkBrokenBar.Checked from objProber.BrokenBar. Loading
    ''' with broken bar on therefore shows the bar frame and the bar setup form at once.
    ''' </summary>
    Private Sub chkBrokenBar_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBrokenBar.CheckedChanged
        Try
            objProber.BrokenBar = chkBrokenBar.Checked
            fmeBrokenBar.Visible = objProber.BrokenBar
            If objProber.BrokenBar Then
                fmeBrokenBar.BringToFront()
                GShowForm(gfrmBarSetup, GetType(frmBarSetup))
            End If
        Catch ex As System.Exception
            ExceptionHandler("chkBrokenBar_Click", ex, ErrModId)
        End Try
    End Sub
    Private Sub chkStepUsingMap_checkedchanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkStepUsingMap.CheckedChanged
        Try
            ' Read by the next-row and next-column loops, which then skip dies whose block map
            ' entry is false.
            objProber.DontGoToDisabledDies = chkStepUsingMap.Checked

        Catch ex As System.Exception
            ExceptionHandler("chkStepUsingMap", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmbDiesRange_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDiesRange.SelectedIndexChanged
        ' determines end of test state
        Try
            ' The list position itself is stored, so the order of the combo items defines the
            ' TestAllBlocks values. With no selection, -1 is stored.
            objProber.TestAllBlocks = cmbDiesRange.SelectedIndex
        Catch ex As Exception
            ExceptionHandler("cmbDiesRange", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdBlockMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBlockMap.Click
        Try
            ' In block mode the map form's block list is synced to the block behind the current
            ' combo entry. In map-file mode CrossRefAr is not filled, so the sync is skipped.
            GShowForm(gFrmWaferSM, GetType(frmWaferSliderMap))
            If Not objWaferDesc.LoadMapFromFile Then
                gFrmWaferSM.cmbBlockList.SelectedIndex = CrossRefAr(cmbMoveToBlock.SelectedIndex)
            End If
        Catch ex As Exception
            ExceptionHandler("cmdBlockMap_Click", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Val turns non-numeric text into 0, so an empty box targets user coordinate 0.
    ''' GetRealFromUserSTR converts the typed user coordinates into the real row and column of the
    ''' selected block.
    ''' </summary>
    Private Sub cmdGoToSlider_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGoToSlider.Click
        'Move to any die in the block
        Dim RealRow, RealCol As Short
        Dim bProbeWasUP As Boolean
        Dim OStr As String = ""
        Try
            If objProber.Probing And objProber.RefDieAcquired Then
                If Not objWaferDesc.LoadMapFromFile Then
                    objWaferDesc.GetRealFromUserSTR(Val(txtXSlInBlock.Text), Val(txtYSlInBlock.Text), RealRow, RealCol, objWaferDesc.Blocks(CrossRefAr(cmbMoveToBlock.SelectedIndex)).BlockName)
                    ' raise Z
                    bProbeWasUP = False
                    ' The probe is lifted only for broken bar with custom Z while in contact. It
                    ' is lowered again after the move, so contact is restored at the new die.
                    If objProber.BrokenBar And objProber.UseCustomZ And objProber.CustomZInProbeContact Then
                        objProber.Probe(False)
                        bProbeWasUP = True
                    End If
                    GoToSlider(CrossRefAr(cmbMoveToBlock.SelectedIndex), New Point(RealRow, RealCol))

                    If bProbeWasUP Then
                        ' lower Z
                        objProber.Probe(True)
                    End If
                Else
                    ' In map-file mode the combo index itself becomes the row (X) of the target in
                    ' block 0. Only the converted column is taken from the text boxes.
                    objWaferDesc.GetRealFromUserSTR(Val(txtXSlInBlock.Text), Val(txtYSlInBlock.Text), RealRow, RealCol, objWaferDesc.MapFileList(cmbMoveToBlock.SelectedIndex).Id)
                    GoToSlider(0, New Point(cmbMoveToBlock.SelectedIndex, RealCol))
                End If
            Else
                ' Both checks can add text, e.g. "Cannot Move: Not In Probing Mode:  Ref Die
                ' Location Not Acquired".
                If objProber.Probing = False Then OStr = "Not In Probing Mode:  "
                If objProber.RefDieAcquired = False Then OStr = OStr & "Ref Die Location Not Acquired"
                _sbar_Panel1.Text = "Cannot Move: " & OStr
            End If
        Catch ex As Exception
            ExceptionHandler("cmdGoToSlider", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Steps one column within the current block in block mode, or one combo entry in map-file
    ''' mode. Button 0 and button 1 go in opposite directions.
    ''' </summary>
    Private Sub cmdNextCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdNextCol_0.Click, _cmdNextCol_1.Click
        Dim Index As Integer = Array.IndexOf(cmdNextCol, eventSender)

        Dim nextHead As Short
        Dim bProbeWasUP As Boolean
        Dim Direct As Short
        Dim OStr As String = ""

        Try
            With objProber
                If .Probing And .RefDieAcquired Then
                    If Not objWaferDesc.LoadMapFromFile Then
                        ' The step sign depends on the sign of ColPitch, so each button keeps the
                        ' same physical direction whatever way the block's columns are numbered.
                        ' With ColPitch > 0, button 1 gives Direct = +1; from column 3 of 5 the
                        ' target is 4.
                        If objWaferDesc.Blocks(.CurrentBlock).About.ColPitch > 0 Then
                            Direct = -1
                        Else
                            Direct = 1
                        End If
                        If Index = 1 Then Direct = -Direct
                        nextHead = .CurDieVector.Y + Direct
                        ' make sure that head is exists
                        If nextHead >= objWaferDesc.Blocks(.CurrentBlock).About.Columns Then Return
                        If nextHead < 0 Then Return
                        ' skip disabled dies if necessary
                        Do
                            ' The block's default indexer, read at (row, candidate column), ends
                            ' the search at the first die that is on. For example: 6 columns,
                            ' current 1, Direct +1, columns 2 and 3 off and 4 on gives nextHead 4.
                            ' If 2 to 5 are all off, nextHead reaches 6.
                            If Not .DontGoToDisabledDies Or objWaferDesc.Blocks(.CurrentBlock)(New Point(.CurDieVector.X, nextHead)) Then Exit Do
                            nextHead = nextHead + Direct
                        Loop While nextHead < objWaferDesc.Blocks(.CurrentBlock).About.Columns And nextHead >= 0

                        ' If every die up to the block edge is disabled, nextHead has left the
                        ' range and nothing moves.
                        If nextHead < objWaferDesc.Blocks(.CurrentBlock).About.Columns And nextHead >= 0 Then
                            ' raise Z
                            bProbeWasUP = False
                            If objProber.BrokenBar And objProber.UseCustomZ And objProber.CustomZInProbeContact Then
                                objProber.Probe(False)
                                bProbeWasUP = True
                            End If
                            With objProber
                                GoToSlider(.CurrentBlock, New Point(.CurDieVector.X, nextHead))
                            End With

                            If bProbeWasUP Then
                                ' lower Z
                                objProber.Probe(True)
                            End If
                        End If
                    Else
                        ' Map-file mode treats each combo entry as a row: button 1 steps forward,
                        ' button 0 back. The first or last entry stops the move.
                        If Index = 1 Then Direct = 1 Else Direct = -1
                        nextHead = cmbMoveToBlock.SelectedIndex + Direct
                        If nextHead >= cmbMoveToBlock.Items.Count Then Return
                        If nextHead < 0 Then Return

                        ' GoToSlider's RefreshCurBlockRowCol does nothing in map-file mode, so the
                        ' combo is moved to the new entry here, after the move.
                        GoToSlider(.CurrentBlock, New Point(nextHead, .CurDieVector.Y))

                        cmbMoveToBlock.SelectedIndex = nextHead
                    End If

                Else
                    If .Probing = False Then OStr = "Not In Probing Mode:  "
                    If .RefDieAcquired = False Then OStr = OStr & "Ref Die Location Not Acquired"
                    _sbar_Panel1.Text = "Cannot Move: " & OStr
                End If

            End With
        Catch ex As Exception
            ExceptionHandler("cmdNextCol", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Same stepping as cmdNextCol_Click but along rows, using RowPitch and Rows. There is no
    ''' map-file branch, so these buttons do nothing in map-file mode.
    ''' </summary>
    Private Sub cmdNextRow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdNextRow_0.Click, _cmdNextRow_1.Click
        Dim Index As Integer = Array.IndexOf(cmdNextRow, eventSender)

        Dim nextHead As Short
        Dim bProbeWasUP As Boolean
        Dim Direct As Short
        Dim OStr As String = ""

        Try
            With objProber
                If .Probing And .RefDieAcquired Then

                    If Not objWaferDesc.LoadMapFromFile Then
                        ' With RowPitch > 0, button 0 steps toward lower row indexes and button 1
                        ' toward higher ones; a non-positive pitch swaps them.
                        If objWaferDesc.Blocks(.CurrentBlock).About.RowPitch > 0 Then
                            Direct = -1
                        Else
                            Direct = 1
                        End If
                        If Index = 1 Then Direct = -Direct
                        nextHead = .CurDieVector.X + Direct
                        ' make sure that head is exists
                        If nextHead >= objWaferDesc.Blocks(.CurrentBlock).About.Rows Then Return
                        If nextHead < 0 Then Return

                        ' skip disabled dies if necessary
                        Do
                            ' Same search as the column step, holding the column and moving the
                            ' row. When it runs off either end, the bounds check below prevents
                            ' any move.
                            If Not .DontGoToDisabledDies Or objWaferDesc.Blocks(.CurrentBlock)(New Point(nextHead, .CurDieVector.Y)) Then Exit Do
                            nextHead = nextHead + Direct
                        Loop While nextHead < objWaferDesc.Blocks(.CurrentBlock).About.Rows And nextHead >= 0

                        If nextHead < objWaferDesc.Blocks(.CurrentBlock).About.Rows And nextHead >= 0 Then
                            ' raise Z
                            bProbeWasUP = False
                            If objProber.BrokenBar And objProber.UseCustomZ And objProber.CustomZInProbeContact Then
                                objProber.Probe(False)
                                bProbeWasUP = True
                            End If

                            ' Getting to the new slider
                            With objProber
                                GoToSlider(.CurrentBlock, New Point(nextHead, .CurDieVector.Y))
                            End With

                            If bProbeWasUP Then
                                ' lower Z
                                objProber.Probe(True)
                            End If
                        End If
                    End If
                Else
                    If .Probing = False Then OStr = "Not In Probing Mode:  "
                    If .RefDieAcquired = False Then OStr = OStr & "Ref Die Location Not Acquired"
                    _sbar_Panel1.Text = "Cannot Move: " & OStr
                End If

            End With
        Catch ex As Exception
            ExceptionHandler("cmdNextRow", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Above 50 degrees the operator must confirm the probe card alignment temperature. Answering
    ''' No cancels the probe-down.
    ''' </summary>
    Private Sub CmdProbe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProbe.Click
        Dim CurrTemp As Double
        Try

            'check test temperature and probecard alignment temperature to warn the user
            'that he should realign the probecard
            CurrTemp = objProber.GetWaferTemp()
            ' GetWaferTemp's value is compared directly, so 50.0 itself does not prompt.
            If CurrTemp > 50 Then
                If gUserMSGBox("Did you align probecard at temperature " & CurrTemp.ToString("F2") & Chr(186) & "C", MsgBoxStyle.YesNo, "Temperature Control") = MsgBoxResult.No Then Exit Sub
            End If


            ' Probing is set only when Probe(True) reports success. On failure the flag keeps its
            ' earlier value.
            If objProber.Probe(True) = True Then objProber.Probing = True
        Catch ex As Exception
            ExceptionHandler("cmdProbe", ex, ErrModId)
        End Try
    End Sub

    Private Sub CmdReadTemp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdReadTemp.Click
        Dim CurrTemp As String
        Try
            ' An empty string is treated as temperature control being unavailable, and the box
            ' shows a placeholder.
            CurrTemp = objProber.GetWaferTempAsString()
            If Not (CurrTemp = "") Then
                TxtReadTemp.Text = CurrTemp
            Else
                TxtReadTemp.Text = "####"
                _sbar_Panel1.Text = "Temperature Control Not Enabled"
            End If

        Catch ex As Exception
            ExceptionHandler("cmdReadTemp", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Needs only probing mode, not an acquired reference die. The position state is set to the
    ''' wafer description's reference block and die, so it agrees with the stage after the move.
    ''' </summary>
    Private Sub cmdRefBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRefBlock.Click
        Dim OStr As String = ""
        Try
            If objProber.Probing Then
                objProber.MoveToReferenceDie(False, 0, 0)
                objProber.CurrentBlock = objWaferDesc.BlockRef
                objProber.CurDieVector = New Point(objWaferDesc.XRef, objWaferDesc.YRef)
                ' The display is refreshed from the reference position before setFeducial runs.
                RefreshCurBlockRowCol()

                objProber.setFeducial()
            Else
                If objProber.Probing = False Then OStr = "Not In Probing Mode:  "
                _sbar_Panel1.Text = "Cannot Move: " & OStr
            End If
        Catch ex As Exception
            ExceptionHandler("cmdRefBlock", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdSetPt1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetPt1.Click
        Dim px, py As Integer
        Try
            ' The last argument picks the broken-bar set point: 0 here, 1 in cmdSetPt2_Click. The
            ' text boxes change only when SetBBModeXY returns True, showing the px and py read
            ' back from it.
            If objProber.SetBBModeXY(px, py, 0) Then
                txtSetPtX1.Text = px
                txtSetPtY1.Text = py
            End If
        Catch ex As Exception
            ExceptionHandler("cmdSetPt1", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdSetPt2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetPt2.Click
        Dim px, py As Integer
        Try
            ' For the second point the shown values are the bar pitches kept by objProber; px and
            ' py are not displayed.
            If objProber.SetBBModeXY(px, py, 1) Then
                txtXSliderBarPitch.Text = objProber.BrokenBarXPitch
                txtYSliderBarPitch.Text = objProber.BrokenBarYPitch
            End If
        Catch ex As Exception
            ExceptionHandler("cmdSetPt2", ex, ErrModId)
        End Try
    End Sub
    Private Sub CmdSetTemp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetTemp.Click
        Try
            ' CDbl throws on text that is not a number. ExceptionHandler catches it, and nothing
            ' is sent.
            objProber.SetWaferTemp(CDbl(TxtSetTemp.Text), _sbar_Panel1)

        Catch ex As Exception
            ExceptionHandler("cmdSetTemp", ex, ErrModId)
        End Try
    End Sub
    Private Sub CmdStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdStart.Click
        ' Pending service requests are handled before the prober state is queried, so the state
        ' check sees the prober's current condition.
        objProber.HandleUnproccessedSRQs()
        If objProber.CheckIfProberInProbeState Then
            objProber.Probing = True
            ' The reference die is set up only the first time. Later starts keep the acquired
            ' reference.
            If Not objProber.RefDieAcquired Then
                objProber.setFeducial()
            End If
        Else
            objProber.Probing = False
            _sbar_Panel1.Text = "Cannot Put in Probe Mode: Try To Press Start on Prober Screen"
        End If
    End Sub
    Private Sub CmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdStop.Click
        If objProber.StopProber Then
            _sbar_Panel1.Text = "Prober in Stop State"
        Else
            ' When StopProber fails, the prober's accumulated error text replaces the status
            ' message.
            _sbar_Panel1.Text = objProber.ErrorStringList
        End If

    End Sub
    Private Sub CmdUnprobe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnprobe.Click
        Try
            If objProber.Probe(False) = True Then objProber.Probing = True
        Catch ex As Exception
            ExceptionHandler("cmdUnprobe", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdVideo_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVideo.CheckedChanged
        Try
            ' cmdVideo and cmdVideoBrBar both write the same objVideo.Screen. The last toggle
            ' changed wins, and the two buttons are not synchronized with each other.
            objVideo.Screen = cmdVideo.Checked

        Catch ex As System.Exception
            ExceptionHandler("cmdVideo", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdVideoBrBar_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVideoBrBar.CheckedChanged
        Try
            objVideo.Screen = cmdVideoBrBar.Checked

        Catch ex As System.Exception
            ExceptionHandler("cmdVideoBrBar", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Moves to die (0, 0) of the current block, with the same lift-and-lower around the move as
    ''' the other navigation handlers. The display is then refreshed from objProber's block and die
    ''' state.
    ''' </summary>
    Private Sub cmdZeroInBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdZeroInBlock.Click
        Dim bProbeWasUP As Boolean
        Dim OStr As String = ""
        Try
            If objProber.Probing And objProber.RefDieAcquired Then
                bProbeWasUP = False
                ' raise Z
                If objProber.BrokenBar And objProber.UseCustomZ And objProber.CustomZInProbeContact Then
                    objProber.Probe(False)
                    bProbeWasUP = True
                End If

                objProber.MoveToSliderXYinBlock(0, 0)

                If bProbeWasUP Then
                    ' lower Z
                    objProber.Probe(True)
                End If
                RefreshCurBlockRowCol()
            Else
                If objProber.Probing = False Then OStr = "Not In Probing Mode:  "
                If objProber.RefDieAcquired = False Then OStr = OStr & "Ref Die Location Not Acquired"
                _sbar_Panel1.Text = "Cannot Move: " & OStr
            End If
        Catch ex As Exception
            ExceptionHandler("cmdZeroInBlock", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on each activation, so blocks enabled or disabled elsewhere show up in the combo.
    ''' SubFilterBlocks must run before RefreshCurBlockRowCol, which looks up the current block in
    ''' CrossRefAr.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Try
            SubFilterBlocks()
            RefreshCurBlockRowCol()
            cmbDiesRange.SelectedIndex = objProber.TestAllBlocks
            Dim MainTitle() As String
            ' Only the last backslash-separated part of the setup path is shown. For example,
            ' "D:\setups\lotA.mdb" gives "lotA.mdb".
            MainTitle = Split(objWaferDesc.SetupName, "\")
            Me.Text = "DRAVOFEN Wafer Prober -- " & MainTitle(MainTitle.Length - 1)

        Catch ex As System.Exception
            ExceptionHandler("Activate", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds cmbMoveToBlock and keeps the same block selected when it is still listed. In block
    ''' mode it lists enabled leaf blocks; in map-file mode it lists the map file entries.
    ''' </summary>
    Private Sub SubFilterBlocks()
        Dim tmpIndex, selectedBlock As Short
        Dim i As Short
        Dim Blockmax As Double
        Dim BlockStr As String
        Try
            With objWaferDesc
                If objWaferDesc.LoadMapFromFile Then
                    Blockmax = .Blocks(0).About.Columns - 1
                Else
                    Blockmax = .Blocks.Length - 1
                End If
                ' Preserve keeps the entries, so the block of the selected entry is read below. It
                ' has one slot per possible entry: the number of blocks, or the column count of
                ' block 0 in map-file mode.
                ReDim Preserve CrossRefAr(Blockmax)
                If Not .LoadMapFromFile Then
                    ' The selected block is captured before the list is cleared. The bounds check
                    ' avoids reading CrossRefAr with -1 or a stale index. If nothing is selected,
                    ' selectedBlock stays 0.
                    If cmbMoveToBlock.SelectedIndex >= 0 And cmbMoveToBlock.SelectedIndex <= Blockmax Then selectedBlock = CrossRefAr(cmbMoveToBlock.SelectedIndex)
                Else
                    If cmbMoveToBlock.SelectedIndex >= 0 Then selectedBlock = cmbMoveToBlock.SelectedIndex
                End If
                tmpIndex = 0
                cmbMoveToBlock.Items.Clear()

                If Not .LoadMapFromFile Then
                    For i = 0 To .Blocks.Length - 1
                        ' Only enabled blocks without children are listed. For example: block 0
                        ' has children, block 1 is disabled, blocks 2 and 3 are enabled leaves.
                        ' The combo then has two entries, CrossRefAr starts {2, 3}, and a previous
                        ' selection of block 3 gives tmpIndex 1.
                        If (.Blocks(i).About.Children = 0) And (.Blocks(i).Enabled = True) Then
                            ' Block real name
                            BlockStr = .GetUsrBlockFromReal(.Blocks(i).BlockName)
                            cmbMoveToBlock.Items.Add(BlockStr)
                            CrossRefAr(cmbMoveToBlock.Items.Count() - 1) = i
                            If i = selectedBlock Then tmpIndex = cmbMoveToBlock.Items.Count() - 1
                        End If
                    Next i
                Else
                    ' Map files are listed in MapFileList order, so the entry index equals the
                    ' list position and no cross-reference is needed.
                    If .MapFileList.Count() > 0 Then
                        For i = 0 To .MapFileList.Count() - 1
                            BlockStr = .GetUsrBlockFromReal(.MapFileList(i).Id)
                            cmbMoveToBlock.Items.Add(BlockStr)
                            If i = selectedBlock Then tmpIndex = cmbMoveToBlock.Items.Count() - 1
                        Next i
                    End If
                End If
                ' If selectedBlock is not among the listed entries, the first entry is selected. An
                ' empty list gets no selection, since setting index 0 would throw.
                If cmbMoveToBlock.Items.Count() > 0 Then cmbMoveToBlock.SelectedIndex = CInt(tmpIndex)
            End With
        Catch ex As System.Exception
            ExceptionHandler("SubFilterBlocks", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Restores the saved window position, builds the control arrays before any click can use them,
    ''' and copies the prober settings into the controls.
    ''' </summary>
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Me.Left = objTester.frmMainLeft
            Me.Top = objTester.frmMainTop

            Dim MainTitle() As String
            MainTitle = Split(objWaferDesc.SetupName, "\")
            Me.Text = "DRAVOFEN Wafer Prober -- " & MainTitle(MainTitle.Length - 1)

            ' Each control array holds exactly two controls, matching the indexes 0 and 1 that the
            ' shared handlers test for.
            ReDim cmdNextCol(1)
            cmdNextCol(0) = _cmdNextCol_0
            cmdNextCol(1) = _cmdNextCol_1

            ReDim cmdNextRow(1)
            cmdNextRow(0) = _cmdNextRow_0
            cmdNextRow(1) = _cmdNextRow_1

            ReDim mnuLoadWafer(1)
            mnuLoadWafer(0) = _mnuLoadWafer_0
            mnuLoadWafer(1) = _mnuLoadWafer_1


            ReDim mnuOpenSetup(1)
            mnuOpenSetup(0) = _mnuOpenSetup_0
            mnuOpenSetup(1) = _mnuOpenSetup_1


            ReDim mnuSaveSetup(1)
            mnuSaveSetup(0) = _mnuSaveSetup_0
            mnuSaveSetup(1) = _mnuSaveSetup_1

            FormHidden = False

            ReDim mnuOpenSetup(1)
            mnuOpenSetup(0) = _mnuOpenSetup_0
            mnuOpenSetup(1) = _mnuOpenSetup_1

            txtSetPtX1.Text = objProber.BarSetPt1X
            txtSetPtY1.Text = objProber.BarSetPt1Y
            txtXSliderBarPitch.Text = objProber.BrokenBarXPitch
            txtYSliderBarPitch.Text = objProber.BrokenBarYPitch
            ' Assigning Checked raises CheckedChanged only when the value changes. A saved
            ' one-slider or broken-bar setting therefore runs those handlers during load, which
            ' recompute the heads or open the bar setup form.
            chkArc.Checked() = objProber.BrokenBarArc
            txtArcRadius.Text = objProber.BrokenBarRadius
            txtSlidersNumber.Text = objProber.BrokenBarNumSliders

            chk1SliderMode.Checked() = gOneSliderMode

            chkBrokenBar.Checked() = objProber.BrokenBar
            chkStepUsingMap.Checked() = objProber.DontGoToDisabledDies
            ' Assigning SelectedIndex here also raises cmbDiesRange_SelectedIndexChanged, which
            ' writes the same value back to TestAllBlocks.
            cmbDiesRange.SelectedIndex() = objProber.TestAllBlocks

            tbPushPin.Image = My.Resources.button_turn_off_01

            ChkBxCameraLed.Checked = False
            ' The checkbox is forced unchecked first, and then LED power is switched on by a
            ' direct call, not through the checkbox handler.
            Call TurnOnOffLedPower(True)

            ' The Activated handler is called directly so the block list, current position and
            ' title are filled before the form is first shown.
            frmMain_Activated(Me, New System.EventArgs)
        Catch ex As System.Exception
            ExceptionHandler("Load", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the position only when not minimized, because a minimized window reports off-screen
    ''' coordinates that would be restored next time.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        Try
            If WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                objTester.frmMainLeft = Me.Left
                objTester.frmMainTop = Me.Top
                objTester.StoreParameters()
            End If

            ' A user close unpins the form. Setting tbPushPin.Checked raises its handler, which
            ' clears TopMost and resets the pin image.
            If UnloadMode = System.Windows.Forms.CloseReason.UserClosing Then KeepVisible = False
            tbPushPin.Checked = KeepVisible
            ' When closing is allowed, the tray icon is hidden and disposed so it does not stay
            ' behind. Otherwise the close is cancelled and the form is only hidden through
            ' ToggleForm.
            If AllowClose Then
                NID.Visible = False
                NID.Dispose()
            Else
                ToggleForm(False)
                eventArgs.Cancel = True
            End If

        Catch ex As System.Exception
            ExceptionHandler("FormClosing", ex, ErrModId)
        End Try

    End Sub
    ''' <summary>
    ''' Counts, over enabled leaf blocks, the dies that are on and have TestOutcome 0. For example:
    ''' a 2 by 3 block with 5 dies on, 2 of them with a nonzero outcome, adds 3.
    ''' </summary>
    Sub mnuCalcTotalSelected_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCalcTotalSelected.Click
        Dim j, i, k As Short
        Dim Total As Integer
        Try
            For i = 0 To objWaferDesc.Blocks.Length - 1
                With objWaferDesc.Blocks(i)
                    If .About.Children = 0 And .Enabled() = True Then
                        For j = 0 To .About.Rows - 1
                            For k = 0 To .About.Columns - 1
                                If .DieON(New Point(j, k)) = True Then
                                    If .TestOutcome(New Point(j, k)) = 0 Then Total = Total + 1
                                End If
                            Next k
                        Next j
                    End If
                End With
            Next i
            _sbar_Panel1.Text = CStr(Total) & " Selected Total"
        Catch ex As System.Exception
            ExceptionHandler("mnuCalcTotalSelected", ex, ErrModId)
        End Try
    End Sub
    Sub mnuDescribeWafer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDescribeWafer.Click
        GShowForm(gFrmWaferDescr, GetType(frmWaferDescription))
    End Sub
    Sub mnuDiagnostics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDiagnostics.Click
        Try
            GShowForm(gFrmDiag, GetType(frmDiagnostics))
        Catch ex As System.Exception
            ExceptionHandler("mnuDiagnostics_Click", ex, ErrModId)
        End Try
    End Sub
    Sub mnuDieMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDieMap.Click
        GShowForm(gFrmWaferSM, GetType(frmWaferSliderMap))
    End Sub
    ''' <summary>
    ''' Menu entry 1 passes True to LoadWafer and entry 0 passes False. Pending service requests are
    ''' handled first.
    ''' </summary>
    Sub mnuLoadWafer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuLoadWafer_0.Click, _mnuLoadWafer_1.Click
        Dim Index As Integer = Array.IndexOf(mnuLoadWafer, eventSender)

        objProber.HandleUnproccessedSRQs()

        objProber.LoadWafer(Index = 1, _sbar_Panel1)

    End Sub
    ''' <summary>
    ''' Entry 0 creates a new setup file from the template in AppDataPath and makes it current.
    ''' Entry 1 opens an existing setup through OpenWaferSetup. Both then refresh the form through
    ''' the Activated handler.
    ''' </summary>
    Sub mnuOpenSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuOpenSetup_0.Click, _mnuOpenSetup_1.Click
        Dim Index As Integer = Array.IndexOf(mnuOpenSetup, eventSender)

        Try
            Select Case Index
                Case 0
                    Dim tmpSetup As String
                    Dim CMDLG As New SaveFileDialog()
                    CMDLG.RestoreDirectory = False
                    CMDLG.RestoreDirectory = False
                    CMDLG.Title = "Open Wafer Setup"
                    CMDLG.Filter = "Wafer Type Files (*.mdb)|*.mdb"
                    CMDLG.ShowDialog()

                    ' Cancelling, or choosing the setup already in use, returns before anything
                    ' changes. That includes the refresh at the end.
                    If Len(CMDLG.FileName) = 0 Or CMDLG.FileName = objWaferDesc.SetupName Then Return

                    tmpSetup = CMDLG.FileName
                    CMDLG = Nothing
                    ' A fresh wafer description replaces the old one before the template is
                    ' copied. The new file then gets its database bound, is recorded in the tester
                    ' parameters, and has its parameters loaded.
                    objWaferDesc = Nothing
                    objWaferDesc = New clsWaferDesc
                    FileCopy(AppDataPath & "\wfsetups.mdt", tmpSetup)
                    objWaferDesc.SetDBase(tmpSetup)
                    objTester.WaferSetupFile = tmpSetup ' moved from SetDBase() of clsWaferDesc
                    objTester.StoreParameters()

                    objWaferDesc.RestoreParameters(-1)

                Case 1
                    OpenWaferSetup("")
            End Select
            frmMain_Activated(Me, New System.EventArgs)
        Catch ex As System.Exception
            ExceptionHandler("mnuOpenSetup", ex, ErrModId)
        End Try
    End Sub
    Sub mnuProbeCardAlign_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProbeCardAlign.Click
        Try
            GShowForm(gfrmPCAlign, GetType(frmProbeCardAlign))
        Catch ex As System.Exception
            ExceptionHandler("mnuProbeCardAlign_Click", ex, ErrModId)
        End Try
    End Sub
    Sub mnuProbeCardLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProbeCardLayout.Click
        Try
            GShowForm(gfrmProbeCard, GetType(FrmProbeCard))
        Catch ex As System.Exception
            ExceptionHandler("mnuProbeCardLayout_Click", ex, ErrModId)
        End Try
    End Sub
    Sub mnuProberInterface_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProberInterface.Click
        Try
            GShowForm(gFrmProberInterface, GetType(FrmProberInterface))
        Catch ex As System.Exception
            ExceptionHandler("mnuProberInterface_Click", ex, ErrModId)
        End Try
    End Sub
    Sub mnuProbeTipClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProbeTipClean.Click
        Try
            GShowForm(gfrmProbeTipClean, GetType(frmProbeTipClean))
        Catch ex As System.Exception
            ExceptionHandler("mnuProbeTipClean", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Entry 0 stores the current setup and reloads it. Entry 1 is Save As: it stores, closes the
    ''' database so the file can be copied, copies it to the new name, and then rebinds to the copy.
    ''' </summary>
    Sub mnuSaveSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuSaveSetup_0.Click, _mnuSaveSetup_1.Click
        Dim Index As Integer = Array.IndexOf(mnuSaveSetup, eventSender)

        Try
            Select Case Index
                Case 0
                    objWaferDesc.StoreParameters(-1)
                    objWaferDesc.RestoreParameters(-1)
                Case 1
                    Dim CMDLG As New SaveFileDialog()
                    CMDLG.RestoreDirectory = False
                    CMDLG.RestoreDirectory = False
                    CMDLG.Title = "Save As"
                    CMDLG.Filter = "Wafer Type Files (*.mdb)|*.mdb"
                    CMDLG.ShowDialog()
                    ' An empty name or the current file name leaves the setup untouched.
                    If Len(CMDLG.FileName) = 0 Or CMDLG.FileName = objWaferDesc.SetupName Then Return
                    objWaferDesc.StoreParameters(-1)
                    objWaferDesc.CloseDbase()
                    FileCopy(objWaferDesc.SetupName, CMDLG.FileName)
                    objTester.WaferSetupFile = CMDLG.FileName

                    ' After rebinding to the copy, the parameters are reloaded, stored, and
                    ' reloaded again, so the new file holds and reflects the current values.
                    objWaferDesc.SetDBase(CMDLG.FileName)
                    objWaferDesc.RestoreParameters(-1)
                    CMDLG = Nothing
                    objWaferDesc.StoreParameters(-1)
                    objWaferDesc.RestoreParameters(-1)
            End Select
        Catch ex As System.Exception
            ExceptionHandler("mnuSaveSetup", ex, ErrModId)
        End Try
    End Sub
    Sub mnuSetFeducial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSetFeducial.Click
        Dim OStr As String = ""

        ' The fiducial setup needs probing mode only. Pending service requests are handled before
        ' probing mode is checked.
        Try
            objProber.HandleUnproccessedSRQs()

            If objProber.Probing Then
                objProber.setFeducial()
            Else
                If objProber.Probing = False Then OStr = "Not In Probing Mode:  "
                _sbar_Panel1.Text = "Load a wafer first:" & OStr
            End If
        Catch ex As System.Exception
            ExceptionHandler("mnuSetFeducial", ex, ErrModId)
        End Try
    End Sub
    Sub mnuSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSetup.Click
        Try
            GShowForm(gFrmWaferSetup, GetType(FrmWaferFileSetup))
        Catch ex As System.Exception
            ExceptionHandler("mnuSetup_Click", ex, ErrModId)
        End Try
    End Sub
    Sub mnuTesterOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTesterOptions.Click
        Try
            GShowForm(gfrmTesterOpt, GetType(frmTesterOptions))
        Catch ex As System.Exception
            ExceptionHandler("mnuTesterOptions_Click", ex, ErrModId)
        End Try
    End Sub
    Sub mnuUnloadWafer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUnloadWafer.Click
        ' Pending service requests are handled before the unload, as in the other wafer-handling
        ' actions.
        objProber.HandleUnproccessedSRQs()
        objProber.UnloadWafer(_sbar_Panel1)
    End Sub
    Private Sub tmrRestartTest_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrRestartTest.Tick

        ' Each tick disables the timer at the end, so one enabling gives at most one restart.
        If Me.TimerCurrentlyRunning = True Then
            ' Avoids recursive calls of timer event
            tmrRestartTest.Enabled = False
            Exit Sub
        End If

        'Called again because Labview version didn't process the condition
        'of a negative test
        'Sets up the start button again

        TimerCurrentlyRunning = True

        ' On abort no restart is requested. GStartNextBlock is still cleared below in every case.
        If QST.QuasiParameters.AbortTest Then
        Else
            If GStartNextBlock Then
                QST.QuasiParameters.Start = True
            Else
                ' When not moving on to the next block, test outcomes are cleared before Start is
                ' raised again.
                objWaferDesc.ResetTestoutcomes()
                QST.QuasiParameters.Start = True 'need to reset die to ref die and continue with tests for this wafer
            End If

        End If
        GStartNextBlock = False ' reset as it is not needed anymore

        tmrRestartTest.Enabled = False
        TimerCurrentlyRunning = False

    End Sub
    ''' <summary>
    ''' The value is committed when the box loses focus. Single.Parse throws on bad text; the error
    ''' is reported, and BrokenBarRadius keeps its earlier value.
    ''' </summary>
    Private Sub txtArcRadius_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtArcRadius.Leave
        Try
            objProber.BrokenBarRadius = Single.Parse(txtArcRadius.Text)
        Catch ex As Exception
            ExceptionHandler("txtArcRadius", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter commits at once by calling the Leave handler directly. The arc radius and
    ''' slider count boxes have no such handler and commit only on Leave.
    ''' </summary>
    Private Sub txtSetPtX1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSetPtX1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Enter Then

            txtSetPtX1_Leave(txtSetPtX1, New System.EventArgs())
        End If
    End Sub
    Private Sub txtSetPtX1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSetPtX1.Leave
        Try
            ' Int32.Parse rejects decimals and empty text. The error is reported and BarSetPt1X
            ' keeps its earlier value.
            objProber.BarSetPt1X = Int32.Parse(txtSetPtX1.Text)
        Catch ex As Exception
            ExceptionHandler("txtSetPtX1", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtSetPtY1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSetPtY1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            txtSetPtY1_Leave(txtSetPtY1, New System.EventArgs())
        End If
    End Sub
    Private Sub txtSetPtY1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSetPtY1.Leave
        Try
            objProber.BarSetPt1Y = Int32.Parse(txtSetPtY1.Text)
        Catch ex As Exception
            ExceptionHandler("txtSetPtY1", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtSlidersNumber_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSlidersNumber.Leave
        Try
            ' Int16.Parse also rejects values outside -32768 to 32767.
            objProber.BrokenBarNumSliders = Int16.Parse(txtSlidersNumber.Text)
        Catch ex As Exception
            ExceptionHandler("txtSlidersNumber", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtXSliderBarPitch_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtXSliderBarPitch.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            'Calls the user interaction method
            txtXSliderBarPitch_Leave(txtXSliderBarPitch, New System.EventArgs())
        End If
    End Sub
    Private Sub txtXSliderBarPitch_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXSliderBarPitch.Leave
        Try
            objProber.BrokenBarXPitch = Single.Parse(txtXSliderBarPitch.Text)
        Catch ex As Exception
            ExceptionHandler("txtXSliderBarPitch", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtYSliderBarPitch_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtYSliderBarPitch.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            'Calls the user interaction method
            txtYSliderBarPitch_Leave(txtYSliderBarPitch, New System.EventArgs())
        End If
    End Sub
    Private Sub txtYSliderBarPitch_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYSliderBarPitch.Leave
        Try
            objProber.BrokenBarYPitch = Single.Parse(txtYSliderBarPitch.Text)
        Catch ex As Exception
            ExceptionHandler("txtYSliderBarPitch", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Pinning keeps the form on top. KeepVisible also stops ToggleForm from hiding it; only the
    ''' image shows the pin state.
    ''' </summary>
    Private Sub tbPushPin_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbPushPin.CheckedChanged
        Try
            KeepVisible = tbPushPin.Checked
            TopMost = KeepVisible
            If Not tbPushPin.Checked Then
                tbPushPin.Image = My.Resources.button_turn_off_01
            Else
                tbPushPin.Image = My.Resources.lock

            End If
        Catch ex As Exception
            ExceptionHandler("tbPushPin_ButtonClick", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Puts objProber's current block and die back on the form: it selects the combo entry whose
    ''' CrossRefAr value equals the block, and writes the user row and column strings. In map-file
    ''' mode nothing is shown.
    ''' </summary>
    Private Sub RefreshCurBlockRowCol()
        Dim Row, Col As String
        Dim i As Short
        Dim tmp As Single
        Row = ""
        Col = ""
        Try
            If Not (objWaferDesc.LoadMapFromFile) Then
                ' The block index is clamped to the last block before use. For example, with 4
                ' blocks and CurrentBlock 6, tmp is 3 and CurrentBlock is set to 3.
                tmp = Math.Min(objWaferDesc.Blocks.Length - 1, objProber.CurrentBlock)
                If (objProber.CurrentBlock > objWaferDesc.Blocks.Length - 1) Then objProber.CurrentBlock = objWaferDesc.Blocks.Length - 1

                objWaferDesc.GetUserFromRealSTR(Row, Col, objProber.CurDieVector, objWaferDesc.Blocks(tmp).BlockName)
                ' If no listed entry maps to the current block, such as a disabled or parent
                ' block, the combo selection stays as it was.
                For i = 0 To cmbMoveToBlock.Items.Count - 1
                    If CrossRefAr(i) = objProber.CurrentBlock Then
                        cmbMoveToBlock.SelectedIndex = i
                        Exit For
                    End If
                Next i
                txtXSlInBlock.Text = Row
                txtYSlInBlock.Text = Col
            End If
        Catch ex As System.Exception
            ExceptionHandler("RefreshCurBlockRowCol", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Flips between shown and hidden. ForceShow makes it always show, so repeated tray clicks are
    ''' harmless. When pinned the form stays visible, but FormHidden still becomes True, so the next
    ''' toggle shows it again.
    ''' </summary>
    Public Sub ToggleForm(Optional ByRef ForceShow As Boolean = False)
        Try
            If ForceShow = True Then FormHidden = True

            If FormHidden = True Then
                Me.Visible = True
                FormHidden = False
            Else
                If KeepVisible = False Then Me.Hide()
                FormHidden = True
            End If

        Catch ex As System.Exception
            ExceptionHandler("frmOperator: ToggleForm", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Has three paths. During a test run in multi-slider mode it only enables heads and records
    ''' the target. During a run in one-slider mode it moves and writes the head data. Outside a run
    ''' it only moves the stage and reports the result on the status bar.
    ''' </summary>
    Public Sub GoToSlider(ByRef Block As Short, ByRef DieVect As Point)
        'Move to any die in the block
        Dim XYPos As PointF
        Dim DieX, DieY As Integer
        Dim PrbChangeSide As Boolean
        Dim StepSign, HeadChannel, TargetCoord As Short
        Dim bOtherAxisMoved As Boolean
        Dim bMoved As Boolean
        Try
            If StartInProgress Then


                If gOneSliderMode = False Then
                    DieX = DieVect.X
                    DieY = DieVect.Y
                    'Asign goal here in case head row containing goal is disable
                    'prevents routine from entering infinite loop
                    NeedToMove = True

                    ' With RowThenCol the heads lie along a row, so the column index
                    ' becomes CurrentHead. Otherwise the row index does, and NeedToMove is
                    ' cleared.
                    If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                        ' EnableHeads returning False means no head in the target row or column is
                        ' selected. The routine then stops with a message, before any position
                        ' state or the display is changed.
                        If Not (objProber.EnableHeads(Block, CShort(DieX), CShort(DieY))) Then
                            gUserMSGBox("There are no selected sliders in the current row!", MsgBoxStyle.OkOnly, "SolbeZa")
                            Exit Sub
                        End If
                        If objWaferDesc.Blocks(Block)(DieVect) Then DieY = DieVect.Y
                        objProber.CurrentBlock = Block
                        objProber.CurDieVector = New Point(DieX, DieVect.Y)
                        QST.QuasiParameters.CurrentHead = DieY

                    Else
                        If Not (objProber.EnableHeads(Block, CShort(DieX), CShort(DieY))) Then
                            gUserMSGBox("There are no selected sliders in the current column!", MsgBoxStyle.OkOnly, "SolbeZa")
                            Exit Sub
                        End If
                        If objWaferDesc.Blocks(Block)(DieVect) Then DieX = DieVect.X
                        objProber.CurrentBlock = Block
                        objProber.CurDieVector = New Point(DieVect.X, DieY)
                        QST.QuasiParameters.CurrentHead = DieX
                        NeedToMove = False
                    End If
                Else
                    If objTester.PrbBothChannels = True Then
                        If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                            ' With both channels, the channel comes from the parity of the
                            ' coordinate along the production axis. With ColPitch > 0, column 3
                            ' gives channel 1; with ColPitch <= 0, (3 + 1) Mod 2 gives channel 0.
                            TargetCoord = DieVect.Y

                            ' StepSign is the step along the production axis: +1, -1, or 0 when
                            ' the target is the current coordinate.
                            StepSign = Math.Sign(TargetCoord - objProber.CurDieVector.Y)

                            If objWaferDesc.Blocks(Block).About.ColPitch > 0 Then
                                HeadChannel = TargetCoord Mod 2
                            Else
                                HeadChannel = (TargetCoord + 1) Mod 2
                            End If
                            ' bOtherAxisMoved is True when the move also changes the other axis.
                            ' In that case PrbChangeSide stays False.
                            If objProber.CurDieVector.X <> DieVect.X Then bOtherAxisMoved = True
                        Else
                            TargetCoord = DieVect.X

                            StepSign = Math.Sign(TargetCoord - objProber.CurDieVector.X)

                            If objWaferDesc.Blocks(Block).About.RowPitch > 0 Then
                                HeadChannel = TargetCoord Mod 2
                            Else
                                HeadChannel = (TargetCoord + 1) Mod 2
                            End If
                            If objProber.CurDieVector.Y <> DieVect.Y Then bOtherAxisMoved = True
                        End If
                        ' VB And binds tighter than Or, so this reads (odd and stepping +1) Or
                        ' (even and stepping -1). Going from column 2 to 3 or from 3 to 2 changes
                        ' side; going from 3 to 4 or from 4 to 3 does not. A change of row
                        ' (bOtherAxisMoved True) never changes side.
                        If (TargetCoord Mod 2 <> 0 And StepSign = 1) Or _
                        TargetCoord Mod 2 = 0 And StepSign = -1 Then
                            If bOtherAxisMoved = False Then PrbChangeSide = True
                        End If
                    Else
                        ' With a single channel the configured channel is always used, and
                        ' PrbChangeSide stays False.
                        HeadChannel = objTester.ChToProbe
                    End If

                    'bOtherAxisMoved=True if the X or Y positions changes
                    QST.QuasiParameters.ConnectDevice(Quasi97.enumDevice.Biaspoint)

                    objProber.CurrentBlock = Block

                    With objProber

                        ' ConnectDevice(Biaspoint) comes before the move. ConnectDevice(MEDIUM_POWER)
                        ' comes only after the part reference, serial and CurrentHead are written
                        ' for the new die.
                        .MoveToSliderXYinBlockDualChan(DieVect, PrbChangeSide)

                        ' The stage position read back after the move becomes the head's part
                        ' reference.
                        .GetXYPositionInBlock(XYPos, Nothing, -1)

                        ' The part reference is stored under the channel that hdSelect column 5
                        ' maps to this head channel. For example, a position of (120.5, 40) gives
                        ' "X=120.5;Y=40;".
                        QST.QuasiParameters.PartReference(QST.OptionsParameters.hdSelect(HeadChannel, 5)) = "X=" & XYPos.X & ";Y=" & XYPos.Y & ";"
                        ' Column 2 of hdSelect gets this die's head serial number, taken from the
                        ' wafer description by die and block.
                        QST.OptionsParameters.hdSelect(HeadChannel, 2) = objWaferDesc.GetHeadSN(DieVect, Block)
                        ' The designators are redimensioned before HdSerNumber(0, 1) is written
                        ' with the wafer part ID.
                        QST.DesignatorsParameters.RedimDesignators()
                        QST.DesignatorsParameters.HdSerNumber(0, 1) = .waferPartID

                        QST.QuasiParameters.CurrentHead = HeadChannel

                        QST.QuasiParameters.ConnectDevice(Quasi97.enumDevice.MEDIUM_POWER)
                    End With
                End If

            Else
                ' Outside a test run the same channel and side-change calculation is done, but no
                ' QST head data or device connection is touched. HeadChannel is computed here but
                ' not used afterwards.
                If objTester.PrbBothChannels = True Then
                    If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                        TargetCoord = DieVect.Y

                        StepSign = Math.Sign(TargetCoord - objProber.CurDieVector.Y)

                        If objWaferDesc.Blocks(Block).About.ColPitch > 0 Then
                            HeadChannel = TargetCoord Mod 2
                        Else
                            HeadChannel = (TargetCoord + 1) Mod 2
                        End If
                        If objProber.CurDieVector.X <> DieVect.X Then bOtherAxisMoved = True
                    Else
                        TargetCoord = DieVect.X

                        StepSign = Math.Sign(TargetCoord - objProber.CurDieVector.X)

                        If objWaferDesc.Blocks(Block).About.RowPitch > 0 Then
                            HeadChannel = TargetCoord Mod 2
                        Else
                            HeadChannel = (TargetCoord + 1) Mod 2
                        End If
                        If objProber.CurDieVector.Y <> DieVect.Y Then bOtherAxisMoved = True
                    End If
                    If (TargetCoord Mod 2 <> 0 And StepSign = 1) Or _
                    TargetCoord Mod 2 = 0 And StepSign = -1 Then
                        If bOtherAxisMoved = False Then PrbChangeSide = True
                    End If
                Else
                    HeadChannel = objTester.ChToProbe
                End If

                '****************************************************************************************
                'Move to the next staggered position
                '****************************************************************************************

                'bOtherAxisMoved=True if the X or Y positions changes
                objProber.CurrentBlock = Block
                ' A False result covers both already being at the target and a failed move, so the
                ' message names both.
                bMoved = objProber.MoveToSliderXYinBlockDualChan(DieVect, PrbChangeSide)
                If bMoved Then
                    _sbar_Panel1.Text = "Move to Device Completed"
                End If
                If Not bMoved Then _sbar_Panel1.Text = "At Target Location, or Could Not Move To Location{Location May Be Out of Probe Area}"


            End If
            ' Runs after every path except the early exits for missing heads, so the combo and
            ' row/column boxes follow the new position.
            RefreshCurBlockRowCol()

        Catch ex As System.Exception
            ExceptionHandler("GoToSlider", ex, ErrModId)
        End Try
    End Sub


    ''' <summary>
    ''' An empty sFile prompts for a file. Because sFile is ByRef, the caller's variable receives
    ''' the chosen path. It returns True only when binding and loading finish; a cancelled dialog or
    ''' an exception leaves it False.
    ''' </summary>
    Function OpenWaferSetup(Optional ByRef sFile As String = "") As Boolean

        Dim CMDLG As OpenFileDialog

        OpenWaferSetup = False
        Try
            If sFile = "" Then
                CMDLG = New OpenFileDialog()
                CMDLG.RestoreDirectory = False
                CMDLG.RestoreDirectory = False
                CMDLG.Title = "Open"
                CMDLG.Filter = "Wafer Type Files (*.mdb)|*.mdb"

                CMDLG.ShowDialog()
                If Len(CMDLG.FileName) = 0 Then
                    OpenWaferSetup = False
                    Exit Function
                End If
                sFile = CMDLG.FileName
                CMDLG = Nothing
            End If

            ' The current wafer description instance is rebound to the new file, unlike the
            ' new-setup path, which builds a new instance first.
            objWaferDesc.SetDBase(sFile)
            objTester.WaferSetupFile = sFile ' moved from SetDBase() of clsWaferDesc
            objWaferDesc.RestoreParameters(-1)
            objTester.StoreParameters()
            OpenWaferSetup = True

        Catch ex As System.Exception
            ExceptionHandler("OpenWaferSetup", ex, ErrModId)
        End Try

    End Function

    ''' <summary>
    ''' Both the click and the double-click force the form visible. Because ToggleForm is called
    ''' with ForceShow, a double-click that also raises Click still just shows it.
    ''' </summary>
    Private Sub NID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NID.Click
        ToggleForm(True)


    End Sub

    Private Sub NID_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NID.MouseDoubleClick
        ToggleForm(True)
    End Sub

    Private Sub ChkBxCameraLed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkBxCameraLed.CheckedChanged
        ' The checkbox state is passed straight to LED power: checked turns it on, unchecked turns
        ' it off.
        If ChkBxCameraLed.Checked Then
            Call TurnOnOffLedPower(True)
        Else
            Call TurnOnOffLedPower(False)
        End If
    End Sub

    Private Sub BtnEndLot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEndLot.Click
        ' The lot-end request is passed the status bar panel along with it.
        objProber.LotEndRequest(_sbar_Panel1)
    End Sub

    Private Sub cmbMoveToBlock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMoveToBlock.SelectedIndexChanged
        ' Added because this is the box with the longest text
        If cmbMoveToBlock.SelectedIndex <> -1 Then
            ToolTip1.SetToolTip(Me.cmbMoveToBlock, CStr(cmbMoveToBlock.Items(cmbMoveToBlock.SelectedIndex)))
        End If
    End Sub
End Class
