Imports System.IO

' The host's calls into Driver and the tester settings file.
<TestFixture>
Public Class DriverTests

    ' A host notifier: UpdateUserFeedback sets its Message and Progress.
    Public Class Notifier
        ''' <summary>
        ''' Every message set through Message is appended here in order, so a test can look for one
        ''' anywhere in the sequence and not only at the last.
        ''' </summary>
        Public ReadOnly Seen As New List(Of String)
        Public Property Progress As Single
        Public Property Message As String
            Get
                ' Reading Message before anything has been set indexes Seen at -1 and throws,
                ' because the list is empty.
                Return Seen(Seen.Count - 1)
            End Get
            Set(ByVal value As String)
                Seen.Add(value)
            End Set
        End Property
    End Class

    <Test>
    Public Sub Initialize3_OpensTheSetupConnectsTheProberAndTakesTheRefDie()
        Dim qst As New Quasi97.Application
        ' The answer is set before the add-in starts, so any message box raised during Initialize3
        ' already gets Ok.
        qst.MsgBoxAnswer = MsgBoxResult.Ok
        Dim drv As New Driver
        Dim note As New Notifier
        ' The notifier is added before Initialize3, so the messages sent during start-up reach it;
        ' the Contains check below depends on this order.
        drv.AddNotifier(note)
        qst.LoadOption(drv)
        drv.Initialize3("", qst)

        ' An empty Messages list means the start-up raised no message for the host.
        Assert.That(qst.Messages, Iz.Empty)
        Assert.That(drv.Initialized, Iz.True)
        Assert.That(note.Seen, Does.Contain("Connecting to DRAVOFEN Prober"))
        ' objWaferDesc, objProber and the other unqualified names are module-level variables, so
        ' their values carry over from one test into the next.
        Assert.That(objWaferDesc.SetupName, Does.EndWith("generic.mdb"))
        Assert.That(objProber.RefDieAcquired, Iz.True)
    End Sub

    <Test>
    Public Sub ShowUserMenu_ShowsTheMainFormAndDiagnosticsOpen()
        Dim drv As Driver = StartAddIn()
        drv.ShowUserMenu()
        Assert.That(gfrmMain.Visible, Iz.True)
        Assert.That(gfrmMain.Text, Does.Contain("generic"))
        drv.ShowDiagnostics()
        Assert.That(gFrmDiag.Visible, Iz.True)
        Assert.That(Host.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub MainMenuItems_OpenTheirFormsWithoutAnError()
        Dim drv As Driver = StartAddIn()
        drv.ShowUserMenu()
        With gfrmMain
            ' Each listed menu item is clicked in turn; the forms they open are checked together
            ' afterwards, not one by one.
            For Each item As ToolStripMenuItem In { .mnuDescribeWafer, .mnuDiagnostics, .mnuDieMap, .mnuProbeCardAlign, .mnuProbeCardLayout,
                                                    .mnuProberInterface, .mnuProbeTipClean, .mnuSetup, .mnuTesterOptions}
                item.PerformClick()
            Next
        End With
        For Each f As Form In {gFrmWaferDescr, gFrmDiag, gFrmWaferSM, gfrmPCAlign, gfrmProbeCard, gFrmProberInterface, gfrmProbeTipClean, gFrmWaferSetup, gfrmTesterOpt}
            ' The form's Name is passed as the failure text, so a failing check names the form
            ' that stayed hidden.
            Assert.That(f.Visible, Iz.True, f.Name)
        Next
        Assert.That(Host.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub MissingSetupFile_CancelTakesTheGenericSetup()
        KeepingSettings(
            Sub()
                Dim settings As String = Path.Combine(DataFolder, "DRAVOFENSetup.xml")
                ' The settings file is rewritten in place so that its setup path names a file that
                ' does not exist.
                File.WriteAllText(settings, File.ReadAllText(settings).Replace("generic.mdb", "nowhere.mdb"))
                ' With Cancel as the answer, the test expects the first host message to name the
                ' missing file and both objTester and objWaferDesc to fall back to generic.mdb.
                StartAddIn(MsgBoxResult.Cancel)
                Assert.That(Host.Messages(0), Does.Contain("nowhere.mdb"))
                Assert.That(objTester.WaferSetupFile, Does.EndWith("generic.mdb"))
                Assert.That(objWaferDesc.SetupName, Does.EndWith("generic.mdb"))
            End Sub)
    End Sub

    <Test>
    Public Sub ProductionRun_GradesEveryEnabledDieAndRecordsSliderInfo()
        Dim drv As Driver = StartAddIn()
        Dim blk As clsBlock = objWaferDesc.Blocks(0)
        objProber.TestAllBlocks = 1
        ' Outcomes are reset before die (0,0) is disabled, so every die starts from the same state
        ' and only that one is left out of the run.
        objWaferDesc.ResetTestoutcomes()
        blk.DieON(New Point(0, 0)) = False
        ' Grade purpose 5 is added to the first result's pass list before the run starts.
        Host.TestSequencer.TestObjNet.colResults(0).PASSLIST.Add(5)

        Host.QuasiParameters.Start = True
        ' The start has made the run's first move, to the first enabled die.
        Assert.That(objProber.CurDieVector, Iz.EqualTo(New Point(0, 1)))
        ' The assertions that follow rely on the run having finished here.
        WaitForRun()

        For r As Integer = 0 To blk.About.Rows - 1
            For c As Integer = 0 To blk.About.Columns - 1
                ' Only die (0,0), where r + c = 0, is expected to keep outcome 0; every other die,
                ' for example (1,2), is expected to be graded 7.
                Assert.That(blk.TestOutcome(New Point(r, c)), Iz.EqualTo(If(r + c = 0, 0, 7)), "die " & r & "," & c)
            Next
        Next
        Assert.That(Host.QuasiParameters.BreakProduction, Iz.True)
        Dim results = Host.StaticTests.Results
        ' GetResult looks up head 0 and the default cycle 1, and returns the last value added for
        ' that name.
        Assert.That(results.GetResult(0, "Wafer ID"), Iz.EqualTo(objProber.waferPartID))
        Assert.That(results.GetResult(0, "Real Block"), Iz.EqualTo("0000"))
        Assert.That(results.GetResult(0, "User Row"), Iz.Not.Empty)
        Assert.That(Host.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub MagnetCooling_IsTrueOnceCooledAndFalseWhenAborted()
        StartAddIn()
        Host.PSBoardParameters.MagnetRes = 5
        ' With the magnet resistance at 5 the routine is expected to return True.
        Assert.That(objTester.MagnetOverHeatDelayRoutine(10, 5, 0), Iz.True)
        Host.PSBoardParameters.MagnetRes = 20
        ' AbortTest is set before the second call, at resistance 20, and that call is expected to
        ' return False.
        Host.QuasiParameters.AbortTest = True
        Assert.That(objTester.MagnetOverHeatDelayRoutine(10, 5, 0), Iz.False)
    End Sub

    <Test>
    Public Sub OpenSetupFileTerminate_RegistersTheSliderInfoTestOnce()
        Dim drv As Driver = StartAddIn()
        drv.OpenSetupFileTerminate("", Nothing)
        ' The add-in has already started, so a count of 1 shows that calling
        ' OpenSetupFileTerminate again does not add a second copy; AddKeyed would throw on a
        ' duplicate ID.
        Assert.That(Host.StaticTests.ColnonPreampTests.Count, Iz.EqualTo(1))
        ' The collection is 1-based, so index 1 is the first test.
        Assert.That(Host.StaticTests.ColnonPreampTests(1).ID, Iz.EqualTo("Slider Info"))
        Assert.That(Host.StaticTests.ResultNames, Does.Contain("Wafer Temp"))
    End Sub

    <Test>
    Public Sub Terminate_SavesSettingsRestoresTheHostFlagsAndClosesTheForms()
        KeepingSettings(
            Sub()
                Dim drv As Driver = StartAddIn()
                ' The host is held in a local variable, so the checks after Terminate read this
                ' same object.
                Dim qst As Quasi97.Application = Host
                objTester.WaferMapNumber = 3
                drv.ShowUserMenu()
                With gfrmMain
                    For Each item As ToolStripMenuItem In { .mnuProbeCardLayout, .mnuProberInterface, .mnuProbeTipClean}
                        item.PerformClick()
                    Next
                    ' Checking the broken-bar box is what is expected to show gfrmBarSetup, the
                    ' one form in the list below that no menu item opens.
                    .chkBrokenBar.Checked = True
                End With
                ' The form references are taken before Terminate, so the visibility checks look at
                ' these exact instances.
                Dim forms() As Form = {gfrmProbeCard, gFrmProberInterface, gfrmProbeTipClean, gfrmBarSetup}
                drv.Terminate()
                objProber.BrokenBar = False
                For Each f As Form In forms
                    Assert.That(f.Visible, Iz.False, f.Name)
                Next
                Assert.That(qst.Barx2G3Parameters.SkipProbeCardRead, Iz.False)
                Assert.That(qst.OptionsParameters.DisableHdSelectRestore, Iz.False)
                ' After Terminate the Slider Info test is expected to be gone from the host's
                ' static tests.
                Assert.That(qst.StaticTests.ColnonPreampTests.Count, Iz.EqualTo(0))
                Assert.That(gfrmMain.IsDisposed, Iz.True)
                ' The WaferMapNumber set before Terminate must be found in the settings file
                ' written on exit.
                Assert.That(File.ReadAllText(Path.Combine(DataFolder, "DRAVOFENSetup.xml")), Does.Contain("<WaferMapNumber>3</WaferMapNumber>"))
            End Sub)
    End Sub

    <Test>
    Public Sub Settings_StoreThenRestoreGiveTheSameValues()
        KeepingSettings(
            Sub()
                StartAddIn()
                objProber.BrokenBarXPitch = 250.5
                objTester.AutoLogChange = 20
                objTester.MapHeadsToCH1 = True
                objTester.StoreParameters()
                objProber.BrokenBarXPitch = 1
                objTester.AutoLogChange = 0
                objTester.MapHeadsToCH1 = False
                Assert.That(objTester.RestoreParameters(), Iz.True)
                Assert.That(objProber.BrokenBarXPitch, Iz.EqualTo(250.5))
                Assert.That(objTester.AutoLogChange, Iz.EqualTo(20))
                ' The check reads PrbBothChannels rather than MapHeadsToCH1; the test expects the
                ' stored MapHeadsToCH1 value to show through it.
                Assert.That(objTester.PrbBothChannels, Iz.True)
            End Sub)
    End Sub

    <Test>
    Public Sub Settings_AFractionOrALargeBarPositionSavedIsRestoredAtTheNextStart()
        KeepingSettings(
            Sub()
                StartAddIn()
                objTester.preprobeXOffset = 12.5
                ' MagnetOverheatResThreshold is not cleared before the restart; it is compared
                ' within 0.0001, so a value that comes back slightly rounded still passes.
                objTester.MagnetOverheatResThreshold = 3.7
                ' 123861 and 115710 are larger than a Short can hold (at most 32767), so this
                ' checks that bar positions are saved and restored without being cut to that
                ' range.
                objProber.BarSetPt1X = 123861
                objProber.BarSetPt1Y = 115710
                objTester.StoreParameters()
                objTester.preprobeXOffset = 0
                objProber.BarSetPt1X = 0
                ' A second start has to restore the stored values on its own, with no explicit
                ' RestoreParameters call.
                StartAddIn()
                Assert.That(objTester.preprobeXOffset, Iz.EqualTo(12.5))
                Assert.That(objTester.MagnetOverheatResThreshold, Iz.EqualTo(3.7).Within(0.0001))
                Assert.That({objProber.BarSetPt1X, objProber.BarSetPt1Y}, Iz.EqualTo({123861, 115710}))
                Assert.That(objWaferDesc.SetupName, Does.EndWith("generic.mdb"))
                Assert.That(Host.Messages, Iz.Empty)
            End Sub)
    End Sub

    <Test>
    Public Sub Settings_AnOldIniFileIsConvertedWhenNoXmlExists()
        KeepingSettings(
            Sub()
                StartAddIn()
                File.Delete(Path.Combine(DataFolder, "DRAVOFENSetup.xml"))
                ' Only the INI file is left, with Lf line endings; the test expects "1A" to be
                ' read as hexadecimal, 1 × 16 + 10 = 26.
                File.WriteAllText(Path.Combine(DataFolder, "DRAVOFENSetup.ini"), "[Options]" & vbLf & "GPIBAddress=7" & vbLf & "AutoLogChange=1A" & vbLf & "[Broken Bar]" & vbLf & "NumSliders=12" & vbLf)
                Assert.That(objTester.RestoreParameters(), Iz.True)
                Assert.That(objTester.GPIBaddress, Iz.EqualTo(7))
                Assert.That(objTester.AutoLogChange, Iz.EqualTo(26))
                Assert.That(objProber.BrokenBarNumSliders, Iz.EqualTo(12))
                ' The restore from the INI file is expected to write an XML file, so later starts
                ' read that file instead.
                Assert.That(File.Exists(Path.Combine(DataFolder, "DRAVOFENSetup.xml")), Iz.True)
            End Sub)
    End Sub

    <Test>
    Public Sub Settings_AMissingFileKeepsTheValuesWarnsAndIsWrittenAtTheNextStore()
        KeepingSettings(
            Sub()
                StartAddIn()
                File.Delete(Path.Combine(DataFolder, "DRAVOFENSetup.xml"))
                objTester.GPIBaddress = 9
                ' Restoring with no file returns False and keeps the value already in memory (9)
                ' rather than clearing it.
                Assert.That(objTester.RestoreParameters(), Iz.False)
                Assert.That(objTester.GPIBaddress, Iz.EqualTo(9))
                ' The warning about the missing file must be the most recent host message.
                Assert.That(Host.Messages(Host.Messages.Count - 1), Does.Contain("was not found"))
                objTester.StoreParameters()
                objTester.GPIBaddress = 0
                ' The store in between writes a new file, so this restore succeeds and brings back
                ' 9 after the value was set to 0.
                Assert.That(objTester.RestoreParameters(), Iz.True)
                Assert.That(objTester.GPIBaddress, Iz.EqualTo(9))
            End Sub)
    End Sub
End Class
