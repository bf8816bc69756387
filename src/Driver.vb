' Connects the host test sequencer to a wafer prober by implementing the host's option and
' callback interfaces. Initialize3 connects the tester, prober and video link. At test start,
' StartStopDeviceInitiate sets the block, die, head count and cycle count. Each head change then
' reaches CurrentHeadInitiate, which moves the prober and records the die position. Grades are
' written back into the wafer description per die, and ProductionTestEvents_RunTestTerminate finds
' the next enabled slider, breaking production or arming a restart timer when a block or wafer
' runs out. State is shared through variables declared outside this class, such as QST, objProber,
' objWaferDesc, objTester, StartInProgress, NeedToMove, GStartNextBlock and IgnoreQSTEvents.
Imports Quasi97.QuasiCls
Imports Quasi97.iPTGCallBacks
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.ComponentModel
Imports Quasi97
Imports System.IO


Public Class Driver
    Implements Quasi97.iHOption
    ''' <summary>
    ''' A new one is created on every OpenSetupFileTerminate and registered in
    ''' QST.StaticTests.ColnonPreampTests under its own ID; Terminate looks that ID up to remove it
    ''' again.
    ''' </summary>
    Private InfoTest As clsInfoTest ' Channel-Independent Tests such as Schottky, Pinch-Off, Channel Leakage
    ''' <summary>
    ''' Holds the objects added through AddNotifier, with no duplicates. They are called late-bound,
    ''' so each must expose writable Message and Progress members for UpdateUserFeedback.
    ''' </summary>
    Private Notifier As New List(Of Object)
    ''' <summary>
    ''' Passed to ExceptionHandler together with the method name, so every report from this class
    ''' carries the same prefix.
    ''' </summary>
    Private Const ErrModId As String = "Driver: "
    Public DRAVOFENCls As New Application

    '====================================================================================================
    ' iHCallBacks functions
    '====================================================================================================
    Public Property NetHostCallBack() As Object Implements iHOption.NetHostCallBack
        Set(ByVal Value As Object)
        End Set
        Get
        End Get
    End Property

    Public ReadOnly Property EventInterests() As Integer Implements iHOption.EventInterests
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Initialized() As Boolean Implements iHOption.Initialized
        Get
            ' clsDriverInitialized is set only near the end of Initialize3, after the prober has
            ' connected. If any earlier step throws, it is not set there, and the host keeps
            ' seeing the previous value.
            Return clsDriverInitialized
        End Get
    End Property

    ''' <summary>
    ''' Pushes one message and progress value to every registered notifier, in the order they were
    ''' added. The arguments are ByRef but left unchanged. An exception from one notifier ends the
    ''' loop, so the notifiers after it miss that update, and the error goes to ExceptionHandler
    ''' instead of the caller.
    ''' </summary>
    Public Sub UpdateUserFeedback(ByRef lastUserFeedback As String, ByRef prg As Single) Implements iHOption.UpdateUserFeedback
        Dim obj As Object

        Try
            For Each obj In Notifier
                obj.Message = lastUserFeedback
                obj.Progress = prg
            Next obj
        Catch ex As Exception
            ExceptionHandler("UpdateUserFeedback", ex, ErrModId)
        End Try

    End Sub


    Public Sub New()
        ' Counts constructions; nothing in this class decrements the counter.
        clsDriverInstanceCounter += 1
    End Sub


    ''' <summary>
    ''' Brings the driver up in a fixed order: store the host object, resolve the data path, load
    ''' the tester settings, create the main form, connect the prober, then hook the optional video
    ''' option. The prober connection reads objTester.GPIBaddress, so InitializeTester runs before
    ''' it. Every stage first reports its name with progress 0. An exception anywhere skips the
    ''' remaining stages. If it happens before the end, AppStarted stays False and
    ''' clsDriverInitialized is not set.
    ''' </summary>
    Public Sub Initialize3(ByVal str As String, ByRef q As Object) Implements iHOption.Initialize3
        Dim userFeedback As String
        Dim progress As Single

        Try
            ' Held False for the whole start-up and set True only after the prober connection and
            ' the QST settings have gone through.
            AppStarted = False
            ' Assigned before anything else here, because the later stages and every callback
            ' reach the host through QST.
            QST = q
            GetAppDataPath()
            userFeedback = "Reading Database"
            progress = 0
            UpdateUserFeedback(userFeedback, progress)
            InitializeTester()
            userFeedback = "Initializing GUI"
            progress = 0
            UpdateUserFeedback(userFeedback, progress)

            ' An existing main form is reused unless it was never created or has been disposed.
            If gfrmMain Is Nothing OrElse gfrmMain.IsDisposed Then
                gfrmMain = New frmMain
            End If

            ' Terminate sets AllowClose back to True just before it closes this form.
            gfrmMain.AllowClose = False
            userFeedback = "Connecting to DRAVOFEN Prober"
            progress = 0
            UpdateUserFeedback(userFeedback, progress)
            ' Connect, the handling of pending service requests and the fiducial setup run back to
            ' back. A failure in any of them skips everything after it, including marking the
            ' driver initialized.
            objProber.Connect(objTester.GPIBaddress)
            objProber.HandleUnproccessedSRQs()
            objProber.setFeducial()
            userFeedback = "Connecting to QST"
            progress = 0
            UpdateUserFeedback(userFeedback, progress)
            ' Set here and set back to False in Terminate.
            QST.Barx2G3Parameters.SkipProbeCardRead = True
            clsDriverInitialized = True
            AppStarted = True
            ' A missing AlignVideo option only produces a feedback message. The driver already
            ' counts as initialized at this point, so start-up still succeeds.
            If Not QST.HOptionManager.GetPointerByFunctionNET("AlignVideo") Is Nothing Then
                userFeedback = "Connecting to AlignVideo option"
                progress = 0
                UpdateUserFeedback(userFeedback, progress)
                objVideo.InitializeNew((QST.HOptionManager.GetPointerByFunctionNET("AlignVideo")))
            Else
                userFeedback = "Failed to find AlignVideo option"
                progress = 0
                UpdateUserFeedback(userFeedback, progress)
            End If
            userFeedback = ""
            progress = 0
            UpdateUserFeedback(userFeedback, progress)

        Catch ex As Exception
            ExceptionHandler("Initialize3", ex, ErrModId)
        End Try

    End Sub

    '----------------------------------------------------------------------
    Public ReadOnly Property Status() As Short Implements iHOption.Status
        Get
        End Get
    End Property

    Public Sub AddNotifier(ByRef notobj As Object) Implements iHOption.AddNotifier
        ' An object that is already registered is ignored, so each notifier receives each update
        ' once.
        If Not Notifier.Contains(notobj) Then Notifier.Add(notobj)
    End Sub
    Public Sub RemoveNotifier(ByRef notobj As Object) Implements iHOption.RemoveNotifier
        ' Removing an object that was never registered does nothing.
        If Notifier.Contains(notobj) Then Notifier.Remove(notobj)
    End Sub


    Public Sub DetectAllNew(ByRef DevAr() As String) Implements iHOption.detectAllNew
        Try
            ' The driver always reports exactly one device, named Main.
            DevAr = {"Main"}

        Catch ex As Exception
            ExceptionHandler("DetectAllNew", ex, ErrModId)
        End Try
    End Sub

    Public Sub NotifyOptionsUpdated() Implements iHOption.NotifyOptionsUpdated

    End Sub


    Public Function CheckHealth(ByRef usrdescr As String, ByVal PartLoadedState As Byte) As Short Implements iHOption.CheckHealth

    End Function

    Public Function Recover(ByRef usrdescr As String) As Short Implements iHOption.Recover

    End Function

    Public Sub ShowUserMenu() Implements IHOption.ShowUserMenu
        ' The form is recreated only when it was never built or has been disposed. Select then
        ' activates it even if it was already showing.
        If gfrmMain Is Nothing OrElse gfrmMain.IsDisposed Then
            gfrmMain = New frmMain
        End If
        gfrmMain.Show()
        gfrmMain.Select()
    End Sub

    Public Sub ShowDiagnostics() Implements iHOption.ShowDiagnostics
        ' Uses the same create-if-missing-or-disposed rule as ShowUserMenu, applied to the
        ' diagnostics form.
        If gFrmDiag Is Nothing OrElse gFrmDiag.IsDisposed Then
            gFrmDiag = New frmDiagnostics
        End If
        gFrmDiag.Show()
        gFrmDiag.Select()
    End Sub

    Public Sub FillOutPartIDTerminate(ByRef HeadNum As Short, ByRef partid As String) Implements iHOption.FillOutPartIDTerminate

    End Sub

    Public Sub SetBiasInitiate(ByRef chan As Short, ByRef Bias As Single) Implements iHOption.SetBiasInitiate

    End Sub

    '/// Purpose:    Get Back The Fixture Bias Set By Quasi
    Public Sub GetBiasTerminate(ByRef chan As Short, ByRef Bias As Single) Implements iHOption.GetBiasTerminate

    End Sub

    Public Sub DisplayResultsInitiate(ByRef FuncPTR As Object) Implements ihCallBacks.DisplayResultsInitiate

    End Sub

    Sub FailureThresholdFlag(ByRef state As Short) Implements ihCallBacks.FailureThresholdFlag

    End Sub

    Public Sub ProductionFormKeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Implements ihCallBacks.ProductionFormKeyDown

    End Sub

    Sub ValidateHeadNew(ByRef state As Short, ByRef res As Single) Implements ihCallBacks.ValidateHeadNew

    End Sub

    Sub ProductionTestEvents_RunTestInitiate() Implements ihCallBacks.ProductionTestEvents_RunTestInitiate

    End Sub

    ''' <summary>
    ''' Runs after each test run and decides what the prober tests next. The magnet is checked
    ''' first. Then, at the engineer level, the next enabled slider is searched for. Whole-wafer
    ''' modes (TestAllBlocks &gt; 0) search from block 0 and may cross into another block. Otherwise
    ''' the search stays in the current block, and production breaks when that block has no slider
    ''' left.
    ''' </summary>
    Sub ProductionTestEvents_RunTestTerminate() Implements ihCallBacks.ProductionTestEvents_RunTestTerminate

        Try
            Dim blockIdx As Short
            Dim xDie, yDie As Short
            Dim MagRes As Single

            If objTester.CheckForMagnetOverheat Then
                ' A resistance that rounds to 0 is treated as a failed reading and aborts the
                ' test: 0.4 rounds to 0 and aborts, while 0.6 rounds to 1 and goes on to the
                ' threshold comparison. Above the threshold, action 0 aborts; any other action
                ' waits in MagnetOverHeatDelayRoutine and then lets the code below run.
                MagRes = QST.PSBoardParameters.MagnetResistance(0.5)
                If Math.Round(MagRes, 0) = 0 Then
                    QST.QuasiParameters.AbortTest = True
                    Exit Sub
                ElseIf MagRes > objTester.MagnetOverheatResThreshold Then
                    ' do what is necessary. either abort or wait for magnet to cool down
                    If objTester.MagnetOverheatAction = 0 Then
                        QST.QuasiParameters.AbortTest = True
                        Exit Sub
                    Else
                        objTester.MagnetOverHeatDelayRoutine(objTester.MagnetOverheatResThreshold, objTester.MagnetOverheatThresholdPct, objTester.MagnetOverheatDelayTime)
                    End If

                End If
            End If

            ' Automatic die advance happens only at the engineer security level.
            If QST.QuasiParameters.SecurityLevel = enumSecurityLevel.Engineer Then
                ' Cleared first, so ExecutionPending ends up True only when a restart is armed
                ' further down.
                QST.QuasiParameters.ExecutionPending = False
                xDie = 0
                yDie = 0

                ' TestAllBlocks is the wafer mode set by OpenMechDriverSetup, where 0 selects a
                ' single block. In the other modes the search starts from block 0 at die (0,0)
                ' every time. blockIdx is passed ByRef, so it comes back as the block where a
                ' slider was found.
                If objProber.TestAllBlocks > 0 Then
                    blockIdx = 0
                    If objWaferDesc.FindNextEnabledSlider(blockIdx, xDie, yDie) Then
                        If blockIdx <> objProber.CurrentBlock Then
                            objWaferDesc.StoreParameters(objProber.CurrentBlock) 'Save all grades before advancing to the next block
                            ' While GStartNextBlock is set, the next StartStopDeviceInitiate skips
                            ' its wafer-start steps and the temperature check, and
                            ' OpenMechDriverSetup keeps CurrentBlock instead of resetting it.
                            GStartNextBlock = True
                        End If
                        objProber.CurrentBlock = blockIdx
                        objProber.CurDieVector = New Point(xDie, yDie)
                        objProber.EnableHeads(blockIdx, xDie, yDie)

                        ' NeedToMove is True only while CurrentHead is assigned. A
                        ' CurrentHeadInitiate call made during that assignment therefore moves the
                        ' prober even when the head index already equals the die coordinate.
                        ' RowThenCol uses the die's Y as the head index and other orders use its
                        ' X; for die (3,7), RowThenCol gives head 7.
                        NeedToMove = True
                        If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                            QST.QuasiParameters.CurrentHead = yDie
                        Else
                            QST.QuasiParameters.CurrentHead = xDie
                        End If
                        NeedToMove = False

                        If GStartNextBlock Then
                            ' A block change ends the current run with BreakProduction, arms the
                            ' main form's restart timer and marks execution as pending.
                            gfrmMain.tmrRestartTest.Enabled = True
                            QST.QuasiParameters.ExecutionPending = True
                            QST.QuasiParameters.BreakProduction = True
                        End If
                    Else
                        ' No enabled slider is left anywhere. Only mode 2 arms the restart timer;
                        ' in that mode the next start goes through StartStopDeviceInitiate, which
                        ' loads a new wafer first. The other modes just break production.
                        If objProber.TestAllBlocks = 2 Then
                            gfrmMain.tmrRestartTest.Enabled = True
                            QST.QuasiParameters.ExecutionPending = True
                        End If
                        QST.QuasiParameters.BreakProduction = True
                    End If
                Else

                    blockIdx = objProber.CurrentBlock
                    ' The search starts in the current block, and blockIdx is ByRef. If it comes
                    ' back changed, the block ran out of sliders. Its grades are stored, and
                    ' production breaks instead of moving into the next block.
                    Dim found As Boolean = objWaferDesc.FindNextEnabledSlider(blockIdx, xDie, yDie)
                    If blockIdx <> objProber.CurrentBlock Then
                        objWaferDesc.StoreParameters(objProber.CurrentBlock) 'Save all grades before advancing to the next block
                    End If
                    ' VB evaluates both operands of And, and the comparison binds tighter, so this
                    ' reads found And (blockIdx = CurrentBlock). A slider found in another block
                    ' is not probed here.
                    If found And blockIdx = objProber.CurrentBlock Then
                        objProber.CurDieVector = New Point(xDie, yDie)
                        objProber.EnableHeads(blockIdx, xDie, yDie)

                        NeedToMove = True
                        If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                            QST.QuasiParameters.CurrentHead = yDie
                        Else
                            QST.QuasiParameters.CurrentHead = xDie
                        End If

                        NeedToMove = False
                    Else
                        QST.QuasiParameters.BreakProduction = True
                    End If
                End If
            End If

        Catch ex As Exception
            ExceptionHandler("RunTestTerminate", ex, ErrModId)
        End Try

    End Sub


    ''' <summary>
    ''' Builds the list of user block names for a setup file. It uses a private clsWaferDesc, so the
    ''' shared objWaferDesc and its open database are untouched. Only enabled blocks with no
    ''' children are listed, and a block whose user name comes back empty is skipped. When no block
    ''' qualifies, the result is an empty array, not Nothing.
    ''' </summary>
    Sub GetMechDriverBlockNames(ByVal SetupFilename As String, ByRef BlockNames() As String) Implements ihCallBacks.GetMechDriverBlockNames

        Dim lnames As List(Of String)
        Dim wfrdes As clsWaferDesc
        Dim i As Integer
        Dim tmpstr As String

        wfrdes = New clsWaferDesc
        wfrdes.SetDBase(SetupFilename)
        wfrdes.RestoreParameters(-1)
        lnames = New List(Of String)
        With wfrdes
            For i = 0 To .Blocks.Length - 1 ' Count
                If .Blocks(i).About.Children = 0 And .Blocks(i).Enabled Then
                    tmpstr = .GetUsrBlockFromReal(.Blocks(i).BlockName)
                    If tmpstr <> "" Then
                        lnames.Add(tmpstr)
                    End If
                End If
            Next i
        End With
        BlockNames = lnames.ToArray

    End Sub


    ''' <summary>
    ''' Loads a setup file into the shared wafer description and starts testing, with WaferMode
    ''' stored as TestAllBlocks. In mode 0 the block is found by user name, and block 0 is used when
    ''' no name matches. In the other modes CurrentBlock resets to 0 unless a block advance is in
    ''' progress.
    ''' </summary>
    Sub OpenMechDriverSetup(ByVal SetupFilename As String, ByVal WaferMode As Short, ByVal SingleBlockName As String, ByRef retState As Boolean) Implements ihCallBacks.OpenMechDriverSetup
        Dim blockindex As Integer
        Dim prevState As Boolean

        objWaferDesc.SetDBase(SetupFilename)
        objTester.WaferSetupFile = SetupFilename
        objWaferDesc.RestoreParameters(-1)
        objProber.TestAllBlocks = WaferMode
        ' GStartNextBlock is read before Start is set and cleared only after it, so anything that
        ' runs while Start is being set still sees the block advance as in progress.
        prevState = GStartNextBlock
        If WaferMode = 0 Then
            blockindex = 0
            With objWaferDesc
                For i = 0 To (.Blocks.Length - 1)
                    If .GetUsrBlockFromReal(.Blocks(i).BlockName) = SingleBlockName Then
                        blockindex = i
                        Exit For
                    End If
                Next
            End With
            objProber.CurrentBlock = blockindex
        Else
            If Not GStartNextBlock Then
                objProber.CurrentBlock = 0
            End If
        End If
        retState = True
        QST.QuasiParameters.Start = retState
        ' Reading Start back gives the caller the value the host holds after the assignment, which
        ' may differ from the True just written.
        retState = QST.QuasiParameters.Start
        If prevState Then
            GStartNextBlock = False
        End If

    End Sub

    Sub SetMechDriverIgnoreEvents(ByVal isOn As Boolean) Implements ihCallBacks.SetMechDriverIgnoreEvents
        ' While True, CurrentHeadInitiate, StartStopDeviceInitiate, StartStopDeviceTerminate and
        ' GradeHeadTerminate return without acting; ProductionTestEvents_RunTestTerminate does not
        ' check this flag.
        IgnoreQSTEvents = isOn
    End Sub

    Sub GetMechDriverIgnoreEvents(ByRef isOn As Boolean) Implements ihCallBacks.GetMechDriverIgnoreEvents
        isOn = IgnoreQSTEvents
    End Sub


    Sub OperatorModeProduction(ByVal started As Boolean) Implements ihCallBacks.OperatorModeProduction
        ' Entering operator production re-arms the one-time temperature question in
        ' StartStopDeviceInitiate; leaving it changes nothing.
        If started Then
            SuppressTempMsg = False
        End If
    End Sub


    Sub AbortTestInitiate(ByRef aborted As Boolean) Implements ihCallBacks.AbortTestInitiate
        ' Only forwards the host's abort flag to the prober; nothing else is done here.
        objProber.AbortTest = aborted
    End Sub

    Sub CloseLogFileInitiate(ByRef Filename As String, ByRef Abort As Boolean) Implements ihCallBacks.CloseLogFileInitiate

    End Sub

    Sub LogResultsInitiate(ByRef Abort As Boolean) Implements ihCallBacks.LogResultsInitiate

    End Sub

    ''' <summary>
    ''' Runs when the host switches to head hd during a started test and moves the prober to that
    ''' head. It acts only when a start is in progress, hd is within the head table and one-slider
    ''' mode is off. Along the production axis the target coordinate is hd itself. The probed
    ''' position is then written into PartReference for that head's channel.
    ''' </summary>
    Sub CurrentHeadInitiate(ByRef hd As Short) Implements ihCallBacks.CurrentHeadInitiate

        Dim stw As New CStopWatchMM
        Dim hdnum As Short

        Dim userFeedback As String = ""
        Dim directiveSwitched As Boolean
        Dim Direction As Short
        Dim buff As PointF
        Dim value As Single
        Dim headDistance As Short

        Try


            If IgnoreQSTEvents Then ' bypass the main driver when other mech drivers are on
                Exit Sub
            End If
            If StartInProgress = False Then
                Exit Sub
                ' test not started yet. This routine runs unnecessarily when recipe is opened
                ' and hopefully only for this reason.
            End If

            ' Upperbound(1) is the highest head index in hdSelect, so a larger index has no entry
            ' to record the position into.
            If hd > QST.OptionsParameters.hdSelect.Upperbound(1) Then
                Exit Sub
            End If
            If gOneSliderMode Then
                Exit Sub
            End If


            ' Repeats the magnet check done after each run: a reading that rounds to 0, or an
            ' over-threshold reading with action 0, aborts before any move.
            If objTester.CheckForMagnetOverheat Then
                value = QST.PSBoardParameters.MagnetResistance(0.5)
                If Math.Round(value, 0) = 0 Then
                    QST.QuasiParameters.AbortTest = True
                    Exit Sub
                ElseIf value > objTester.MagnetOverheatResThreshold Then
                    ' do what is necessary. either abort or wait for magnet to cool down
                    If objTester.MagnetOverheatAction = 0 Then
                        QST.QuasiParameters.AbortTest = True
                        Exit Sub
                    Else
                        objTester.MagnetOverHeatDelayRoutine(objTester.MagnetOverheatResThreshold, objTester.MagnetOverheatThresholdPct, objTester.MagnetOverheatDelayTime)
                    End If
                End If
            End If

            hdnum = hd
            ' With both channels probed, directiveSwitched is set for a single step toward an odd
            ' head in the positive direction or toward an even head in the negative direction.
            ' From Y=4 to hd=5 the distance is 1, the direction is 1 and the head is odd, so it
            ' switches. From 4 to 6 the distance is 2, so it does not. From 5 to 4 the distance is
            ' -1 and the head is even, so it switches. And binds tighter than Or here.
            If objTester.PrbBothChannels Then
                If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                    headDistance = CShort(hd - objProber.CurDieVector.Y)
                    Direction = CShort(Math.Sign(headDistance))
                Else
                    headDistance = CShort(hd - objProber.CurDieVector.X)
                    Direction = CShort(Math.Sign(headDistance))
                End If
                If (hd Mod 2) <> 0 And Direction = 1 Or (hd Mod 2) = 0 And Direction = -1 Then
                    If Math.Abs(headDistance) <= 1 Then
                        directiveSwitched = True
                    End If
                End If
            End If

            ' Runs before every head change, whether or not a move follows.
            objProber.CheckForProbeTipClean(True)
            If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                ' Moves only when the head differs from the current Y coordinate, or when
                ' NeedToMove forces it while a caller assigns CurrentHead.
                If objProber.CurDieVector.Y <> hd Or NeedToMove Then

                    ' The device is on Biaspoint during the move and goes back to MEDIUM_POWER
                    ' only after the new position is recorded; an abort in between leaves it on
                    ' Biaspoint.
                    QST.QuasiParameters.ConnectDevice(enumDevice.Biaspoint)
                    If objProber.Probing And objProber.RefDieAcquired Then
                        ' Without a map file, the target keeps the current X and takes hd as Y.
                        ' With a map file, the move goes to CurDieVector unchanged.
                        If Not objWaferDesc.LoadMapFromFile Then ' we set both channels

                            objProber.MoveToSliderXYinBlockDualChan(New Point(objProber.CurDieVector.X, hdnum), (directiveSwitched))
                        Else ' lets use map sq from file
                            objProber.MoveToSliderXYinBlockDualChan(New Point(objProber.CurDieVector.X, objProber.CurDieVector.Y), (directiveSwitched))
                        End If
                    Else
                        ' Both messages can stack. The test stays aborted until probing mode is on
                        ' and a reference die has been acquired.
                        If Not objProber.Probing Then userFeedback = "Put Prober in Probing Mode Before Test Can Start." & vbNewLine
                        If Not objProber.RefDieAcquired Then userFeedback &= "Acquire Ref Die For Accurate Probing Before Test Can Start." & vbNewLine
                        MsgBox(userFeedback, MsgBoxStyle.Information)
                        QST.QuasiParameters.AbortTest = True
                        Exit Sub
                    End If


                    ' At the engineer level the automatic log change is turned off for each moved
                    ' head.
                    If QST.QuasiParameters.SecurityLevel = enumSecurityLevel.Engineer Then
                        objProber.AutoLogChange(False)
                    End If
                    ' GetXYPositionInBlock fills buff. PartReference is indexed by the channel
                    ' held in hdSelect column 5, so for buff (12.5, 3) that channel's entry
                    ' becomes X=12.5;Y=3;, with numbers written in the current culture.
                    objProber.GetXYPositionInBlock(buff, CType(Nothing, Nullable(Of Point)), -1)
                    QST.QuasiParameters.PartReference(CByte(QST.OptionsParameters.hdSelect(hd, 5))) = "X=" & buff.X & ";Y=" & buff.Y & ";"
                    QST.QuasiParameters.ConnectDevice(enumDevice.MEDIUM_POWER)
                End If
            Else
                ' Mirrors the row branch for column-first order: hd is compared with, and
                ' replaces, the X coordinate.
                If objProber.CurDieVector.X <> hd Or NeedToMove Then

                    QST.QuasiParameters.ConnectDevice(enumDevice.Biaspoint)
                    If objProber.Probing And objProber.RefDieAcquired Then
                        If Not objWaferDesc.LoadMapFromFile Then ' we set both channels

                            objProber.MoveToSliderXYinBlockDualChan(New Point(hdnum, objProber.CurDieVector.Y), (directiveSwitched))
                        Else ' lets use map sq from file
                            objProber.MoveToSliderXYinBlockDualChan(New Point(objProber.CurDieVector.X, objProber.CurDieVector.Y), (directiveSwitched))
                        End If
                    Else
                        If Not objProber.Probing Then userFeedback = "Put Prober in Probing Mode Before Test Can Start." & vbNewLine
                        If Not objProber.RefDieAcquired Then userFeedback &= "Acquire Ref Die For Accurate Probing Before Test Can Start." & vbNewLine
                        MsgBox(userFeedback, MsgBoxStyle.Information)
                        QST.QuasiParameters.AbortTest = True
                        Exit Sub
                    End If

                    If QST.QuasiParameters.SecurityLevel = enumSecurityLevel.Engineer Then
                        objProber.AutoLogChange(False)
                    End If
                    objProber.GetXYPositionInBlock(buff, CType(Nothing, Nullable(Of Point)), -1)
                    QST.QuasiParameters.PartReference(CByte(QST.OptionsParameters.hdSelect(hd, 5))) = "X=" & buff.X & ";Y=" & buff.Y & ";"
                    QST.QuasiParameters.ConnectDevice(enumDevice.MEDIUM_POWER)
                End If
            End If

        Catch ex As Exception
            ExceptionHandler("CurrentHeadInitiate", ex, ErrModId)
        End Try

    End Sub

    Sub LoginInitiate() Implements ihCallBacks.LoginInitiate

    End Sub


    ''' <summary>
    ''' Runs after each setup file opens. It picks the front-end board parameters for the Barx2_G3
    ''' configuration only, disables hdSelect restoring until Terminate, and registers a fresh
    ''' InfoTest. AddKeyed throws when the ID is already present. The old entry is then removed and
    ''' the add retried, so repeated opens leave a single entry. A second failure goes to the outer
    ''' handler.
    ''' </summary>
    Sub OpenSetupFileTerminate(ByRef Filename As String, ByRef DB As Object) Implements ihCallBacks.OpenSetupFileTerminate

        Dim i As Short

        Try
            Select Case QST.SystemParameters.TesterConfig
                Case enumTesterConfig.Barx2_G3
                    FrontEndBoard = QST.Barx2G3Parameters
                Case Else
                    FrontEndBoard = Nothing
            End Select

            QST.OptionsParameters.DisableHdSelectRestore = True

            InfoTest = New clsInfoTest
            InfoTest.Initialize(QST.StaticTests)
            Try
                QST.StaticTests.ColnonPreampTests.AddKeyed(InfoTest, InfoTest.ID)
            Catch
                With QST.StaticTests.ColnonPreampTests
                    ' The collection is 1-based. The loop stops at the first match because Remove
                    ' shifts the later items down.
                    For i = 1 To .Count
                        If .Item(i).ID = InfoTest.ID Then
                            .Remove(i)
                            Exit For
                        End If
                    Next
                End With
                QST.StaticTests.ColnonPreampTests.AddKeyed(InfoTest, InfoTest.ID)
            End Try


        Catch ex As Exception
            ExceptionHandler("OpenSetupFileTerminate", ex, ErrModId)
        End Try


    End Sub

    Sub OpenLogFileTerminate(ByRef Filename As String) Implements ihCallBacks.OpenLogFileTerminate

    End Sub

    Sub OpenTextLogFileInitiate(ByRef Filename As String, ByRef Abort As Boolean) Implements ihCallBacks.OpenTextLogFileInitiate

    End Sub

    ''' <summary>
    ''' Runs when the host starts or stops testing. state is both the request and the answer, and
    ''' setting it False cancels a start. On start it checks the channels and the wafer temperature,
    ''' sets the head count, and picks the block and die according to the security level. It then
    ''' assigns CurrentHead with NeedToMove forced and calls Probe(True). Any exception also
    ''' cancels.
    ''' </summary>
    Sub StartStopDeviceInitiate(ByRef state As Boolean) Implements ihCallBacks.StartStopDeviceInitiate
        Dim i As Integer
        Dim xdie, ydie, blockIdx As Short
        Dim buffer As PointF

        Dim partId As String = "", waferTemp As Double
        Try

            ' The LED power is turned off on every call, start or stop, even when events are
            ' ignored.
            TurnOnOffLedPower(False)
            If IgnoreQSTEvents Then  ' bypass the main driver when other mech drivers are on'
                If Not gfrmMain.sbar Is Nothing Then
                    gfrmMain._sbar_Panel1.Text = "Ignore QST EVents Turned On"
                End If
                Exit Sub
            End If

            ' The channel enables are copied from the tester mapping before the both-disabled
            ' check, so a cancelled start still leaves them updated.
            QST.Barx2G3Parameters.ChannelEnabled(0) = objTester.MapHeadsToCH0
            QST.Barx2G3Parameters.ChannelEnabled(1) = objTester.MapHeadsToCH1
            If Not (objTester.MapHeadsToCH0 Or objTester.MapHeadsToCH1) Then
                gUserMSGBox("Both channels are disabled. Please enabled at least one channel and restart the test.", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "SolbeZa")
                state = False
                Exit Sub
            End If

            If state = False Then
                QST.QuasiParameters.ConnectDevice(enumDevice.Biaspoint)
            Else
                waferTemp = objProber.GetWaferTemp()
                ' The check is skipped while a block advance is in progress, and 62.4 degrees is
                ' shown as 62 by format F0. In mode 2 with the warning disabled, only the status
                ' bar changes. Otherwise the question is asked once, until
                ' OperatorModeProduction(True) re-arms it, and later starts show only an
                ' information box. Answering No cancels the start and opens the probe card
                ' alignment form.
                If waferTemp > 50.0# And Not GStartNextBlock Then
                    If objTester.DisableTemperatureWarning And objProber.TestAllBlocks = 2 Then
                        If Not gfrmMain.sbar Is Nothing Then
                            gfrmMain._sbar_Panel1.Text = "Align probecard at temperature warning: Disabled"
                        End If
                    ElseIf Not SuppressTempMsg Then
                        SuppressTempMsg = True
                        If gUserMSGBox("Did you align probecard at temperature " & waferTemp.ToString("F0") & Chr(186) & "C", MsgBoxStyle.YesNo, "Temperature Control") = MsgBoxResult.No Then
                            state = False
                            If gfrmPCAlign Is Nothing OrElse gfrmPCAlign.IsDisposed Then
                                gfrmPCAlign = New frmProbeCardAlign
                            End If

                            Dim myfrm As Form = gfrmPCAlign
                            GShowForm(myfrm, GetType(frmProbeCardAlign))
                            gfrmPCAlign = myfrm

                            Exit Sub
                        End If
                    Else
                        gUserMSGBox("Wafer temperature is " & waferTemp.ToString("F0") & Chr(186) & "C", MsgBoxStyle.OkOnly, "SolbeZa")
                    End If
                End If

                ' In one-slider mode the head table is built by hand: two heads on channels 0 and
                ' 1 when both channels are probed, otherwise one head on ChToProbe. Outside that
                ' mode the head count is the largest number of heads per row or per column,
                ' following the production order.
                If gOneSliderMode Then
                    If objTester.PrbBothChannels Then
                        QST.SystemParameters.NumberOfHeads = 2
                        QST.OptionsParameters.hdSelect(0, 1) = True
                        QST.OptionsParameters.hdSelect(0, 5) = 0
                        QST.OptionsParameters.hdSelect(1, 1) = True
                        QST.OptionsParameters.hdSelect(1, 5) = 1
                        QST.QuasiParameters.CurrentHead = 0
                    Else
                        QST.OptionsParameters.hdSelect(0, 1) = True
                        QST.OptionsParameters.hdSelect(0, 5) = objTester.ChToProbe ' 0 = ch0, 1 = ch1
                        QST.QuasiParameters.CurrentHead = 0
                        QST.SystemParameters.NumberOfHeads = 1
                    End If
                Else
                    If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then

                        QST.SystemParameters.NumberOfHeads = objWaferDesc.MaxNumberofHeadsperRow()
                    Else
                        QST.SystemParameters.NumberOfHeads = objWaferDesc.MaxNumberofHeadsperCol()
                    End If
                End If

                Select Case QST.QuasiParameters.SecurityLevel
                    Case enumSecurityLevel.Engineer
                        ' begin wafer here
                        If objProber.TestAllBlocks > 0 And Not GStartNextBlock Then
                            blockIdx = 0
                            xdie = 0
                            ydie = 0
                            If objProber.TestAllBlocks = 2 Then ' function in prod for new wafer
                                If Not objProber.LoadWafer(gfrmMain.tmrRestartTest.Enabled, gfrmMain._sbar_Panel1) Then ' do not continue with current test as a result
                                    state = False
                                    QST.QuasiParameters.BreakProduction = True
                                    QST.QuasiParameters.ExecutionPending = False
                                    gfrmMain.tmrRestartTest.Enabled = False
                                    Exit Sub
                                End If
                            End If
                            'The timer should be enabled after new wafer loaded is called here
                            objProber.AutoLogChange(True)
                            partId = objProber.getWaferPartId
                            If objWaferDesc.FindNextEnabledSlider(blockIdx, xdie, ydie) Then
                                If blockIdx <> objProber.CurrentBlock Then
                                    objWaferDesc.StoreParameters(objProber.CurrentBlock) 'Save all grades before advancing to the next block
                                End If
                                objProber.CurrentBlock = blockIdx
                                objProber.CurDieVector = New Point(xdie, ydie)
                                objProber.EnableHeads(blockIdx, xdie, ydie)
                                If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                                    i = objWaferDesc.Blocks(blockIdx).About.Rows
                                Else
                                    i = objWaferDesc.Blocks(blockIdx).About.Columns
                                End If
                                QST.TestSequencer.Cycles = i
                            Else
                                gUserMSGBox("Enable at least one head in wafer", MsgBoxStyle.OkOnly, "SolbeZa")
                                state = False
                            End If
                        Else
                            ' Continues in the current block, or resumes after a block advance.
                            ' The search starts in CurrentBlock. If it returns another block, the
                            ' current block's grades are stored and the start is cancelled as if
                            ' no slider were enabled.
                            blockIdx = objProber.CurrentBlock
                            xdie = 0
                            ydie = 0

                            Dim found As Boolean = objWaferDesc.FindNextEnabledSlider(blockIdx, xdie, ydie)
                            If blockIdx <> objProber.CurrentBlock Then
                                objWaferDesc.StoreParameters(objProber.CurrentBlock) 'Save all grades before advancing to the next block
                            End If
                            If found And blockIdx = objProber.CurrentBlock Then
                                objProber.CurDieVector = New Point(xdie, ydie)
                                objProber.EnableHeads(blockIdx, xdie, ydie)
                                If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                                    QST.TestSequencer.Cycles = objWaferDesc.Blocks(blockIdx).About.Rows
                                Else
                                    QST.TestSequencer.Cycles = objWaferDesc.Blocks(blockIdx).About.Columns
                                End If
                            Else
                                gUserMSGBox("Enable at least one head in block " & objProber.CurrentBlock.ToString, MsgBoxStyle.OkOnly, "SolbeZa")
                                state = False
                            End If

                        End If
                    ' Operator starts test the current row or column of the current block with a
                    ' single cycle; no slider search is done.
                    Case enumSecurityLevel.Operator
                        partId = objProber.getWaferPartId
                        QST.DesignatorsParameters.RedimDesignators()
                        If Not gOneSliderMode Then
                            If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                                ' EnableHeads must report at least one selected slider, or the
                                ' start is cancelled. When the block marks the current die as
                                ' true, the starting head is that die's Y; otherwise ydie is left
                                ' as it is.
                                If Not objProber.EnableHeads(-1, -1, ydie) Then
                                    gUserMSGBox("There are no selected sliders in the current row!", MsgBoxStyle.OkOnly, "SolbeZa")
                                    state = False
                                    Exit Sub
                                End If
                                With objProber
                                    If objWaferDesc.Blocks(.CurrentBlock)(.CurDieVector) Then
                                        ydie = .CurDieVector.Y
                                    End If
                                End With
                            Else
                                If Not objProber.EnableHeads(-1, xdie, -1) Then
                                    gUserMSGBox("There are no selected sliders in the current column!", MsgBoxStyle.OkOnly, "SolbeZa")
                                    state = False
                                    Exit Sub
                                End If
                                With objProber
                                    If objWaferDesc.Blocks(.CurrentBlock)(.CurDieVector) Then
                                        xdie = .CurDieVector.X
                                    End If
                                End With
                            End If
                        Else
                            ' In one-slider mode both channels get the same part ID and the head
                            ' serial of the current die. Column 5 carries the channel, and column
                            ' 4 is 1 for head 0 and 0 for head 1.
                            objProber.GetXYPositionInBlock(buffer, CType(Nothing, Nullable(Of Point)), -1)
                            QST.QuasiParameters.PartReference(0) = "X=" & buffer.X & ";Y=" & buffer.Y & ";"
                            If objTester.PrbBothChannels Then
                                QST.DesignatorsParameters.HdSerNumber(0, 1) = partId
                                QST.OptionsParameters.hdSelect(0, 2) = objWaferDesc.GetHeadSN(objProber.CurDieVector, objProber.CurrentBlock)
                                QST.OptionsParameters.hdSelect(0, 5) = 0
                                QST.OptionsParameters.hdSelect(0, 4) = 1

                                QST.DesignatorsParameters.HdSerNumber(1, 1) = partId
                                QST.OptionsParameters.hdSelect(1, 2) = objWaferDesc.GetHeadSN(objProber.CurDieVector, objProber.CurrentBlock)
                                QST.OptionsParameters.hdSelect(1, 5) = 1
                                QST.OptionsParameters.hdSelect(1, 4) = 0
                            Else

                                QST.DesignatorsParameters.HdSerNumber(0, 1) = partId
                                QST.OptionsParameters.hdSelect(0, 2) = objWaferDesc.GetHeadSN(objProber.CurDieVector, objProber.CurrentBlock)
                                QST.OptionsParameters.hdSelect(0, 5) = objTester.ChToProbe  ' 0 = ch0, 1 = ch1
                                QST.OptionsParameters.hdSelect(0, 4) = 0
                            End If
                        End If
                        QST.TestSequencer.Cycles = 1
                End Select
                ' On the engineer path that continues the current block, partId is never
                ' filled, so PartID is set to an empty string.
                QST.SystemParameters.PartID = partId
                ' StartInProgress copies the final state, so CurrentHeadInitiate acts only after a
                ' start that was not cancelled.
                QST.QuasiParameters.AbortTest = False
                StartInProgress = state
                If state Then

                    NeedToMove = True
                    ' BrokenBar makes the die's Y the starting head even in column-first order.
                    If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Or objProber.BrokenBar Then
                        QST.QuasiParameters.CurrentHead = ydie
                    Else
                        QST.QuasiParameters.CurrentHead = xdie
                    End If

                    NeedToMove = False
                    ' Probe(True) is called last, after the starting head has been assigned.
                    objProber.Probe(True)
                End If
            End If

        Catch ex As Exception
            ' Any exception cancels the start before the answer goes back to the host.
            state = False
            ExceptionHandler("StartStopDeviceInitiate", ex, ErrModId)
        End Try

    End Sub

    '/// Purpose:    StartStopDeviceTerminate
    '/// Inputs:     [State] Setting To Turn On or Off
    '/// Outputs:    NONE
    '/// Assumptions:    Do an absolutely mimimal command here to immediatly close the device
    Public Sub StartStopDeviceTerminate(ByRef state As Boolean) Implements ihCallBacks.StartStopDeviceTerminate

        ' A stop turns the LEDs off, stops probing if it is active and clears StartInProgress, so
        ' later head changes are ignored. A start only reconnects MEDIUM_POWER.
        If IgnoreQSTEvents Then  ' bypass the main driver when other mech drivers are on'
            Exit Sub
        End If
        If Not state Then
            TurnOnOffLedPower(False)
            If objProber.Probing Then
                objProber.Probe(False)
            End If
            StartInProgress = False
        Else
            QST.QuasiParameters.ConnectDevice(enumDevice.MEDIUM_POWER)
        End If

    End Sub

    '/// Purpose:    Display Setup Screen
    Public Sub ShowDeviceSetupMenu() Implements ihCallBacks.ShowDeviceSetupMenu
        Try
            gfrmMain.ToggleForm(True)
        Catch ex As Exception
            ExceptionHandler("ShowDeviceSetupMenu", ex, ErrModId)
        End Try
    End Sub

    '/// Purpose:    Called At The End Of Quasi Session
    Public Sub Terminate() Implements ihCallBacks.Terminate

        Dim i As Short

        Try
            ' The lookup runs only when an InfoTest was registered and the host's test collection
            ' can still be reached; it removes the first entry with that ID.
            If Not InfoTest Is Nothing And Not QST Is Nothing AndAlso Not QST.StaticTests Is Nothing AndAlso Not QST.StaticTests.ColnonPreampTests Is Nothing Then
                With QST.StaticTests.ColnonPreampTests
                    For i = 1 To .Count
                        If .Item(i).ID = InfoTest.ID Then
                            .Remove(i)
                            Exit For
                        End If
                    Next
                End With
            End If
            InfoTest = Nothing
            objVideo.Terminate()

            InfoTest = Nothing
            ' AllowClose is set True before Close, undoing the False set in Initialize3. The
            ' following steps run in a fixed order inside one Try, so an exception at any of them
            ' skips every step after it, including closing the wafer database and storing the
            ' tester parameters.
            gfrmMain.AllowClose = True
            gfrmMain.Close()
            gFrmDiag.Close()
            gFrmWaferDescr.Close()
            gFrmWaferSM.Close()
            gFrmWaferSetup.Close()
            gfrmPCAlign.Close()
            gfrmTesterOpt.Close()
            gfrmProbeCardChange.Close()
            gfrmProbeCard.Close()
            gFrmProberInterface.Close()
            gfrmProbeTipClean.Close()
            gfrmBarSetup.Close()
            objWaferDesc.CloseDbase()
            objTester.StoreParameters()
            objProber.VideoRef = Nothing
            objVideo.Terminate()
            ' Restores the two host flags set by Initialize3 and OpenSetupFileTerminate before the
            ' host object is released.
            If Not QST Is Nothing Then
                QST.Barx2G3Parameters.SkipProbeCardRead = False
                QST.OptionsParameters.DisableHdSelectRestore = False
                QST = Nothing
            End If
        Catch ex As Exception
            ExceptionHandler("Terminate", ex, ErrModId)
        End Try


    End Sub
#Region "Operator Mode Production"
    '/// Purpose:    GradeHead - Grades Head In Quasi Going From Test-Flow File To OPL Outputs
    Public Sub GradeHeadTerminate(ByRef GradeHead As String) Implements ihCallBacks.GradeHeadTerminate
        ' Stores the grade at the die whose production-axis coordinate is the current head. For
        ' RowThenCol with CurDieVector (3,0) and CurrentHead 5, the outcome goes to (3,5); in
        ' column order, CurrentHead 5 with Y=2 goes to (5,2). GetGradePurposeNumber turns the
        ' grade text into the stored value.
        Try
            If Not IgnoreQSTEvents Then  ' bypass the main driver when other mech drivers are on'
                If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                    objWaferDesc.Blocks(objProber.CurrentBlock).TestOutcome(New Point(objProber.CurDieVector.X, QST.QuasiParameters.CurrentHead)) =
                        GetGradePurposeNumber(GradeHead)
                Else
                    objWaferDesc.Blocks(objProber.CurrentBlock).TestOutcome(
                        New Point(QST.QuasiParameters.CurrentHead, objProber.CurDieVector.Y)) = GetGradePurposeNumber(GradeHead)
                End If

            End If
        Catch ex As Exception
            ExceptionHandler("GradeHeadTerminate", ex, ErrModId)
        End Try
    End Sub
#End Region


    Public Sub SingleTestGradeTestInitiate(ByRef TestObj As Object, ByRef RsltIDX As Short) Implements ihCallBacks.SingleTestGradeTestInitiate

    End Sub

    Public Sub SingleTestGradeTestTerminate(ByRef TestObj As Object, ByRef RsltIDX As Short) Implements ihCallBacks.SingleTestGradeTestTerminate

    End Sub

    Public Sub LoadOnTest() Implements ihCallBacks.LoadOnTest

    End Sub

    Public Sub LoadOnStress() Implements ihCallBacks.LoadOnStress

    End Sub

    Public Sub RetestSlider() Implements ihCallBacks.RetestSlider

    End Sub

    Public Sub ConnectHead(ByRef doConnect As Byte) Implements ihCallBacks.ConnectHead

    End Sub

    Public Sub CurrentHeadTerminate(ByVal hdNum As Short) Implements ihCallBacks.CurrentHeadTerminate

    End Sub

    Public Sub GetChannels(ByRef Channels() As Short) Implements ihCallBacks.GetChannels

    End Sub


    Public Function GetNewProperties2(ByRef propDetails(,) As String) As Object Implements ihCallBacks.GetNewProperties2

    End Function

    Public Sub SetChannels(ByRef Channels() As Short) Implements ihCallBacks.SetChannels

    End Sub


    Public Sub SetupOpenClose(ByVal DoOpen As Boolean) Implements ihCallBacks.SetupOpenClose
    End Sub

    Public Sub StartStop(ByRef doStart As Boolean) Implements ihCallBacks.StartStop

    End Sub

    Public ReadOnly Property UserControl() As String Implements ihCallBacks.UserControl
        Get
            Return ""
        End Get
    End Property


#Region "Other Text Setup File Functions"
    Public ReadOnly Property WaferSetupFile() As String
        Get
            ' Reads the setup name from the shared wafer description that OpenMechDriverSetup
            ' loads.
            Return objWaferDesc.SetupName
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The values are distinct powers of two, so they combine as bit flags: Missing Or Suspended
    ''' gives 5.
    ''' </summary>
    Private Enum HDWOptStat
        Missing = 1
        DeadUnrec = 2
        Suspended = 4
        SkipCheckHealth = 8
        AppBusy = 16
    End Enum

End Class
