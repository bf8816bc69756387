''' <summary>
''' The prober class as the add-in uses it (start and stop, probing, temperature, wafer handling, the
''' interface form and the moves), connected with Connect at the shipped GPIB address, against the
''' stand-in prober. Each test leaves the prober with a wafer loaded and in the probe state, as it is
''' found.
''' </summary>
<TestFixture>
Public Class ProberTests

    ''' <summary>
    ''' Pending service requests are handled after connecting, so each test's first status check
    ''' sees only what the test itself causes.
    ''' </summary>
    <SetUp>
    Public Sub Setup()
        ModMain.QST = New Quasi97.Application With {.MsgBoxAnswer = MsgBoxResult.Ok}
        objProber.Connect(5)
        objProber.HandleUnproccessedSRQs()
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' This reconnects at address 5 because some tests here connect at 7 or with no address.
        objProber.Connect(5)
        ModMain.QST = Nothing
    End Sub

    <Test>
    Public Sub StartProbeUnprobeStop_FollowTheProberState()
        ' The touchdown count is saved so the test can check that a Probe(True) adds exactly one
        ' to it.
        Dim touchdowns As Integer = objProber.ProbeTipCleanTouchdownCount
        Assert.That(objProber.CheckIfProberInProbeState(), Iz.True)
        ' setFeducial must mark the reference die as acquired while the prober is in the probe
        ' state.
        objProber.setFeducial()
        Assert.That(objProber.RefDieAcquired, Iz.True)

        ' Probe(True) must make contact and Probe(False) must break it, each returning True.
        Assert.That(objProber.Probe(True), Iz.True)
        Assert.That(objProber.ProbeinContact, Iz.True)
        Assert.That(objProber.ProbeTipCleanTouchdownCount, Iz.EqualTo(touchdowns + 1))
        Assert.That(objProber.Probe(False), Iz.True)
        Assert.That(objProber.ProbeinContact, Iz.False)
        ' A Z step reports the height the prober then reads back.
        Dim z As Short
        ' MoveZ returns the read-back height through its ByRef Short argument, which must equal
        ' the 20 asked for.
        Assert.That(objProber.MoveZ(20, z), Iz.True)
        Assert.That(z, Iz.EqualTo(20))
        ' The status byte a command raises is what a serial poll gives, and a wafer start that
        ' takes one with no prober error succeeds.
        IBWrite("D" & objProber.EOString)
        ' A serial poll after writing "D" must give that letter's character code. A second write
        ' leaves another such status byte, and StartWaferTesting must succeed on it.
        Assert.That(IBRSP(), Iz.EqualTo(AscW("D"c)))
        IBWrite("D" & objProber.EOString)
        Assert.That(objProber.StartWaferTesting(), Iz.True)

        ' Probing is forced True so that StopProber clearing it can be seen. Start then has to
        ' bring the prober back to the probe state for the next test.
        objProber.Probing = True
        Assert.That(objProber.StopProber(), Iz.True)
        Assert.That(objProber.Probing, Iz.False)
        Assert.That(objProber.Start(), Iz.True)
        Assert.That(objProber.CheckIfProberInProbeState(), Iz.True)
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub StoppedProber_GivesNoSrqSoTheProbeStateCheckTimesOut()
        ' Once stopped, the prober raises no SRQ, so the probe state check and Probe(True) both
        ' fail, and "PROBER STOPPED" appears in the error list.
        objProber.StopProber()
        Assert.That(objProber.CheckIfProberInProbeState(), Iz.False)
        Assert.That(objProber.Probe(True), Iz.False)
        Assert.That(objProber.ErrorStringList, Does.Contain("PROBER STOPPED"))
        ' Out of the probe state the wafer centre is the default one.
        objProber.setFeducial()
        Assert.That(objProber.WCenter, Iz.EqualTo(New PointF(123861, 115710)))
        ' Start and a second setFeducial put back the probe state and the reference die that the
        ' other tests expect.
        objProber.Start()
        Assert.That(objProber.CheckIfProberInProbeState(), Iz.True)
        objProber.setFeducial()
    End Sub

    <Test>
    Public Sub SetTemperature_IsWhatTheNextReadGives()
        ' A set temperature must be read back as both a number and the text "31.5". The
        ' out-of-range 400 must return False and leave 31.5 in place.
        Assert.That(objProber.SetWaferTemp(31.5), Iz.True)
        Assert.That(objProber.GetWaferTemp(), Iz.EqualTo(31.5))
        Assert.That(objProber.GetWaferTempAsString(), Iz.EqualTo("31.5"))
        Assert.That(objProber.SetWaferTemp(400), Iz.False)
        Assert.That(objProber.GetWaferTemp(), Iz.EqualTo(31.5))
    End Sub

    <Test>
    Public Sub LoadUnloadEndLotAndSetFiducial()
        Dim cst As String = ""
        Dim x0, y0, x1, y1, rx, ry As Single
        ' Loading with True must set both Probing and RefDieAcquired. The part ID ends with "-W"
        ' plus the first two characters of the cassette status.
        Assert.That(objProber.LoadWafer(True), Iz.True)
        Assert.That(objProber.Probing And objProber.RefDieAcquired, Iz.True)
        objProber.GetCassetteStatus(cst)
        Dim slot As String = Left(cst, 2)
        Assert.That(objProber.getWaferPartId(), Does.EndWith("-W" & slot))

        ' set fiducial from another die: the ref die gives the wafer centre and the stage comes back
        objProber.GoToDie(5, 7)
        ' The stage is moved off the die on purpose. setFeducial must return it to this exact
        ' spot, and set WCenter to the reference die position minus the wafer's reference offsets.
        objProber.GoToAbsolutePosition(-300, 200)
        objProber.GetXYCoordinates(x0, y0)
        objProber.setFeducial()
        objProber.GetXYCoordinates(x1, y1)
        Assert.That(New PointF(x1, y1), Iz.EqualTo(New PointF(x0, y0)))
        objProber.MoveToReferenceDie(False, rx, ry)
        Assert.That(objProber.WCenter, Iz.EqualTo(New PointF(rx - objWaferDesc.RefDieXOffs, ry - objWaferDesc.RefDieYOffs)))

        ' Unloading must clear both flags. A first lot end request must succeed and a repeated one
        ' must fail.
        Assert.That(objProber.UnloadWafer(), Iz.True)
        Assert.That(objProber.Probing Or objProber.RefDieAcquired, Iz.False)
        Assert.That(objProber.getWaferPartId(), Does.StartWith("Cst#1Slot#"))
        Assert.That(objProber.LotEndRequest(), Iz.True)
        Assert.That(objProber.LotEndRequest(), Iz.False)

        ' Loading with False must give the wafer suffix "-W01", and this leaves a wafer loaded for
        ' the next test.
        Assert.That(objProber.LoadWafer(False), Iz.True)
        Assert.That(objProber.getWaferPartId(), Does.EndWith("-W01"))
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub ProberInterface_ShowsTheProberState()
        ' The temperature set here is the value the chuck label must end with.
        objProber.SetWaferTemp(27.5)
        Dim cst As String = ""
        objProber.GetCassetteStatus(cst)
        Using f As New FrmProberInterface
            f.UpdateOperatorStatus()
            Assert.That(f.LblChuckTemp.Text, Does.EndWith("27.5"))
            ' Inside a string expression, + binds tighter than &, so the slot added is
            ' CInt(Left(cst, 2)) + 1. A status starting with "03" expects "Slot # 4".
            Assert.That(f.LblWafID.Text, Does.Contain(objProber.getWaferPartId()).And.EndWith("Cst # 1 Slot # " & CInt(Left(cst, 2)) + 1))
            ' The remaining count is characters 3 and 4 of the cassette status.
            Assert.That(f.LblRemaining.Text, Does.EndWith(Mid(cst, 3, 2)))
            Assert.That(f.LblCstStat.Text, Does.Contain("Testing Under Way"))
            Assert.That(f.LblProbStat.Text, Does.EndWith("Lot process going on"))
        End Using
        Assert.That(ModMain.QST.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub MoveInBlock_ReportsThePositionOfTheDieAskedFor()
        ' The module's wafer description is swapped for a one-block test layout and restored in
        ' Finally, even when an assert fails.
        Dim saved As clsWaferDesc = objWaferDesc
        Dim blk As New clsBlock With {.About = New clsBlockInfo With {.Rows = 5, .Columns = 5, .RowPitch = 1500, .ColPitch = 1000}}
        Dim die As PointF
        Dim x, y As Single
        Dim ix, iy As Integer
        Try
            objWaferDesc = New clsWaferDesc With {.Blocks = {blk}}
            ' Broken bar mode off, +1 step directions, block 0 and a fresh fiducial make WCenter
            ' plus the block's die position the expected stage position.
            objProber.BrokenBar = False
            ProbeStepXDirection = 1
            ProbeStepYDirection = 1
            objProber.CurrentBlock = 0
            objProber.setFeducial()
            ' The stage must land on WCenter plus DieXYPosition of die (2, 3), within 1 unit on
            ' each axis.
            objProber.MoveToSliderXYinBlock(2, 3)
            blk.DieXYPosition(New Point(2, 3), die)
            objProber.GetXYCoordinates(x, y)
            Assert.That(x, Iz.EqualTo(objProber.WCenter.X + die.X).Within(1))
            Assert.That(y, Iz.EqualTo(objProber.WCenter.Y + die.Y).Within(1))

            ' After GoToDie, the prober's index coordinates must read back the same 4, 6.
            Assert.That(objProber.GoToDie(4, 6), Iz.True)
            objProber.GetXYIndexCoordinates(ix, iy)
            Assert.That(New Point(ix, iy), Iz.EqualTo(New Point(4, 6)))
        Finally
            objWaferDesc = saved
        End Try
    End Sub

    <Test>
    Public Sub Connect_NoListenerAtTheAddress_GivesNoReplies()
        Dim devs() As String = Nothing
        ' Nothing listens at address 7. The bus scan must list only address 5, the temperature
        ' text must come back empty, and a "No listener" message must be shown.
        objProber.Connect(7)
        objProber.ScanBus(devs)
        Assert.That(devs, Iz.EqualTo({"", "5"}))
        Assert.That(objProber.GetWaferTempAsString(), Iz.Empty)
        Assert.That(ModMain.QST.Messages, Has.Some.Contains("No listener"))
        ' No status byte comes, so the wafer start and the lot end fail.
        Assert.That(objProber.StartWaferTesting(), Iz.False)
        Assert.That(objProber.LotEndRequest(), Iz.False)
    End Sub

    <Test>
    Public Sub Connect_WithNoAddress_SimulatesTheProberReplies()
        Try
            ' With no device and no address, Connect must answer from simulated replies, whose
            ' first read gives "MC". Finally turns simulation off, and TearDown then reconnects at
            ' 5.
            GpibDevice = Nothing
            objProber.Connect()
            Assert.That(IBRead(), Iz.EqualTo("MC"))
        Finally
            Simulate = False
        End Try
    End Sub

End Class
