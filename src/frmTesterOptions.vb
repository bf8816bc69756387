' The form edits tester and prober settings held on the shared objTester object. On load it copies
' each setting into its control, and most change, click or leave handlers write the new value
' straight back, so objTester reflects an edit as soon as it is made. StoreParameters is called
' when the form closes. Grouped check boxes and radio buttons are gathered into arrays in Load,
' and handlers find the sender's position in those arrays, which becomes the bit number or option
' number stored. Most handlers pass parse or call failures to ExceptionHandler with a handler name
' and this module's prefix.
Option Strict Off
Option Explicit On
Friend Class frmTesterOptions
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed as the module argument to every ExceptionHandler call so that reports name this form.
    ''' </summary>
    Private Const ErrModId As String = "frmTesterOptions: "
	
	''' <summary>
	''' These control arrays are built in Load. The order of controls in each array defines the
	''' index that the handlers store.
	''' </summary>
	Public OptMagnetOverheatOptions() As System.Windows.Forms.RadioButton
	Public chkAutoLogChange() As System.Windows.Forms.CheckBox
    Public chkCH1() As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Each box owns one bit of the AutoLogChange mask, and its array position is the bit number.
    ''' For example, with a mask of 7, unchecking box 2 gives 7 And Not 4 = 3. Checking box 3 then
    ''' gives 3 Or 8 = 11.
    ''' </summary>
    Private Sub chkAutoLogChange_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkAutoLogChange_0.CheckedChanged, _chkAutoLogChange_1.CheckedChanged, _chkAutoLogChange_2.CheckedChanged, _chkAutoLogChange_3.CheckedChanged, _chkAutoLogChange_4.CheckedChanged
        Dim Index As Integer = Array.IndexOf(chkAutoLogChange, eventSender)
        If chkAutoLogChange(Index).Checked = False Then
            objTester.AutoLogChange = objTester.AutoLogChange And (Not (1 << Index))
        Else
            objTester.AutoLogChange = objTester.AutoLogChange Or (1 << Index)
        End If

    End Sub

    ''' <summary>
    ''' Both-channel probing is set only when both channels are mapped. If exactly one is mapped,
    ''' ChToProbe moves to it. If neither is mapped, ChToProbe keeps its previous value.
    ''' </summary>
    Private Sub chkCH1_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkCH1_0.CheckedChanged, _chkCH1_1.CheckedChanged

        Dim Index As Integer = Array.IndexOf(chkCH1, eventSender)
        Try
            Select Case Index
                Case 0
                    objTester.MapHeadsToCH0 = chkCH1(Index).Checked
                Case 1
                    objTester.MapHeadsToCH1 = chkCH1(Index).Checked
            End Select
            objTester.PrbBothChannels = objTester.MapHeadsToCH0 And objTester.MapHeadsToCH1
            If objTester.PrbBothChannels = False Then
                If objTester.MapHeadsToCH0 = True Then
                    objTester.ChToProbe = 0
                Else
                    If objTester.MapHeadsToCH1 = True Then
                        objTester.ChToProbe = 1
                    End If
                End If
            End If
            ' Called after every mapping change with all three arguments -1, including the changes
            ' made when Load sets these boxes.
            objProber.EnableHeads(-1, -1, -1)
        Catch ex As Exception
            ExceptionHandler("chkCH1", ex, ErrModId)
        End Try
    End Sub

    Private Sub ChkLightPoleAlert_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkLightPoleAlert.CheckedChanged
        objTester.UseProberLightPoleToAlert = ChkLightPoleAlert.Checked
    End Sub

    ''' <summary>
    ''' The setting is stored even though the message calls the feature obsolete. The message
    ''' appears whenever the box becomes checked, including during Load when the stored value is
    ''' true.
    ''' </summary>
    Private Sub ChkMagnetOverheat_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMagnetOverheat.CheckedChanged
        objTester.CheckForMagnetOverheat = ChkMagnetOverheat.Checked
        If (objTester.CheckForMagnetOverheat = True) Then
            Call gUserMSGBox("This feature is obsolete. Similar feature can be found in 'Magnet Overheat' under Production test configuration menu.", MsgBoxStyle.OkOnly, "SolbeZa")
        End If
    End Sub

    Private Sub chkPreProbe_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPreProbe.CheckedChanged
        objTester.PreProbe = Me.chkPreProbe.Checked
    End Sub

    ''' <summary>
    ''' SelectedIndexChanged below does the same work inside a Try. A selection change can therefore
    ''' run both handlers and call SetProberStepDirections twice. This copy has no error handling.
    ''' </summary>
    Private Sub CmbStepping_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbStepping.TextChanged
        objTester.ProberStepMode = Me.CmbStepping.SelectedIndex
        Call SetProberStepDirections(objTester.ProberStepMode)
    End Sub

    Private Sub cmdCloseForm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCloseForm.Click
        Try
            Me.Close()
        Catch ex As Exception
            ExceptionHandler("cmdCloseForm", ex, ErrModId)
        End Try
    End Sub

    Private Sub cmdConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConnect.Click
        Try
            ' Short.Parse throws on empty, non-numeric or out-of-range text, such as 40000. In
            ' that case Connect is not attempted and GPIBaddress keeps its old value.
            objTester.GPIBaddress = Short.Parse(txtGPIBAddress.Text)
            objProber.Connect(objTester.GPIBaddress)
        Catch ex As Exception
            ExceptionHandler("cmdConnect", ex, ErrModId)
        End Try
    End Sub

    Private Sub cmdVideoControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVideoControl.Click
        Try
            objVideo.ShowControlWindow()
        Catch ex As Exception
            ExceptionHandler("cmdVideoControl", ex, ErrModId)
        End Try
    End Sub

    Private Sub frmTesterOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' The arrays must exist before the controls are loaded below. Setting Checked raises
            ' the handlers, and they look up their sender in these arrays.
            OptMagnetOverheatOptions = New System.Windows.Forms.RadioButton() {Me._OptMagnetOverheatOptions_0, Me._OptMagnetOverheatOptions_1}
            Me.chkAutoLogChange = New System.Windows.Forms.CheckBox() {Me._chkAutoLogChange_0, Me._chkAutoLogChange_1, Me._chkAutoLogChange_2, Me._chkAutoLogChange_3, Me._chkAutoLogChange_4}
            Me.chkCH1 = New System.Windows.Forms.CheckBox() {Me._chkCH1_0, Me._chkCH1_1}
            Me.chkPreProbe.Checked = objTester.PreProbe
            Me.txtPreprobeYOffset.Text = CStr(objTester.preprobeYOffset)
            Me.txtPreprobeXOffset.Text = CStr(objTester.preprobeXOffset)
            Me.txtDelaymS.Text = CStr(objTester.preprobedelay)
            Me.TxtProbeTimes.Text = CStr(objTester.PreProbeNumberofTimes)
            Me.txtWaferSetupFile.Text = objTester.WaferSetupFile
            Me.txtVideoDriver.Text = objTester.VideoDriver
            ' Each assignment can raise chkCH1_checkedchanged, which writes the value back and
            ' calls EnableHeads.
            Me.chkCH1(0).Checked = objTester.MapHeadsToCH0
            Me.chkCH1(1).Checked = objTester.MapHeadsToCH1
            Me.txtGPIBAddress.Text = CStr(objTester.GPIBaddress)
            ChkLightPoleAlert.Checked = objTester.UseProberLightPoleToAlert
            ChkBxTemperaturWarn.Checked = objTester.DisableTemperatureWarning
            ChkMagnetOverheat.Checked = objTester.CheckForMagnetOverheat
            TxtMagnetResThreshold.Text = CStr(objTester.MagnetOverheatResThreshold)
            TxtMagnetResDelay.Text = CStr(objTester.MagnetOverheatDelayTime)
            TxtMagnetResThresholdPct.Text = CStr(objTester.MagnetOverheatThresholdPct)
            ' MagnetOverheatAction is used directly as an index, so it must be 0 or 1. Any other
            ' value throws, and the exception skips the auto-log boxes and the stepping mode
            ' below.
            Me.OptMagnetOverheatOptions(objTester.MagnetOverheatAction).Checked = True
            Dim i As Int16
            For i = 0 To Me.chkAutoLogChange.Length - 1
                ' With Option Strict Off, the Integer result converts to Boolean, and any nonzero
                ' value means checked. For example, a mask of 5 with i = 2 gives 5 And 4 = 4,
                ' which is True.
                Me.chkAutoLogChange(i).Checked = objTester.AutoLogChange And (1 << i)
            Next i
            ' Setting the index raises the stepping handlers, so SetProberStepDirections runs
            ' during Load.
            CmbStepping.SelectedIndex = objTester.ProberStepMode
        Catch ex As Exception
            ExceptionHandler("Load", ex, ErrModId)
        End Try
    End Sub

    Private Sub frmTesterOptions_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' StoreParameters runs for every close reason. Cancel is written back unchanged, so
        ' closing is never stopped here.
        objTester.StoreParameters()
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub OptMagnetOverheatOptions_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptMagnetOverheatOptions_0.CheckedChanged, _OptMagnetOverheatOptions_1.CheckedChanged
        ' Switching options raises CheckedChanged on both the button turning off and the one
        ' turning on. Only the newly checked button writes its index.
        If CType(eventSender, System.Windows.Forms.RadioButton).Checked Then
            Dim Index As Integer = Array.IndexOf(OptMagnetOverheatOptions, eventSender)
            Try
                objTester.MagnetOverheatAction = Index
            Catch ex As Exception
                ExceptionHandler("optMagnetOverheat", ex, ErrModId)
            End Try
        End If
    End Sub

    Private Sub txtGPIBAddress_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtGPIBAddress.Leave
        Try
            ' Leaving the box stores the address without connecting. cmdConnect parses the text
            ' again before it connects.
            objTester.GPIBaddress = CShort(txtGPIBAddress.Text)
        Catch ex As Exception
            ExceptionHandler("txtGPIBAddress", ex, ErrModId)
        End Try
    End Sub

    Private Sub TxtMagnetResDelay_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMagnetResDelay.Leave
        Try
            ' Single.Parse uses the current culture. On failure, objTester keeps its previous
            ' value while the box still shows the typed text.
            objTester.MagnetOverheatDelayTime = Single.Parse(Me.TxtMagnetResDelay.Text)
        Catch ex As Exception
            ExceptionHandler("txtMagnetResDelay", ex, ErrModId)
        End Try
    End Sub

    Private Sub TxtMagnetResThreshold_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMagnetResThreshold.Leave
        Try
            objTester.MagnetOverheatResThreshold = Single.Parse(Me.TxtMagnetResThreshold.Text)
        Catch ex As Exception
            ExceptionHandler("txtMagnetResThreshold", ex, ErrModId)
        End Try
    End Sub

    Private Sub TxtMagnetResThresholdPct_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMagnetResThresholdPct.Leave
        Try
            objTester.MagnetOverheatThresholdPct = Single.Parse(Me.TxtMagnetResThresholdPct.Text)
        Catch ex As Exception
            ExceptionHandler("txtMagnetResThresholdPct", ex, ErrModId)
        End Try
    End Sub

    Private Sub txtPreprobeYOffset_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPreprobeYOffset.Leave
        Try
            objTester.preprobeYOffset = Single.Parse(Me.txtPreprobeYOffset.Text)
        Catch ex As Exception
            ExceptionHandler("txtPreProbeYOffset", ex, ErrModId)
        End Try

    End Sub

    Private Sub txtDelaymS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDelaymS.Leave
        Try
            objTester.preprobedelay = Single.Parse(Me.txtDelaymS.Text)
        Catch ex As Exception
            ExceptionHandler("txtDelayms", ex, ErrModId)
        End Try
    End Sub

    Private Sub txtPreprobeXOffset_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPreprobeXOffset.Leave
        Try
            objTester.preprobeXOffset = Single.Parse(Me.txtPreprobeXOffset.Text)
        Catch ex As Exception
            ExceptionHandler("txtPreprobeXOffset", ex, ErrModId)
        End Try

    End Sub

    Private Sub txtWaferSetupFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWaferSetupFile.Leave
        ' The value is read back so the box shows whatever the property kept after its setter ran.
        objTester.WaferSetupFile = txtWaferSetupFile.Text
        txtWaferSetupFile.Text = objTester.WaferSetupFile
    End Sub

    Private Sub TxtProbeTimes_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtProbeTimes.Leave
        Try
            ' Val reads only the leading numeric part, so "12abc" gives 12 and "abc" gives 0. CInt
            ' then rounds to even, so 2.5 becomes 2. A value too large for Integer throws and is
            ' reported.
            objTester.PreProbeNumberofTimes = CInt(Val(Me.TxtProbeTimes.Text))
        Catch ex As Exception
            ExceptionHandler("TxtProbeTimes_Leave", ex, ErrModId)
        End Try
    End Sub

    Private Sub CmbStepping_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbStepping.SelectedIndexChanged
        Try
            ' The handler name passed to ExceptionHandler below is the one that error reports will
            ' show for this control.
            objTester.ProberStepMode = Me.CmbStepping.SelectedIndex
            Call SetProberStepDirections(objTester.ProberStepMode)
        Catch ex As Exception
            ExceptionHandler("cmbDiesRange", ex, ErrModId)
        End Try
    End Sub

    Private Sub CmdMaganetLoopAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMaganetLoopAbort.Click
        ' This only raises the flag. Nothing here waits for the loop to stop or clears the flag
        ' afterwards.
        objTester.MagnetLoopAbort = True
    End Sub

    Private Sub ChkBxTemperaturWarn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkBxTemperaturWarn.CheckedChanged
        ' The box is loaded from DisableTemperatureWarning in Load, and checking it sets that
        ' property to True.
        objTester.DisableTemperatureWarning = ChkBxTemperaturWarn.Checked
    End Sub
End Class
