' Shows the operator a snapshot of prober state, refreshed when the form loads and when the update
' button is clicked. Both paths call UpdateOperatorStatus, which queries objProber in a fixed
' order and writes each answer into a label. Any exception is passed to ExceptionHandler with this
' form's prefix, and the wait cursor is always reset at the end.
Imports SolbeZa.ModMain

Friend Class FrmProberInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix passed to ExceptionHandler so error reports name this form.
    ''' </summary>
    Private Const ErrModId As String = "frmProberInterface: "

    Private Sub CmdUpdateStatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdUpdateStatus.Click

        UpdateOperatorStatus()

    End Sub

    Private Sub FrmProberInterface_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            UpdateOperatorStatus()

        Catch ex As Exception

            ExceptionHandler("Load", ex, ErrModId)

        End Try
    End Sub

    Sub UpdateOperatorStatus()

        Dim strProberRequest As String = ""
        Dim strCassetteStatus As String = ""
        Dim strCassetteStatusTemp() As String
        Dim bytCassette As Short
        Dim bytWaferNum As Short
        Dim wafID As String = ""
        Dim strDeviceParamList As String = ""
        Dim strGross As String = ""
        Dim strYield As String = ""
        Dim strWaferStatus As String = ""
        Try
            objProber.HandleUnproccessedSRQs()

            ' Background switches to one OLE system color while the refresh runs. It is set back
            ' only at the end of the Try block, so after an exception it keeps this color.
            Me.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000018)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' The DevParamList fields read further down are accessed after this call.
            objProber.GetDeviceParameters(strDeviceParamList)

            strProberRequest = objProber.GetProberError(True, True)
            If strProberRequest = "" Then
                strProberRequest = "No Request"
            End If
            LblProbMsg.Text = "Prober Request:  " & strProberRequest

            LblProbStat.Text = "Prober Status:  " & objProber.GetProberStatus()

            objProber.GetCassetteStatus(strCassetteStatus, True)
            If strCassetteStatus <> "" Then
                ' Takes the second ';'-separated field and splits it on '|'. For "x;a|b|c|d|e",
                ' entries 3 and 4 are "d" and "e", shown as cassettes 1 and 2. A string without
                ' ';' or with fewer than five fields throws and ends the refresh.
                strCassetteStatusTemp = Split(Split(strCassetteStatus, ";")(1), "|")
            Else
                ' Five empty entries keep indexes 3 and 4 valid when no status came back.
                ReDim strCassetteStatusTemp(4)
                strCassetteStatusTemp(0) = ""
                strCassetteStatusTemp(1) = ""
                strCassetteStatusTemp(2) = ""
                strCassetteStatusTemp(3) = ""
                strCassetteStatusTemp(4) = ""
            End If

            LblCstStat.Text = "Cassette Status: " & "Cst # 1: " & strCassetteStatusTemp(3) & "  |  Cst # 2: " & strCassetteStatusTemp(4)

            objProber.GetWaferID(wafID)

            Call objProber.WaferNumberRequest(bytCassette, bytWaferNum)

            LblWafID.Text = "Current Wafer ID:  " & wafID & "  ***   From "

            ' Cassette numbers 5 and 6 are shown as the inspection tray; any other value is shown
            ' as a cassette and slot.
            If bytCassette = 5 Or bytCassette = 6 Then
                LblWafID.Text = LblWafID.Text & "Inspection Tray"
            Else
                LblWafID.Text = LblWafID.Text & "Cst # " & bytCassette & " Slot # " & bytWaferNum
            End If


            LblDevicename.Text = "Device Name:  " & objProber.DevParamList.WaferName(0)
            LblWafSize.Text = "Wafer Size:  " & objProber.DevParamList.WaferSize(0)
            LblFlatDirection.Text = "Flat Dir:  " & objProber.DevParamList.FlatOrientationAngle(0)
            LblChuckTemp.Text = "Chuck Temp:  " & objProber.GetWaferTemp()

            Call objProber.YieldDataRequest(strYield)
            Call objProber.GrossValueRequest(strGross)
            Call objProber.GetWaferStatus(strWaferStatus)

            ' Called again with False, overwriting strCassetteStatus. Only characters 3–4 are
            ' shown as the remaining count, so "AB07..." shows "07".
            objProber.GetCassetteStatus(strCassetteStatus, False)

            LblYield.Text = "Yield:  " & strYield
            LblGross.Text = "Gross:  " & strGross

            LblFinished.Text = "Finished:  -----------"
            LblRemaining.Text = "Remaining:  " & Mid(strCassetteStatus, 3, 2)
            LblTotal.Text = "Total:  -----------"
            LblLot.Text = "Lot #:  -----------"

            ' Reuses the array for the wafer status split on '.'. Parts 0 and 1 become cassettes 1
            ' and 2, so a status with no '.' throws.
            strCassetteStatusTemp = Split(strWaferStatus, ".")
            LblCassetteStatus.Text = "Cassette Status:  " & vbCrLf & "     Cst # 1:  " & strCassetteStatusTemp(0) & vbCrLf & "     Cst # 2:  " & strCassetteStatusTemp(1)
            LblTrayStatus.Text = "Tray Status:  -----------"
            LblITrayStatus.Text = "Inspection Tray Status:  -----------"
            LblZpos.Text = "Z-Position:  " & objProber.ReadZPos


            Me.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)

        Catch ex As Exception

            ExceptionHandler("UpdateOperatorStatus", ex, ErrModId)

        Finally

            ' Restores the cursor whether or not the refresh succeeded.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End Try
    End Sub

End Class
