''' <summary>
''' The add-in's own forms and video switch, driven through their buttons against the stand-in
''' prober at the shipped GPIB address.
''' </summary>
<TestFixture>
Public Class FormsTests

    ''' <summary>
    ''' Each test gets a new host object. Its message boxes answer Ok and record their text in
    ''' Messages, so the assertions that Messages is empty start from nothing. The prober is
    ''' connected at GPIB address 5, which the Diagnostics test later finds among the listeners.
    ''' </summary>
    <SetUp>
    Public Sub Setup()
        ModMain.QST = New Quasi97.Application With {.MsgBoxAnswer = MsgBoxResult.Ok}
        ModMain.objProber.Connect(5)
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' This undoes what tests leave on the shared module-level objects: broken bar mode is
        ' switched off and the video is terminated. Dropping QST means the next Setup builds a
        ' fresh host.
        ModMain.gfrmMain.chkBrokenBar.Checked = False
        ModMain.objVideo.Terminate()
        ModMain.QST = Nothing
    End Sub

    <Test>
    Public Sub SetPt1ThenSetPt2_GiveThePitchFromTheProberPositions()
        Dim x1, y1, x2, y2 As Single
        ' Pending service requests are handled before Start, the same order ProberTests.Setup
        ' uses, and Start must return True before any position is read.
        ModMain.objProber.HandleUnproccessedSRQs()
        Assert.That(ModMain.objProber.Start(), Iz.True)
        ' Five sliders span four gaps between point 1 and point 2, which is why the expected
        ' pitches below divide the distance by 4.
        ModMain.objProber.BrokenBarNumSliders = 5
        ' The position is read before the click because SetPt1 takes the stage's current position.
        ' The form shows X and the prober stores Y, each after CInt rounding, as the two asserts
        ' require.
        ModMain.objProber.GetXYCoordinates(x1, y1)
        Click(ModMain.gfrmMain.cmdSetPt1)
        Assert.That(ModMain.gfrmMain.txtSetPtX1.Text, Iz.EqualTo(CStr(CInt(x1))))
        Assert.That(ModMain.objProber.BarSetPt1Y, Iz.EqualTo(CInt(y1)))

        ' The stage is moved so point 2 differs from point 1, and x2 is asserted to differ so the
        ' pitch cannot come out as zero by accident.
        ModMain.objProber.GoToAbsolutePosition(4000, -2000)
        ModMain.objProber.GetXYCoordinates(x2, y2)
        Assert.That(x2, Iz.Not.EqualTo(x1))
        Click(ModMain.gfrmMain.cmdSetPt2)
        ' Point 2 is used unrounded but point 1 is rounded. For example, x1 = 1000.4 and x2 = 4000
        ' give (4000 - 1000) / 4 = 750. The 0.01 tolerance absorbs Single arithmetic.
        Assert.That(ModMain.objProber.BrokenBarXPitch, Iz.EqualTo((x2 - CInt(x1)) / 4).Within(0.01))
        Assert.That(ModMain.objProber.BrokenBarYPitch, Iz.EqualTo((y2 - CInt(y1)) / 4).Within(0.01))
        ' The pitch box must show exactly CStr of the stored X pitch, not a separately formatted
        ' value.
        Assert.That(ModMain.gfrmMain.txtXSliderBarPitch.Text, Iz.EqualTo(CStr(ModMain.objProber.BrokenBarXPitch)))
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub ABlankArcRadius_IsReportedAndKeepsTheRadius()
        ' The handler runs on focus loss, so the protected OnLeave is raised after the box is
        ' blanked. The blank must produce a message naming txtArcRadius, and the earlier 700 must
        ' survive.
        ModMain.objProber.BrokenBarRadius = 700
        ModMain.gfrmMain.txtArcRadius.Text = ""
        Raise(ModMain.gfrmMain.txtArcRadius, "OnLeave", EventArgs.Empty)
        Assert.That(ModMain.objProber.BrokenBarRadius, Iz.EqualTo(700))
        Assert.That(ModMain.QST.Messages, Has.Some.Contains("txtArcRadius"))
    End Sub

    <Test>
    Public Sub SetPt2WithOneSlider_LeavesThePitch()
        ' With one slider there are no gaps between point 1 and point 2, so SetPt2 must leave the
        ' stored pitch of 123 untouched instead of recomputing it.
        ModMain.objProber.BrokenBarNumSliders = 1
        ModMain.objProber.BrokenBarXPitch = 123
        Click(ModMain.gfrmMain.cmdSetPt2)
        Assert.That(ModMain.objProber.BrokenBarXPitch, Iz.EqualTo(123))
    End Sub

    <Test>
    Public Sub BarSetupEntry_ChangesDieXYPositionOfAnArcBlock()
        ' The block has 5 rows with 1000 row pitch and 500 column pitch. It becomes the only block
        ' of a new wafer description, so CurrentBlock 0 selects it.
        Dim blk As New clsBlock With {.About = New clsBlockInfo With {.Rows = 5, .RowPitch = 1000, .ColPitch = 500}}
        Dim before, after As PointF
        ModMain.objWaferDesc = New clsWaferDesc With {.Blocks = {blk}}
        ' The bar setup form is disposed and the parameter list emptied, so the check below builds
        ' the grid anew. The test then expects exactly one parameter entry.
        ModMain.gfrmBarSetup.Dispose()
        ModMain.objTester.BarSetupParams.Clear()
        ' Both step directions are fixed at 1 so the die positions compared below do not depend on
        ' values left by earlier tests.
        ModMain.ProbeStepXDirection = 1
        ModMain.ProbeStepYDirection = 1
        ModMain.objProber.CurrentBlock = 0
        ' CheckedChanged only fires on a change, so the box is cleared first to make sure setting
        ' True raises it and opens the bar setup.
        ModMain.gfrmMain.chkBrokenBar.Checked = False
        ModMain.gfrmMain.chkBrokenBar.Checked = True
        ' This is the position of die (2, 0) before any arc values are entered in the grid.
        blk.DieXYPosition(New Point(2, 0), before)

        With ModMain.gfrmBarSetup.grdBarSetup.Rows(0)
            ' Radius and pitch are entered as Single values, typed into the first grid row as the
            ' user would.
            .Cells("Radius").Value = 50000.0F
            .Cells("Pitch").Value = 1000.0F
            ' An arc whose centre die is not given yet still has a position.
            blk.DieXYPosition(New Point(2, 0), after)
            ' Die locations are entered as "x;y" text. After the end location is set, the part
            ' radius must read 50000 and die (2, 0) must have moved.
            .Cells("CenterDieLocation").Value = "2000;0"
            .Cells("EndDieLocation").Value = "4000;0"
        End With
        blk.DieXYPosition(New Point(2, 0), after)

        Assert.That(ModMain.objTester.BarSetupParams.Count, Iz.EqualTo(1))
        Assert.That(ModMain.objProber.PartRadius, Iz.EqualTo(50000))
        Assert.That(after, Iz.Not.EqualTo(before))
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub Diagnostics_ShowsProberValuesAndCommandReply()
        ' The menu handler is called directly with no sender, which opens the diagnostics form
        ' into gFrmDiag.
        ModMain.gfrmMain.mnuDiagnostics_Click(Nothing, EventArgs.Empty)
        With ModMain.gFrmDiag
            Assert.That(.TxtProberID.Text, Iz.Not.Empty.And.EqualTo(ModMain.objProber.GetProberID()))
            Assert.That(.TxtMotorX.Text, Iz.EqualTo(CStr(ModMain.objProber.ReadXYMotorPos.X)))
            ' The listener list holds address "5" as text, matching the Connect(5) in Setup.
            Assert.That(.LstListeners.Items, Has.Member("5"))
            ' Command "B" goes out through the Send button, and the reply box must contain the
            ' same ID that GetProberID returns.
            .TxtCommand.Text = "B"
            Click(.CmdSend)
            Assert.That(.TxtReply.Text, Does.Contain(ModMain.objProber.GetProberID()))
        End With
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub ProbeCardChange_ShowsTheAlignmentResult()
        Dim raw As String = ""
        ' The raw alignment result is fetched separately after the click, so the list contents can
        ' be rebuilt from it in the asserts.
        Click(ModMain.gfrmPCAlign.BtnProbeCardChange)
        ModMain.objProber.GetProbeCardAllignResult(raw)
        With ModMain.gfrmProbeCardChange.LstResult.Items
            ' Twenty-one list lines are expected. Mid is 1-based, so item 0 is the label plus
            ' characters 1 to 16, and item 7 is the label plus characters 42 to 49, implicitly
            ' converted by the division by 10.
            Assert.That(.Count, Iz.EqualTo(21))
            Assert.That(.Item(0), Iz.EqualTo("DeviceName:  " & Mid(raw, 1, 16)))
            Assert.That(.Item(7), Iz.EqualTo("CardCenterX:  " & CStr(Mid(raw, 42, 8) / 10)))
        End With
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub ApplyLayout_NumbersTheSitesDownEachColumnAtEveryApply()
        ' The menu handler opens the probe card layout form into gfrmProbeCard.
        ModMain.gfrmMain.mnuProbeCardLayout_Click(Nothing, EventArgs.Empty)
        With ModMain.gfrmProbeCard
            ' Sites are numbered from 0 down each column. A 2 x 3 layout gives C1 = 0, 1 and C2 =
            ' 2, 3 and C3 = 4, 5, so row 1 of C1 is "1" and row 0 of C3 is "4".
            .TxtNumRows.Text = "2"
            .TxtNumCols.Text = "3"
            Click(.CmdApplyLayout)
            ' The grid's DataSource is late-bound into a DataTable, and its rows must match the
            ' row count typed in.
            Dim t As DataTable = .grdProbeLayout.DataSource
            Assert.That(t.Rows.Count, Iz.EqualTo(2))
            Assert.That(.grdProbeLayout.Columns.Count, Iz.EqualTo(3))
            Assert.That(t.Rows(1)("C1"), Iz.EqualTo("1"))
            Assert.That(t.Rows(0)("C3"), Iz.EqualTo("4"))
            ' A second apply shows its own layout in the grid.
            .TxtNumRows.Text = "3"
            .TxtNumCols.Text = "2"
            Click(.CmdApplyLayout)
            ' A 3 x 2 layout must replace the three columns of the first apply. C2 then holds 3,
            ' 4, 5, so rows 0 and 2 read "3" and "5".
            Assert.That(.grdProbeLayout.Columns.Count, Iz.EqualTo(2))
            ' The grid indexer takes the column first and the row second, so the C2 column's index
            ' is looked up by name.
            Dim c2 As Integer = .grdProbeLayout.Columns("C2").Index
            Assert.That(.grdProbeLayout(c2, 0).Value, Iz.EqualTo("3"))
            Assert.That(.grdProbeLayout(c2, 2).Value, Iz.EqualTo("5"))
            ' A blank column count must produce a message containing "cannot equal 0".
            .TxtNumCols.Text = ""
            Click(.CmdApplyLayout)
            Assert.That(ModMain.QST.Messages, Has.Some.Contains("cannot equal 0"))
        End With
    End Sub

    <Test>
    Public Sub ZupOnAHotChuck_AsksWhetherTheCardWasAlignedAtThatTemperature()
        ' The temperature question is answered No. The chuck goes to 80, and Finally puts it back
        ' to 25 even if the click throws, so later tests read their usual temperature.
        ModMain.QST.MsgBoxAnswer = MsgBoxResult.No
        ModMain.objProber.SetWaferTemp(80)
        Try
            Click(ModMain.gfrmMain.cmdProbe)
        Finally
            ModMain.objProber.SetWaferTemp(25)
        End Try
        ' The question must include the chuck temperature of 80 at its start.
        Assert.That(ModMain.QST.Messages, Has.Some.StartsWith("Did you align probecard at temperature 80"))
    End Sub

    <Test>
    Public Sub BrokenBarMode_ShowsItsFrameInFrontWithTheStoredSliderCount()
        ' Broken bar mode is stored off with 50 sliders, and the main form is rebuilt, so Show
        ' must load the stored slider count into the box.
        ModMain.objProber.BrokenBar = False
        ModMain.objProber.BrokenBarNumSliders = 50
        ModMain.gfrmMain.Dispose()
        ModMain.gfrmMain = New frmMain
        With ModMain.gfrmMain
            .Show()
            Assert.That(.txtSlidersNumber.Text, Iz.EqualTo("50"))
            ' In a Controls collection a lower child index is nearer the front. Checking the box
            ' must bring the broken bar frame in front of the wafer movement frame.
            .chkBrokenBar.Checked = True
            Assert.That(.Controls.GetChildIndex(.fmeBrokenBar), Iz.LessThan(.Controls.GetChildIndex(.fmeWaferMovement)))
        End With
    End Sub

    <Test>
    Public Sub ProbeCardAlign_UpAndDownSetTheFrontEndBoard()
        ' The add-in is started through its host entry points before the align form is shown.
        StartAddIn()
        GShowForm(ModMain.gfrmPCAlign, GetType(frmProbeCardAlign))
        With ModMain.QST.Barx2G3Parameters
            ' Index 1 must give slider type 1 with mux address 0, and index 2 the reverse. The S
            ' suffix makes the expected arrays Short, matching the two parameters.
            ModMain.gfrmPCAlign.cmbUPDown.SelectedIndex = 1
            Assert.That({ .SliderType, .MuxAddr}, Iz.EqualTo({1S, 0S}))
            ModMain.gfrmPCAlign.cmbUPDown.SelectedIndex = 2
            Assert.That({ .SliderType, .MuxAddr}, Iz.EqualTo({0S, 1S}))
        End With
    End Sub

    <Test>
    Public Sub TesterOptions_ShowsTheStoredPreProbeDelayAndReportsABlankAddress()
        ' The values are stored first and the options form is then disposed, so GShowForm creates
        ' it anew and loads 250 into the delay box.
        ModMain.objTester.preprobedelay = 250
        ModMain.objTester.GPIBaddress = 5
        ModMain.gfrmTesterOpt.Dispose()
        GShowForm(ModMain.gfrmTesterOpt, GetType(frmTesterOptions))
        Assert.That(ModMain.gfrmTesterOpt.txtDelaymS.Text, Iz.EqualTo("250"))
        ' A blank address must be reported with a message naming the box, and the stored address 5
        ' must be kept.
        ModMain.gfrmTesterOpt.txtGPIBAddress.Text = ""
        Raise(ModMain.gfrmTesterOpt.txtGPIBAddress, "OnLeave", EventArgs.Empty)
        Assert.That(ModMain.objTester.GPIBaddress, Iz.EqualTo(5))
        Assert.That(ModMain.QST.Messages, Has.Some.Contains("txtGPIBAddress"))
    End Sub

    <Test>
    Public Sub VideoSwitch_WithTheOption_ShowsAndHidesTheScreen()
        ' The video option is registered under "AlignVideo" by StartAddIn. The switch is cleared
        ' first so that setting it True below is a change.
        StartAddIn()
        ModMain.gfrmMain.cmdVideo.Checked = False
        ' The option is held as Object, so ScreenWindow and ControlWindow are reached late-bound.
        Dim opt As Object = ModMain.QST.HOptionManager.GetPointerByFunction("AlignVideo")
        ModMain.gfrmMain.cmdVideo.Checked = True
        Assert.That(opt.ScreenWindow.Visible, Iz.True)
        ModMain.gfrmMain.cmdVideo.Checked = False
        Assert.That(opt.ScreenWindow.Visible, Iz.False)
        ModMain.objVideo.ShowControlWindow()
        Assert.That(opt.ControlWindow.Visible, Iz.True)
    End Sub

    <Test>
    Public Sub VideoSwitch_WithoutTheOption_DoesNothing()
        ' The video is terminated first, so toggling the switch and asking for the control window
        ' run with no option behind them and must raise no message.
        ModMain.objVideo.Terminate()
        ' Negating the current state guarantees the check actually changes, whichever state it was
        ' in.
        ModMain.gfrmMain.cmdVideo.Checked = Not ModMain.gfrmMain.cmdVideo.Checked
        ModMain.objVideo.ShowControlWindow()
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub ProbeCardAlign_XStepsMoveTheStageAndBack_ABlankStepOrTargetIsReported()
        Dim x0, y0 As Single
        ModMain.objProber.HandleUnproccessedSRQs()
        Assert.That(ModMain.objProber.Start(), Iz.True)
        ModMain.objProber.GetXYCoordinates(x0, y0)
        GShowForm(ModMain.gfrmPCAlign, GetType(frmProbeCardAlign))
        With ModMain.gfrmPCAlign
            ' A 500 step in one direction and then the other must bring X back to x0 and leave Y
            ' at y0. The test allows either sign for the first move and a 0.5 tolerance.
            .txtXStep.Text = "500"
            Click(._CmdMoveX_0)
            Assert.That(Math.Abs(CSng(.txtXPos.Text) - x0), Iz.EqualTo(500).Within(0.5))
            Click(._CmdMoveX_1)
            Assert.That(CSng(.txtXPos.Text), Iz.EqualTo(x0).Within(0.5))
            Assert.That(CSng(.txtYPos.Text), Iz.EqualTo(y0).Within(0.5))
            Assert.That(ModMain.QST.Messages, Iz.Empty)
            ' A blank Y step and a blank goto X must each produce their own message, naming
            ' CmdMoveY and BtnGoto.
            .txtYStep.Text = ""
            Click(._CmdMoveY_0)
            .TxtGotoX.Text = ""
            Click(.BtnGoto)
            Assert.That(ModMain.QST.Messages, Has.Some.Contains("CmdMoveY").And.Some.Contains("BtnGoto"))
        End With
    End Sub

    <Test>
    Public Sub ProbeTipClean_CleansAtTheTouchdownCountOnlyWhenOnInTests()
        With ModMain.objProber
            .HandleUnproccessedSRQs()
            ' Cleaning is set for every 2 touchdowns, with the count already at 1. The first call
            ' is made with in-test cleaning off, so the count reaches 2 and no clean is reported.
            ' The second call, with it on, returns True and resets the count to 0.
            .ProbeTipCleanEnabled = True
            .ProbeTipCleanOnTouchdowns = True
            .ProbeTipCleanEveryNTouchdowns = 2
            .ProbeTipCleanType = ClsDRAVOFENProberUF300.PTCleanTypes.ctBrush
            .ProbeTipCleanTouchdownCount = 1
            Try
                .ProbeTipCleanEnabledInTests = False
                Assert.That(.IncProbeTipCleanCounter(True), Iz.False)
                Assert.That(.ProbeTipCleanTouchdownCount, Iz.EqualTo(2))
                .ProbeTipCleanEnabledInTests = True
                Assert.That(.IncProbeTipCleanCounter(True), Iz.True)
                Assert.That(.ProbeTipCleanTouchdownCount, Iz.EqualTo(0))
                Assert.That(ModMain.QST.Messages, Iz.Empty)
            Finally
                ' Finally switches both cleaning flags off, so probing in later tests never
                ' triggers a clean.
                .ProbeTipCleanEnabled = False
                .ProbeTipCleanEnabledInTests = False
            End Try
        End With
    End Sub
End Class
