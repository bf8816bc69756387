' Drives a wafer prober over GPIB. Each operation writes a short text command ending in EOString,
' then does one of two things: it reads a text reply and cuts values from fixed positions or
' "Y…X…" pairs, or it waits for a service request and serial-polls a one-byte status that is
' compared with character codes. Connect must run first to create GPIBIF and GpibDevice.
' CheckForProberError and GetProberError turn prober failures into text and overwrite
' ErrorStringList. LoadWafer ends with setFeducial, which sets the wafer centre CurWC that slider
' moves add to block-relative die positions, and chuck moves that report completion feed a
' touchdown counter that can start tip cleaning.
Imports NationalInstruments.NI4882
Imports Quasi97

Public Class ClsDRAVOFENProberUF300
    ''' <summary>
    ''' Terminator appended to every command and expected at the end of replies. New sets it to
    ''' vbCrLf, and GetProberID strips Len(EOString) trailing characters from its reply on that
    ''' basis.
    ''' </summary>
    Public EOString As String

    ''' <summary>
    ''' Tag passed with each method name to ExceptionHandler so that reports identify this class.
    ''' </summary>
    Const ErrModId As String = "clsDRAVOFENProber:"

    ''' <summary>
    ''' Overwritten, never appended. GetProberError replaces it on every call, even with an empty
    ''' string, and failing commands copy their error text into it, so it only ever holds the latest
    ''' text.
    ''' </summary>
    Public ErrorStringList As String        'This string has the last error it sends the prober

    ''' <summary>
    ''' In seconds: every wait loop compares ElapsedTimems with LoadWaferTimeout * 1000, so the
    ''' start, load, alignment and unload waits give up after 250 s.
    ''' </summary>
    Const LoadWaferTimeout As Single = 250.0!
    ''' <summary>
    ''' Seconds of fixed delay that LoadWafer inserts after alignment when TestAllBlocks is 2; the
    ''' status bar shows the seconds counting up during it.
    ''' </summary>
    Const ReadWaferIDTimeout As Single = 25.0!
    ''' <summary>
    ''' ProbeTipClean_CleanTip divides it by 1000 because ExeCleanCmd takes seconds and multiplies
    ''' by 1000 again, so a cleaning command is waited for up to 600 s.
    ''' </summary>
    Const CleanTipTimeout As Single = 10 * 60 * 1000.0!  'timout in milliseconds

    Public ToggleReadBias As Boolean
    ''' <summary>
    ''' Set from the result of MoveToReferenceDie in setFeducial. A 'G' status byte in
    ''' HandleUnproccessedSRQs clears it, and so does SetProberLoadParameters(False) after an unload
    ''' or when no wafer is left.
    ''' </summary>
    Private mvarRefDieAcquired As Boolean

    'the center of the wafer in machine coordinates(um)
    'machine coordinates are defined by the bottom left of the prober(0,0)

    Const mvarWCenterX As Single = 123861!
    ''' <summary>
    ''' Fallback centre: setFeducial copies these two constants into CurWC only when the prober is
    ''' neither probing nor found in the probe state.
    ''' </summary>
    Const mvarWCenterY As Single = 115710!
    ''' <summary>
    ''' Offset that the slider moves add to each block-relative die position before GoToWaferPos. It
    ''' stays at (0,0) until setFeducial runs, and WCenter hands out a copy because PointF is a
    ''' structure.
    ''' </summary>
    Private CurWC As PointF
    Private mvarRefDieLoc As PointF
    Private curWaferOrientation As Short    'degrees
    Private curProbeCardAngle As Single     'degrees
    ''' <summary>
    ''' LoadWafer compares this with 2; that value adds the fixed ReadWaferIDTimeout wait after
    ''' wafer alignment.
    ''' </summary>
    Public TestAllBlocks As Short
    ''' <summary>
    ''' GoToBBSlider reads BrokenBarRadius only when BrokenBarArc is True, and then places sliders
    ''' on a circular arc instead of on a straight line from bar point 1.
    ''' </summary>
    Public BrokenBarRadius As Single
    Public BrokenBarArc As Boolean
    Public lastReadWaferStatus As Integer
    Public LastWaferMap As String
    Public DontGoToDisabledDies As Boolean

    ''' <summary>
    ''' Probe checks UseCustomZ together with BrokenBar. When both are True it writes neither the
    ''' contact "Z" nor the separation "D" command, but it still waits and polls for a status byte.
    ''' </summary>
    Public UseCustomZ As Boolean
    Public CustomZHeight As Single
    Public CustomZTravelOffset As Single
    Public CustomZInProbeContact As Boolean

    '''''''''''''''''''''''''
    'NEW BROKEN BAR VARIABLES
    '
    Public brokenbarXOffset As Single     'offset of the base of the broken bar to the left of mvarRefDieLoc
    Public BrokenBarYoffset As Single     'offset of the base of the broken bar below the mvarRefDieLoc
    Public BrokenBarAnglePerStep As Single 'angle of broken bar that each step(slider) moves in degrees
    Public BrokenBarArcCenterAngle As Single 'what is the center angle of the arc of the broken bar
    Public BrokenBarWidthTheta As Single
    Public BrokenBarHeight As Single
    Public BrokenBarWidth As Single
    Public PartAngle As Single
    Public PartRadius As Single
    Public BBBarAutoCalculatePitch As Boolean 'should the sliders be automatically placed on the
    '  broken bar or placed according to BrokenBarYpitch and BrokenBarXpitch
    ' used to determine if the pitch is automatically calculated
    ' or set by dev parameters.
    ' The standard mode for the broken bar is AutoCalculatePitch = true
    ' the standard mode places the sliders at the
    ' same degree offset from each other.  the min dist from the base of the
    ' slider to the slider is calculated automatically
    ' each slider should touch the other.
    '
    '''''''''''''''''''''''''''
    ' end of new broken bar variables
    Public waferPartID As String = ""

    ''' <summary>
    ''' Held WithEvents and set only through the write-only VideoRef property.
    ''' </summary>
    Dim WithEvents LocalVideoRef As clsVideo
    ''' <summary>
    ''' Assigning a WithEvents field rebinds any Handles clauses to the new object. An exception
    ''' raised by the assignment goes to ExceptionHandler instead of reaching the caller.
    ''' </summary>
    Public WriteOnly Property VideoRef() As clsVideo
        Set(ByVal value As clsVideo)
            Try
                LocalVideoRef = value
            Catch ex As Exception
                ExceptionHandler("VideoRef", ex, ErrModId)
            End Try
        End Set
    End Property

    'Auto log changing
    Private AutoLogWafID As String
    ''' <summary>
    ''' Last wafer ID, block type name, block, row and column seen by AutoLogChange. It compares the
    ''' current values with these to decide whether to open a new log, and it overwrites them on
    ''' every call.
    ''' </summary>
    Private AutoLogBlckType As String
    Private AutoLogBlock As Short
    Private AutoLogRow As Short
    Private AutoLogColumn As Short


    'Prober Parameters stuff
    Public Class DeviceParametersResult
        'Device Parameters
        Public WaferName() As String
        ''' <summary>
        ''' Each member of DeviceParametersResult is a three-slot string array. Slot 0 receives the
        ''' value cut from the "ku" reply, slot 1 holds its length and slot 2 its 1-based start.
        ''' SetDeviceParametersBits writes slots 1 and 2 as text, and they are converted back with
        ''' CInt or CShort when parsing.
        ''' </summary>
        Public WaferSize() As String
        Public FlatOrientationAngle() As String
        Public XAxis() As String
        Public YAxis() As String
        Public XThetaINTChip() As String
        Public YThetaINTChip() As String
        Public XStartPosition() As String
        Public YStartPosition() As String
        Public AlignmentAxis() As String
        Public ChipSizeCheck() As String
        Public XAlignmentSize() As String
        Public YAlignmentSize() As String
        Public ProbeSize() As String
        Public TargetSense() As String
        Public TargetPositionX1() As String
        Public TargetPositionY1() As String
        Public TargetPositionX2() As String
        Public TargetPositionY2() As String
        Public StandardChipX() As String
        Public StandardChipY() As String
        Public TargetPatternCheck() As String
        Public ReferenceChipX() As String
        Public ReferenceChipY() As String
        Public FlatOrientationSelect() As String
        Public NumberOfFlat() As String
        Public FlatOrientationPosition() As String
        Public ProbeAreaSelect() As String
        Public EdgeCorrect() As String
        Public SampleProbe() As String
        Public SampleStep1X() As String
        Public SampleStep1Y() As String
        Public SampleStep2X() As String
        Public SampleStep2Y() As String
        Public SampleStep3X() As String
        Public SampleStep3Y() As String
        Public SampleStep4X() As String
        Public SampleStep4Y() As String
        Public SampleStep5X() As String
        Public SampleStep5Y() As String
        Public SampleStep6X() As String
        Public SampleStep6Y() As String
        Public SampleStep7X() As String
        Public SampleStep7Y() As String
        Public SampleStep8X() As String
        Public SampleStep8Y() As String
        Public PassNet() As String
        Public ILLUMMode() As String
        Public StartPOSI() As String
        Public MicroPOSI() As String
        Public AlignAxis() As String
        Public AutoFocus() As String
        Public XAlignSize() As String
        Public YAlignSize() As String
        Public MonitorChipX() As String
        Public MonitorChip() As String
        Public MonitorChipSizeX() As String
        Public MonitorChipSizeY() As String
        Public MultiChipNumber() As String
        Public MultiLocation() As String
        Public UnloadStop() As String
        Public StopCounter() As String
        Public TestRejectCassette() As String
        Public AlignRejectCassette() As String
        Public ContinuousProcess() As String
        Public ContinuousPreset() As String
        Public SkipChipRow() As String
        Public CheckBackCount() As String
        Public RejectWaferCount() As String
        Public PolishAfterCheckBack() As String
        Public PolishNeedleCleaning() As String
        Public ZCount() As String
        Public ChipCount() As String
        Public WaferCount() As String
        Public OverDriveNeedleCleaning() As String
        Public TotalCountNeedlecleaninglimit() As String
        Public HotChuckTemp() As String
        Public PresetAddressX() As String
        Public PresetAddressY() As String

        ''' <summary>
        ''' ReDim (2) gives indices 0 to 2, exactly the value, length and start slots;
        ''' GetDeviceParameterInfo uses no index beyond them.
        ''' </summary>
        Sub New()
            ReDim WaferName(2)
            ReDim WaferSize(2)
            ReDim FlatOrientationAngle(2)
            ReDim XAxis(2)
            ReDim YAxis(2)
            ReDim XThetaINTChip(2)
            ReDim YThetaINTChip(2)
            ReDim XStartPosition(2)
            ReDim YStartPosition(2)
            ReDim AlignmentAxis(2)
            ReDim ChipSizeCheck(2)
            ReDim XAlignmentSize(2)
            ReDim YAlignmentSize(2)
            ReDim ProbeSize(2)
            ReDim TargetSense(2)
            ReDim TargetPositionX1(2)
            ReDim TargetPositionY1(2)
            ReDim TargetPositionX2(2)
            ReDim TargetPositionY2(2)
            ReDim StandardChipX(2)
            ReDim StandardChipY(2)
            ReDim TargetPatternCheck(2)
            ReDim ReferenceChipX(2)
            ReDim ReferenceChipY(2)
            ReDim FlatOrientationSelect(2)
            ReDim NumberOfFlat(2)
            ReDim FlatOrientationPosition(2)
            ReDim ProbeAreaSelect(2)
            ReDim EdgeCorrect(2)
            ReDim SampleProbe(2)
            ReDim SampleStep1X(2)
            ReDim SampleStep1Y(2)
            ReDim SampleStep2X(2)
            ReDim SampleStep2Y(2)
            ReDim SampleStep3X(2)
            ReDim SampleStep3Y(2)
            ReDim SampleStep4X(2)
            ReDim SampleStep4Y(2)
            ReDim SampleStep5X(2)
            ReDim SampleStep5Y(2)
            ReDim SampleStep6X(2)
            ReDim SampleStep6Y(2)
            ReDim SampleStep7X(2)
            ReDim SampleStep7Y(2)
            ReDim SampleStep8X(2)
            ReDim SampleStep8Y(2)
            ReDim PassNet(2)
            ReDim ILLUMMode(2)
            ReDim StartPOSI(2)
            ReDim MicroPOSI(2)
            ReDim AlignAxis(2)
            ReDim AutoFocus(2)
            ReDim XAlignSize(2)
            ReDim YAlignSize(2)
            ReDim MonitorChipX(2)
            ReDim MonitorChip(2)
            ReDim MonitorChipSizeX(2)
            ReDim MonitorChipSizeY(2)
            ReDim MultiChipNumber(2)
            ReDim MultiLocation(2)
            ReDim UnloadStop(2)
            ReDim StopCounter(2)
            ReDim TestRejectCassette(2)
            ReDim AlignRejectCassette(2)
            ReDim ContinuousProcess(2)
            ReDim ContinuousPreset(2)
            ReDim SkipChipRow(2)
            ReDim CheckBackCount(2)
            ReDim RejectWaferCount(2)
            ReDim PolishAfterCheckBack(2)
            ReDim PolishNeedleCleaning(2)
            ReDim ZCount(2)
            ReDim ChipCount(2)
            ReDim WaferCount(2)
            ReDim OverDriveNeedleCleaning(2)
            ReDim TotalCountNeedlecleaninglimit(2)
            ReDim HotChuckTemp(2)
            ReDim PresetAddressX(2)
            ReDim PresetAddressY(2)
        End Sub
    End Class
    ''' <summary>
    ''' Filled by GetDeviceParameterInfo on every GetDeviceParameters call. The same object is
    ''' reused, so earlier values are overwritten in place.
    ''' </summary>
    Public DevParams As DeviceParametersResult = New DeviceParametersResult

    ''' <summary>
    ''' Set True when a wafer ends loading with 'F' or the prober is found in the probe state.
    ''' StopProber, SetProberLoadParameters and 'U' or 'Z' status bytes clear it. setFeducial reads
    ''' it to skip the probe-state check.
    ''' </summary>
    Public Property Probing As Boolean
    ''' <summary>
    ''' Records the argument of the last Probe call, whether or not the prober confirmed it. The
    ''' pre-probe moves read it through ProbeinContact to restore the contact state afterwards.
    ''' </summary>
    Private mvarProbeinContact As Boolean
    ''' <summary>
    ''' Index into objWaferDesc.Blocks. MoveToBlock sets it, and the slider moves, EnableHeads and
    ''' AutoLogChange read it.
    ''' </summary>
    Public Property CurrentBlock As Short
    ''' <summary>
    ''' X is the die row and Y the column within CurrentBlock. The slider moves set it after moving,
    ''' and GetXYPositionInBlock falls back to it when no die is given.
    ''' </summary>
    Public Property CurDieVector As Point
    ''' <summary>
    ''' Selects the broken-bar branch of EnableHeads, where every head reads one row. Together with
    ''' UseCustomZ it also suppresses the Z and D commands in Probe.
    ''' </summary>
    Public Property BrokenBar As Boolean
    ''' <summary>
    ''' BrokenBarNumSliders, BarSetPt1X/Y and the two pitches are written by SetBBModeXY and read by
    ''' GoToBBSlider to compute each slider position.
    ''' </summary>
    Public Property BrokenBarNumSliders As Short
    Public Property BarSetPt1X As Integer
    Public Property BarSetPt1Y As Integer
    Public Property BrokenBarXPitch As Single
    Public Property BrokenBarYPitch As Single

    ''' <summary>
    ''' Starts as its own instance. GetDeviceParameterInfo then assigns DevParams to it, and because
    ''' DeviceParametersResult is a class, both names afterwards refer to one object.
    ''' </summary>
    Public DevParamList As DeviceParametersResult = New DeviceParametersResult
    Public PCardAlignRslt As ProbeCardAlignResult = New ProbeCardAlignResult
    Private mvarAbortTest As Boolean = False

    'Probe tip cleaning
    Public ProbeTipCleanEnabled As Boolean
    ''' <summary>
    ''' CheckForProbeTipClean counts towards a cleaning only when ProbeTipCleanEnabled,
    ''' ProbeTipCleanOnTouchdowns and a positive ProbeTipCleanEveryNTouchdowns are all set.
    ''' ProbeTipCleanEnabledInTests decides whether IncProbeTipCleanCounter checks at all.
    ''' </summary>
    Public ProbeTipCleanOnTouchdowns As Boolean
    Public ProbeTipCleanEveryNTouchdowns As Integer
    ''' <summary>
    ''' Chooses the command in ProbeTipClean_CleanTip: ctUnit sends "W" and ctBrush sends "WB". Any
    ''' other value shows an error and returns False.
    ''' </summary>
    Public ProbeTipCleanType As PTCleanTypes = PTCleanTypes.ctUnit
    Public ProbeTipCleanEnabledInTests As Boolean
    ''' <summary>
    ''' Backing field of ProbeTipCleanTouchdownCount. Increment the count through the property so
    ''' that the reset in its getter applies.
    ''' </summary>
    Private m_ProbeTipCleanTouchdownCount As Integer

    Public Enum PTCleanTypes
        ctUnit = 1
        ctBrush = 2
    End Enum

    ''' <summary>
    ''' Each value is a distinct power of two, so several states can be combined with Or and tested
    ''' with And.
    ''' </summary>
    Enum WaferStatusBits
        ProbeToPadSet = 1
        AutoAlignedTrained = 2
        WaferOnChuck = 4
        WaferProfiled = 8
        WaferEdgeProfiled = 16
        WaferAutoAligned = 32
    End Enum

    ''' <summary>
    ''' Pairs of width (_Size) and 1-based start (_Loc) within the "ni" reply. Each start is the
    ''' previous start plus its width (1+16=17, 17+8=25, … 97+2=99), so the fields cover characters
    ''' 1 to 98 without gaps.
    ''' </summary>
    Private Enum ProbeAlignBits
        DeviceName_Size = 16
        DeviceName_Loc = 1
        IndexSizeX_Size = 8
        IndexSizeX_Loc = 17
        IndexSizeY_Size = 8
        IndexSizeY_Loc = 25
        FlatOrientationAngle_Size = 3
        FlatOrientationAngle_Loc = 33
        ProbeTipOffsetLimitFromPadEdge_Size = 2
        ProbeTipOffsetLimitFromPadEdge_Loc = 36
        ProbeTipOffsetLimitFromPadCenter_Size = 2
        ProbeTipOffsetLimitFromPadCenter_Loc = 38
        ProbeTipHeightVariation_Size = 2
        ProbeTipHeightVariation_Loc = 40
        CardCenterX_Size = 8
        CardCenterX_Loc = 42
        CardCenterY_Size = 8
        CardCenterY_Loc = 50
        ProbeTipContactHeight_Size = 5
        ProbeTipContactHeight_Loc = 58
        WaferThickness_Size = 5
        WaferThickness_Loc = 63
        CardAngle_Size = 8
        CardAngle_Loc = 68
        MeasuredItems_Size = 4
        MeasuredItems_Loc = 76
        MaxSiteNum_Size = 3
        MaxSiteNum_Loc = 80
        MaxPadNum_Size = 4
        MaxPadNum_Loc = 83
        ProbeTipMeasuredYear_Size = 2
        ProbeTipMeasuredYear_Loc = 87
        ProbeTipMeasuredMonth_Size = 2
        ProbeTipMeasuredMonth_Loc = 89
        ProbeTipMeasuredDay_Size = 2
        ProbeTipMeasuredDay_Loc = 91
        ProbeTipMeasuredHour_Size = 2
        ProbeTipMeasuredHour_Loc = 93
        ProbeTipMeasuredMinute_Size = 2
        ProbeTipMeasuredMinute_Loc = 95
        ProbeTipMeasuredSecond_Size = 2
        ProbeTipMeasuredSecond_Loc = 97
    End Enum

    'Probe Card Align result
    Structure ProbeCardAlignResult
        ''' <summary>
        ''' Every field holds text. GetProbeCardAllignInfo fills the structure and stores its scaled
        ''' numeric fields back in their string form.
        ''' </summary>
        Dim DeviceName As String
        Dim IndexSizeX As String
        Dim IndexSizeY As String
        Dim FlatOrientationAngle As String
        Dim ProbeTipOffsetLimitFromPadEdge As String
        Dim ProbeTipOffsetLimitFromPadCenter As String
        Dim ProbeTipHeightVariation As String
        Dim CardCenterX As String
        Dim CardCenterY As String
        Dim ProbeTipContactHeight As String
        Dim WaferThickness As String
        Dim CardAngle As String
        Dim MeasuredItems As String
        Dim MaxSiteNum As String
        Dim MaxPadNum As String
        Dim ProbeTipMeasuredYear As String
        Dim ProbeTipMeasuredMonth As String
        Dim ProbeTipMeasuredDay As String
        Dim ProbeTipMeasuredHour As String
        Dim ProbeTipMeasuredMinute As String
        Dim ProbeTipMeasuredSecond As String
    End Structure

    Public ReadOnly Property RefDieAcquired() As Boolean
        Get
            Return mvarRefDieAcquired
        End Get
    End Property

    ''' <summary>
    ''' Reflects the last requested contact state, not a reading taken from the prober.
    ''' </summary>
    Public ReadOnly Property ProbeinContact() As Boolean
        Get
            Return mvarProbeinContact
        End Get
    End Property

    ''' <summary>
    ''' Returns a copy of CurWC, so changing the result does not move the stored centre.
    ''' </summary>
    Public ReadOnly Property WCenter() As PointF
        Get
            Return CurWC
        End Get
    End Property

    Public ReadOnly Property RefDieLoc() As PointF
        Get
            Return mvarRefDieLoc
        End Get
    End Property

    Public Property AbortTest() As Boolean
        Get
            Return mvarAbortTest
        End Get
        Set(ByVal value As Boolean)
            mvarAbortTest = value
        End Set
    End Property

    Public Function InitializeProber() As Boolean
        InitializeProber = False
    End Function

    ''' <summary>
    ''' LoadWafer, UnloadWafer and ExeCleanCmd call this before their main command, so that status
    ''' bytes and replies left from earlier work are not read as the answer to the new command.
    ''' </summary>
    Public Sub HandleUnproccessedSRQs()
        'This routine checks the STB for an SRQ and then clears it accordingly
        'It also clears the buffer on the GPIB
        'and ensures that the Prober is not doing any un intended process
        'When the SRQ is detected here then obviously there is a Bug
        '----------------------------------------in the program
        Try
            Dim stb As Integer
            Dim holder As Double
            Dim tmpstr As String
            ' Caps the first loop at 50001 polls, so a prober that never reports a zero status
            ' byte still lets the loop end, after which the user is warned.
            holder = 0

            ' Device.Clear sends a GPIB selected device clear to this address before any polling
            ' starts.
            GpibDevice.Clear()

            '------------------------------------------------------------------------------------
            Do
                stb = GpibDevice.SerialPoll()           '<---sends the serial poll command(User Manual Page#7-10)

                ' Each serial poll returns one pending status byte and clears it, so polling
                ' continues until the prober reports 0. 'G' clears the reference-die flag, 'U' and
                ' 'Z' clear Probing and '[' sets it. '@', 'F', 'K' and any other byte are simply
                ' discarded.
                Select Case (stb)
                    Case Asc("G")
                        mvarRefDieAcquired = False
                    Case Asc("U")
                        Probing = False
                    Case Asc("Z")
                        Probing = False
                    Case Asc("[")
                        Probing = True

                    Case Asc("@")
                    Case Asc("F")
                    Case Asc("K")
                End Select
                holder += 1
            Loop While stb <> 0 And holder <= 50000
            '----------------------------------------------------------------------------

            If holder > 50000 Then gUserMSGBox("Infinite Loop Occured" & vbCrLf & _
                                             "Prober STB Handshaking Was Probably Not Enabled" & vbCrLf & _
                                             "Program Will Not Work Correctly" & vbCrLf & _
                                             "Please Enable STB Handshaking On The Prober", MsgBoxStyle.OkOnly, "SolbeZa")

            '''''''Now Clear the GPIB Buffer''''''''''''''''''''''
            GpibDevice.IOTimeout = TimeoutValue.T10ms
            ' Second phase: with the 10 ms timeout, each ReadString either returns text still
            ' waiting on the bus or throws, and the exception is swallowed. The loop stops after
            ' the first empty read or after 11 reads; holder exceeds 10 only when all 11 reads
            ' returned text.
            tmpstr = ""
            holder = 0
            Do
                ' A read that times out leaves nothing, so an emptied buffer ends the loop.
                tmpstr = ""
                Try
                    tmpstr = GpibDevice.ReadString
                    ' Polling after each read clears any service request raised with the drained
                    ' reply. A failed poll is ignored in the same way as a failed read.
                    stb = GpibDevice.SerialPoll()       '<---sends the serial poll command(User Manual Page#7-10)
                Catch

                End Try

                holder += 1
                Try
                    ' This poll sits in its own Try, so it still runs when ReadString threw before
                    ' reaching the first poll.
                    stb = GpibDevice.SerialPoll
                Catch ex As Exception

                End Try


            Loop While tmpstr <> "" And holder <= 10
            If holder > 10 Then MsgBox("Error in Clearing GPIB Read Buffers" + vbCrLf + _
                                       "GPIB Communication will not work Proberly", MsgBoxStyle.Information, Nothing)
            ' Puts back the 3 s timeout that the other commands use.
            GpibDevice.IOTimeout = TimeoutValue.T3s

        Catch ex As Exception
            ExceptionHandler("HandleUnprocessedSRQs", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the addresses of all listeners that GPIBIF finds, preceded by an empty entry, so
    ''' devs(i) for i ≥ 1 is listener i − 1. With two listeners, devs has three elements. GPIBIF is
    ''' the board object that Connect creates.
    ''' </summary>
    Public Sub ScanBus(ByRef devs() As String)
        Dim listeners As AddressCollection = GPIBIF.FindListeners
        Dim scanres As New List(Of String)
        ' The leading empty entry is added even when no listener is found, so devs never comes
        ' back empty.
        scanres.Add("")
        For ii As Integer = 0 To listeners.Count - 1
            scanres.Add(listeners.Item(ii).ToString)
        Next
        devs = scanres.ToArray
    End Sub


    ''' <summary>
    ''' A non-negative addr opens board BoardIndex and a device at that primary address, with
    ''' secondary address 0 and a 3 s I/O timeout. A negative addr, the default, only sets Simulate
    ''' and creates no GPIB objects.
    ''' </summary>
    Sub Connect(Optional ByVal addr As Short = -1)
        '''''''''''''This changes the line description routine to ask you for the GPIB address of the device and the board you want to use for the GPIB communication''''''
        Dim response As Integer = 1

        If addr >= 0 Then
            GPIBIF = New Board(BoardIndex)
            GpibDevice = New Device(BoardIndex, CByte(addr), 0, TimeoutValue.T3s)
            ' Reads end on a line feed compared on all eight bits. A reply terminated by CrLf
            ' therefore arrives with both characters, which is why the parsers strip the
            ' terminator themselves.
            GpibDevice.EndOfStringCharacter = Asc(vbLf)
            GpibDevice.EndOfStringComparison = EndOfStringComparison.EightBit
            GpibDevice.TerminateReadOnEndOfString = True
            modGPIB.PrimaryAddress = CByte(addr)        '1 based
            ' If nothing answers at that address, response becomes −1 and the device clear and
            ' ConnectSRQHandler are skipped, although GpibDevice has already been created.
            If Not GPIBIF.FindListener(New Address(CByte(addr))) Then response = -1

            ''IMPORTANT--The commands for starting the prober THEN telling the GpibDevice to wait for 
            'The assertion of the SRQ line must be wriiten separately...
            'You cannot send the Prober command and then tell the device that the SRQ line has been asserted IN THE SAME COMMAND
            If response <> -1 Then
                ' The device is cleared before ConnectSRQHandler is called, and both happen only
                ' after the address answered.
                GpibDevice.Clear()
                ConnectSRQHandler()
            End If
        Else
            Simulate = True
        End If
    End Sub

    ''' <summary>
    ''' Sets Probing and mvarRefDieAcquired to the same value. It is called with False after a
    ''' successful unload and when LoadWafer finds no wafer left to test.
    ''' </summary>
    Sub SetProberLoadParameters(ByRef value As Boolean)

        Probing = value
        mvarRefDieAcquired = value
    End Sub

    ''' <summary>
    ''' Sends "B". The reply has spaces trimmed, the Len(EOString) trailing characters removed and
    ''' its first character dropped, so "xABC" followed by CrLf gives "ABC".
    ''' </summary>
    Function GetProberID() As String
        IBWrite("B" + EOString)
        Dim tmpstr As String
        tmpstr = Space(18)
        tmpstr = IBRead()
        tmpstr = Trim(tmpstr)
        tmpstr = Trim(Left(tmpstr, Len(tmpstr) - Len(EOString)))

        GetProberID = Mid(tmpstr, 2, Len(tmpstr) - 1)
    End Function
    ''' <summary>
    ''' Sends "ms", drops the terminator and the first two characters, and decodes the rest. With
    ''' two characters left, the first is the cassette flag and the second the lot state. Otherwise
    ''' the cassette flag counts as blank and the whole remainder is compared with the lot codes.
    ''' "WR" gives "Cassette process going on: Lot process going on"; an unrecognised code leaves
    ''' only the cassette text or an empty string.
    ''' </summary>
    Function GetProberStatus() As String
        GetProberStatus = ""
        Dim stat1str, stat2str As String
        Dim tmpstr As String
        'Presently Getting detailed Prober Status- Should Return Short Status later
        IBWrite("ms" + EOString)
        tmpstr = Space(18)
        tmpstr = IBRead()
        tmpstr = Trim(Left(tmpstr, tmpstr.Length - Len(EOString)))
        tmpstr = Mid(tmpstr, 3, Len(tmpstr) - 2)
        If Len(tmpstr) = 2 Then                        'Get Returned Status to two parts
            stat1str = Mid(tmpstr, 1, 1)               'Decode the First Status Part
            stat2str = Mid(tmpstr, 2, 1)
        Else
            stat1str = " "                             'Decode the First Status Part
            stat2str = tmpstr
        End If

        Select Case stat1str
            Case "W"
                GetProberStatus = "Cassette process going on: "
            Case " "
                GetProberStatus = "Cassette process not going on: "
        End Select
        'Decode the Second Status Part
        Select Case stat2str
            Case "I"
                GetProberStatus = GetProberStatus + "Waiting for the lot to start"
            Case "C"
                GetProberStatus = GetProberStatus + "Card replacement going on"
            Case "R"
                GetProberStatus = GetProberStatus + "Lot process going on"
            Case "E"
                GetProberStatus = GetProberStatus + "Waiting for the operator's help in an error"
        End Select


    End Function
    ''' <summary>
    ''' Sends "O" and returns the processed reply without parsing it.
    ''' </summary>
    Public Function GetOnWaferInfo() As String
        'This function gets the infomation on the current die the probe is on
        'The information includes XYcoordinates,binning info,current block and disabled status
        Dim tmpstr As String


        IBWrite("O" + EOString)
        tmpstr = Space(80)
        tmpstr = IBRead()

        GetOnWaferInfo = ProcessStringStripLeftnRight(tmpstr, "O", EOString)
    End Function

    ''' <summary>
    ''' Sends "Q" and splits the processed reply at "X". The part before it carries the Y index
    ''' after one leading character, and the part after it carries the X index, so "Y005X012" gives
    ''' yloc 5 and xloc 12. An empty reply leaves both arguments unchanged.
    ''' </summary>
    Public Sub GetXYIndexCoordinates(ByRef xloc As Integer, ByRef yloc As Integer)
        'This routine will read the current XY indexcoordinates from the GPIB
        'buffer and assign the coordinates to the appropriate variables
        Dim tmpstr As String
        Dim wtmpstr As String
        Dim strarray() As String

        IBWrite("Q" + EOString)
        tmpstr = Space(14)
        tmpstr = IBRead()
        wtmpstr = ProcessStringStripLeftnRight(tmpstr, "Q", EOString)
        If wtmpstr <> "" Then
            strarray = Split(wtmpstr, "X")
            yloc = CInt(Mid(strarray(0), 2, Len(strarray(0)) - 1))
            xloc = CInt(strarray(1))
        End If
    End Sub

    ''' <summary>
    ''' Uses the same "Y…X…" layout as the "Q" reply but for the "R" position, with both values
    ''' divided by 10: "Y012345X006789" gives yloc 1234.5 and xloc 678.9. The reply must contain an
    ''' "X"; otherwise strarray(1) does not exist and an exception reaches the caller.
    ''' </summary>
    Public Sub GetXYCoordinates(ByRef xloc As Single, ByRef yloc As Single)
        'This routine will read the current XY coordinates from the GPIB
        'buffer and assign the coordinates to the appropriate variables
        'xloc and yloc.
        Dim tmpstr As String
        Dim wtmpstr As String
        Dim strarray() As String

        tmpstr = Space(30)

        IBWrite("R" & objProber.EOString)
        tmpstr = IBRead()
        wtmpstr = ProcessStringStripLeftnRight(tmpstr, "R", objProber.EOString)
        strarray = Split(wtmpstr, "X")
        yloc = CSng(Mid(strarray(0), 2, Len(strarray(0)) - 1)) / 10

        xloc = CDbl(strarray(1)) / 10.0
    End Sub

    ''' <summary>
    ''' Sends "J", waits for a service request or the timeout, and returns the polled status byte as
    ''' decimal text rather than as a character.
    ''' </summary>
    Function MoveToNextDie() As String
        'This routine causes the prober to move the prober to the next
        'die in the block and returns the prober's status(health status)

        IBWrite("J" + EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        Dim l_stb As SerialPollFlags
        l_stb = GpibDevice.SerialPoll()                 '<---sends the serial poll command(User Manual Page#7-10)

        ' A status of exactly 67 counts one touchdown and lets IncProbeTipCleanCounter start a
        ' cleaning if the limit is reached. Any other byte is only returned.
        If l_stb = 67 Then
            IncProbeTipCleanCounter(True)
        End If

        MoveToNextDie = CStr(l_stb)
    End Function
    ''' <summary>
    ''' Expects the prober to raise a service request on its own; no command is written before the
    ''' first wait.
    ''' </summary>
    Function StartWaferTesting() As Boolean
        'This is an important command.  It initiates the prober to start 
        'testing.  It should be used before the start of the testing process for
        'the details on the process refer to the User's manual page#6-16
        Dim responseOK As String
        Dim tmpstr As String
        Dim stb As Integer
        Dim rtnval As Boolean
        Dim xloc, yloc As Integer

        tmpstr = ""
        rtnval = True
        responseOK = True

        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)   'wait for an SRQ signifying command has been completed   'if the status byte = SRQ_WAF_LOD Then
        ' A GPIB error, or a wait that ended without a service request, ends the function with
        ' False before anything is sent.
        If (GpibDevice.LastStatus And GpibStatusFlags.Error) <> 0 Then Return False
        If (GpibDevice.LastStatus And GpibStatusFlags.DeviceServiceRequest) = 0 Then Return False
        stb = GpibDevice.SerialPoll()                   '<---sends the serial poll command(User Manual Page#7-10)
        If (GpibDevice.LastStatus And GpibStatusFlags.Error) <> 0 Then Return False
        'NOTE:  on prober there 
        '-----------is a pause before it sends ready status(hesitates)

        If stb = Asc("F") Then
            responseOK = Probe(True)
        End If

        ' A second poll decides whether the die loop runs; only a 'C' status starts it.
        stb = GpibDevice.SerialPoll()                   '<---sends the serial poll command(User Manual Page#7-10)
        If stb = Asc("C") Then
            GetOnWaferInfo()

            ' Fifty steps. Each reads the index position, writes "F" on odd steps and "P" on even
            ' ones, then steps with MoveToNextDie, whose 67 status also counts touchdowns.
            For ii As Integer = 1 To 50

                GetXYIndexCoordinates(xloc, yloc)
                If ii Mod 2 = 0 Then
                    IBWrite("P" + EOString)
                Else
                    IBWrite("F" + EOString)
                End If

                MoveToNextDie()

                stb = GpibDevice.SerialPoll()
                If stb <> Asc("C") Then
                End If
            Next
        End If

        ' Error text found afterwards makes the result False and is kept in ErrorStringList.
        If CheckForProberError(tmpstr) = True Then
            responseOK = False
            rtnval = False
            ErrorStringList = tmpstr
        End If

        Return rtnval

    End Function
    ''' <summary>
    ''' Writes "st" itself and polls in a loop with DoEvents instead of Wait, so the user interface
    ''' keeps running for up to LoadWaferTimeout seconds.
    ''' </summary>
    Function Start() As Boolean
        'This is an important command.  It initiates the prober to start
        'testing.  It also loads the wafer.  It will only work if the wafer
        'is present or can be automatically loaded into the prober for the
        'details on the process refer to the User's manual page#6-16

        'Returns the Status of The Command Execution

        'NOTE: The Enable GPIB command on the prober must be ON for this command to work
        '------properly when using GPIB
        Dim tmpstr As String = ""
        Dim stb As Integer
        Dim rtnval As Boolean
        Dim watch As CStopWatchMM = New CStopWatchMM
        rtnval = True
        IBWrite("st" + EOString)
        watch.Reset()

        Do
            System.Windows.Forms.Application.DoEvents()
            stb = GpibDevice.SerialPoll
        Loop Until watch.ElapsedTimems >= LoadWaferTimeout * 1000.0F Or stb <> 0

        ' 'x' means success and 'y' failure. Any other non-zero byte leaves the result True, and a
        ' 0 after the timeout gives False.
        If stb <> 0 Then
            Select Case stb
                Case Asc("x")
                    rtnval = True
                Case Asc("y")
                    rtnval = False
            End Select
        Else
            rtnval = False
        End If

        ' An error found afterwards overrides even an 'x' success.
        If CheckForProberError(tmpstr) = True Then
            rtnval = False
            ErrorStringList = tmpstr
        End If

        Return rtnval


    End Function

    ''' <summary>
    ''' Sends "K". Only a 'Z' status counts as stopped and clears Probing, and error text found
    ''' afterwards still turns the result False.
    ''' </summary>
    Public Function StopProber() As Boolean
        Dim tmpstr As String
        Dim stb As Integer
        Dim rtnval As Boolean
        tmpstr = ""
        rtnval = True
        IBWrite("K" + EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        stb = GpibDevice.SerialPoll()
        If stb = Asc("Z") Then
            rtnval = True
            Probing = False
        Else
            rtnval = False
        End If
        If CheckForProberError(tmpstr) = True Then
            rtnval = False
            ErrorStringList = tmpstr
        End If
        Return rtnval
    End Function

    ''' <summary>
    ''' The result is True for 'C' and 'D'. Any other byte fails only if CheckForProberError finds
    ''' error text, so an unexpected byte with no error text still returns True.
    ''' </summary>
    Function Probe(ByRef doProbe As Boolean) As Boolean
        'This command causes the prober's needles to come in
        'contact with the sample if flag is set(true) or go out of contact
        'if the flag is set(false). It also waits for the 
        'appropriate response from the prober depending on the flag 
        'to signify the completion of the command before return
        Dim tmpstr As String
        Dim stb As Integer
        Dim rtnval As Boolean
        tmpstr = ""
        rtnval = True
        If doProbe Then
            If (BrokenBar And UseCustomZ) = False Then
                IBWrite("Z" + EOString)                'put the prober in the down position
            End If
        Else
            If (BrokenBar And UseCustomZ) = False Then
                IBWrite("D" + EOString)                'put the prober in the up position
            Else
                If UseCustomZ Then

                End If
            End If
        End If


        ' The wait and poll run even when no command was written, so in the custom-Z broken-bar
        ' mode the result depends on whatever status the prober raises within the timeout.
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)

        stb = GpibDevice.SerialPoll()
        Select Case stb
            Case Asc("C")
                rtnval = True
                ' Adds to the touchdown count directly through the property, so Probe itself never
                ' triggers a cleaning check.
                ProbeTipCleanTouchdownCount += 1    'increment the accumulator for touchdowns
            Case Asc("D")
                rtnval = True
            Case Else
                If CheckForProberError(tmpstr) = True Then
                    rtnval = False
                    ErrorStringList = tmpstr
                End If
        End Select

        ' Set to the requested state even when the prober reported a failure.
        mvarProbeinContact = doProbe

        Probe = rtnval

    End Function

    ''' <summary>
    ''' Sequence: TurnOnOffLedPower(True), drain service requests, then read the next cassette and
    ''' slot, the cassette status and the wafer status. Next it either starts ("st") or loads the
    ''' next wafer ("L"), checks errors, waits for alignment and calls setFeducial. The result is
    ''' True only when alignment ends with 'F', or when forceNextWafer is False and the wafer is
    ''' already on the chuck.
    ''' </summary>
    Public Function LoadWafer(ByRef forceNextWafer As Boolean, Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean
        Dim stb As Integer
        'This routine causes the prober to go through all the steps
        'that are necessary to load a wafer, this includes moving the stage out
        'of the way, loading the wafer and aligning it so that it is ready for testing
        Dim watch As CStopWatchMM = New CStopWatchMM
        Dim rtnval As Boolean
        Dim errStr As String = ""
        Dim ErrFlag As Boolean
        Dim wafStat As String = ""
        Dim cstStat As String = ""
        Dim nxt_wafloc As Short
        Dim nxt_wafslot As Short
        Dim wafersLeftToTest As Short
        Dim LastWafer As Boolean
        Dim wafStatParts() As String
        Dim strLogParameters As String = ""
        ' Every Exit Function still runs the outer Finally, so TurnOnOffLedPower(False) happens on
        ' each return, including the early already-loaded return and the exception path.
        LoadWafer = False
        Try
            Try
                ' When logging is on, each step appends "name=value;" text to strLogParameters,
                ' which is written out by LogErrors at each exit.
                If BlnLogErrors = True Then
                    strLogParameters = "********" & My.Application.Info.Version.Major & "." & _
                    My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & _
                    "--clsDRAVOFENProber:LoadWafer********;" & Now & ";"
                End If
                rtnval = True

                TurnOnOffLedPower(True)
                HandleUnproccessedSRQs()
                WaferNumberRequest(nxt_wafloc, nxt_wafslot, gfrmMain._sbar_Panel1)
                GetCassetteStatus(cstStat, False, gfrmMain._sbar_Panel1)
                ' Characters 3–4 of the cassette status hold the number of untested wafers,
                ' matching the labels GetCassetteStatus uses, so "0512…" gives 12.
                wafersLeftToTest = CShort(Mid(cstStat, 3, 2))
                ' The wafer status is split at "."; a leading 2 in either of the first two parts
                ' is treated as a wafer already loaded, so "2.1" sets ErrFlag.
                If GetWaferStatus(wafStat, gfrmMain._sbar_Panel1) Then
                    wafStatParts = Split(wafStat, ".")
                    If CDbl(Left(wafStatParts(0), 1)) = 2 Or CDbl(Left(wafStatParts(1), 1)) = 2 Then
                        ErrFlag = True
                    Else
                        ErrFlag = False
                    End If
                End If
                If BlnLogErrors = True Then
                    strLogParameters = strLogParameters & "CasseteNumber=" & CStr(nxt_wafloc) & _
                    " -- SlotNumber=" & CStr(nxt_wafslot) & " -- CassetteStatus=" & cstStat & _
                    " -- WafersLefttoTest=" & CStr(wafersLeftToTest) & " -- WaferStatus=" & wafStat & _
                    " -- WaferAlreadyLoaded=" & CStr(ErrFlag) & " -- forceNextWafer=" & CStr(forceNextWafer) & ";"
                End If
                ' Normal path: a wafer already loaded returns True at once with Probing set and no
                ' command sent. Otherwise "st" is written and the status polled with DoEvents for
                ' up to LoadWaferTimeout seconds.
                If forceNextWafer = False Then
                    If ErrFlag = True Then
                        If sbar IsNot Nothing Then sbar.Text = "Wafer Already Loaded"
                        'Wafer is already loaded on to the chuck['check for prober state] ideally this condition should not occur
                        'in the code if is taken care of.
                        Probing = True
                        LoadWafer = True
                        If BlnLogErrors = True Then
                            strLogParameters = strLogParameters & "Wafer loaded-Exiting function;"
                            LogErrors(strLogParameters, True, ";")
                        End If
                        Exit Function
                    End If

                    If sbar IsNot Nothing Then sbar.Text = "Loading the wafer"
                    IBWrite("st" & EOString)
                    watch.Reset()
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        stb = GpibDevice.SerialPoll
                    Loop Until watch.ElapsedTimems >= LoadWaferTimeout * 1000.0F Or stb <> 0
                    ' 'x' continues, 0 means the poll loop timed out, and 'y' fails. Any other
                    ' non-zero byte only updates the status bar and log and leaves rtnval True, so
                    ' the error check below decides.
                    Select Case stb
                        Case Asc("x")
                            rtnval = True
                            If sbar IsNot Nothing Then sbar.Text = "Trying to Load wafer.."
                            If BlnLogErrors = True Then
                                strLogParameters = strLogParameters & "Trying to Load wafer.. SRQ = 120;"
                            End If
                        Case 0      'Time out
                            rtnval = False
                            errStr = "Load Wafer Timed Out"
                            If BlnLogErrors = True Then
                                strLogParameters = strLogParameters & "Load Wafer Timed Out;"
                            End If
                        Case Else
                            If stb = Asc("y") Then
                                rtnval = False
                                If sbar IsNot Nothing Then sbar.Text = "Load wafer failed -"
                                If BlnLogErrors = True Then
                                    strLogParameters = strLogParameters & "Load Wafer Failed while Loading: SRQ = 121;"
                                End If
                            Else
                                If sbar IsNot Nothing Then sbar.Text = "Load wafer failed -"
                                If BlnLogErrors = True Then
                                    strLogParameters = strLogParameters & "Load Wafer Failed while Loading: SRQ = " & CStr(stb) & ";"
                                End If
                            End If
                    End Select
                Else
                    ' Forced path: And binds tighter than Or, so LastWafer is set either when the
                    ' wafer is already loaded from cassette 5 or 6, or when no untested wafers
                    ' remain. "L" is written in both cases.
                    If ErrFlag = True And (CInt(nxt_wafloc) = 5 Or CInt(nxt_wafloc) = 6) Or wafersLeftToTest = 0 Then
                        LastWafer = True
                    End If
                    IBWrite("L" & EOString)
                End If


                ' Prober error text, or the timeout text set above, fails the load only when it
                ' lacks "Information" and is not one of the listed progress messages. The listed
                ' strings begin with ": Code:=" or "Information: Code:=", the forms GetProberError
                ' builds for an unknown category letter or an 'I'.
                If CheckForProberError(errStr) = True Or errStr <> "" Then
                    If BlnLogErrors = True Then
                        strLogParameters = strLogParameters & "ErrorString=" & errStr & ";"
                    End If
                    If InStr(errStr, "Information") = 0 Then
                        If errStr <> ": Code:= 0413: ErrMsg:= WAFER LOADING....." And errStr <> ": Code:= 1400: ErrMsg:= PROBING....." And _
                        errStr <> ": Code:= 1837: ErrMsg:= WAFER sensing....." And _
                        errStr <> "Information: Code:= 0413: ErrMsg:= WAFER LOADING....." And _
                        errStr <> "Information: Code:= 1400: ErrMsg:= PROBING....." And _
                        errStr <> "Information: Code:= 1837: ErrMsg:= WAFER sensing....." Then
                            rtnval = False
                            ErrorStringList = errStr
                            If sbar IsNot Nothing Then sbar.Text = "Load wafer failed -" & errStr
                            If BlnLogErrors = True Then
                                strLogParameters = strLogParameters & "Load Wafer Failed Due to Prober Errorstring Error;"
                            End If
                        End If
                    End If
                End If ' rtnval
                ' The alignment phase is skipped after any failure or when LastWafer is set. A
                ' non-zero first poll is followed by ten more polls, each consuming one pending
                ' byte and, with logging on, recording it together with the error text.
                If rtnval = True And LastWafer = False Then
                    stb = GpibDevice.SerialPoll
                    If BlnLogErrors = True Then
                        strLogParameters = strLogParameters & "ResByte Before Allignment=" & CStr(stb) & ";"
                        errStr = GetProberError(True, True)
                        strLogParameters = strLogParameters & "Error Before Allignment=" & errStr & ";"
                    End If
                    If stb <> 0 Then
                        For pollNum As Short = 1 To 10
                            stb = GpibDevice.SerialPoll
                            If BlnLogErrors = True Then
                                strLogParameters = strLogParameters & CStr(pollNum) & ": ResByte During Allignment=" & CStr(stb) & ";"
                                errStr = GetProberError(True, True)
                                strLogParameters = strLogParameters & CStr(pollNum) & ": Error During Allignment=" & errStr & ";"
                            End If
                        Next
                    End If
                    ' Waits up to LoadWaferTimeout seconds for the end of alignment. Every
                    ' non-zero byte is appended to wafStat as "n:" for the log. 'P', 'Q', 17 and
                    ' 16 are reset to 0 so polling continues, and any other non-zero byte ends the
                    ' loop.
                    wafStat = ""
                    watch.Reset()
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        stb = GpibDevice.SerialPoll

                        If stb <> 0 Then
                            wafStat = wafStat & CStr(stb) & ":"
                            If stb = Asc("P") Or stb = Asc("Q") Or stb = 17 Or stb = 16 Then
                                stb = 0
                            End If
                        End If
                    Loop Until watch.ElapsedTimems >= LoadWaferTimeout * 1000.0F Or stb <> 0
                    If BlnLogErrors = True Then
                        strLogParameters = strLogParameters & "Timeelapsed for Wafer Allignment= " & CStr(watch.ElapsedTimems) & ";"
                        strLogParameters = strLogParameters & "SRQs During Wafer Allignment= " & wafStat & ";"
                    End If
                    If BlnLogErrors = True Then
                        errStr = GetProberError(True, True)
                        strLogParameters = strLogParameters & ": Error Before WaferIDReaddelay=" & errStr & ";"
                    End If
                    ' Cassette mode waits the full ReadWaferIDTimeout with DoEvents, whatever the
                    ' prober reports meanwhile.
                    If TestAllBlocks = 2 Then
                        watch.Reset()
                        Do
                            System.Windows.Forms.Application.DoEvents()
                            If sbar IsNot Nothing Then sbar.Text = _
                                    "Cassette Mode: Delay for Wafer ID Read: " & Math.Round(watch.ElapsedTimems / 1000.0F, 0) & _
                                    " / " & ReadWaferIDTimeout
                        Loop Until watch.ElapsedTimems >= ReadWaferIDTimeout * 1000.0F
                    End If

                    If BlnLogErrors = True Then
                        strLogParameters = strLogParameters & ": ReadWaferIDTimeout ElapsedTime = " & CStr(watch.ElapsedTimems) & ";"
                        errStr = GetProberError(True, True)
                        strLogParameters = strLogParameters & ": Error after WaferIDReaddelay=" & errStr & ";"
                    End If
                    If stb = Asc("Q") Then
                        stb = GpibDevice.SerialPoll
                        If BlnLogErrors = True Then
                            strLogParameters = strLogParameters & "SRQ81 Asserted after Allign = " & CStr(stb) & ";"
                        End If
                    End If
                    If stb = Asc("P") Then
                        stb = GpibDevice.SerialPoll
                        If BlnLogErrors = True Then
                            strLogParameters = strLogParameters & "SRQ80 Asserted after Allign = " & CStr(stb) & ";"
                        End If
                    End If
                    ' A final 'F' means ready: Probing is set and setFeducial is called on
                    ' objProber. Any other non-zero byte reads the error text and fails, and 0
                    ' means the alignment wait timed out.
                    If stb <> 0 Then


                        If stb = Asc("F") Then
                            If sbar IsNot Nothing Then sbar.Text = "Wafer Loading Done: Ready for Testing"
                            Probing = True
                            objProber.setFeducial()
                            If BlnLogErrors = True Then
                                strLogParameters = strLogParameters & "Load Successfull-Feducial set = " & CStr(stb) & ";"
                            End If
                        Else
                            errStr = GetProberError(True, True)
                            If sbar IsNot Nothing Then sbar.Text = "Load wafer failed -" & errStr

                            rtnval = False
                            If BlnLogErrors = True Then
                                strLogParameters = strLogParameters & "Load Un-Successfull-Feducial Not set = " & CStr(stb) & ";"
                            End If
                        End If
                    Else
                        rtnval = False
                        errStr = "Load Wafer Timed Out: Load Unsucessful"
                        If sbar IsNot Nothing Then sbar.Text = "Load wafer failed -" & errStr
                        If BlnLogErrors = True Then
                            strLogParameters = strLogParameters & "Load Un-Successfull-Feducial Not set-Time out = " & CStr(stb) & ";"
                        End If
                    End If
                ElseIf LastWafer = True Then
                    rtnval = False
                    If sbar IsNot Nothing Then sbar.Text = "No More Wafers To Test"
                    SetProberLoadParameters(False)
                    If BlnLogErrors = True Then
                        strLogParameters = strLogParameters & "Last wafer tested;"
                    End If

                End If
                LoadWafer = rtnval

                If BlnLogErrors = True Then
                    strLogParameters = strLogParameters & "Load Wafer final Success = " & CStr(rtnval) & ";"
                End If
                If BlnLogErrors = True Then
                    strLogParameters = strLogParameters & "Wafer loaded-Exiting function;"
                    LogErrors(strLogParameters, True, ";")
                End If
                Exit Function

            Catch ex As Exception
                ' After an exception the function returns False, because LoadWafer still holds the
                ' False assigned at entry.
                ExceptionHandler("LoadWafer", ex, ErrModId)
                If BlnLogErrors = True Then
                    strLogParameters = strLogParameters & "Wafer loaded-Exiting function: Failed;"
                    LogErrors(strLogParameters, True, ";")
                End If
                Exit Function
            End Try
        Finally
            TurnOnOffLedPower(False)
        End Try
    End Function

    'unloads the wafer
    Public Function UnloadWafer(Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean
        ' Writes "U" after draining old service requests, then polls once per gTimer.Wait(1000)
        ' for up to LoadWaferTimeout seconds. 'Q', 'P', 'S' and '^' are treated as in progress and
        ' ignored.
        Dim tmpstr As String = ""
        Dim stb As Integer
        Dim rtnval As Boolean
        Dim watch As CStopWatchMM = New CStopWatchMM

        ' The cursor is set back to Default at the end of the function.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If sbar IsNot Nothing Then sbar.Text = "Starting unloading wafer process"
        HandleUnproccessedSRQs()

        rtnval = True
        IBWrite("U" + EOString)
        If sbar IsNot Nothing Then sbar.Text = "UnLoading the wafer"
        watch.Reset()
        Do
            System.Windows.Forms.Application.DoEvents()
            stb = GpibDevice.SerialPoll
            If stb <> 0 Then
                If stb = Asc("Q") Or stb = Asc("P") Or stb = Asc("S") Or stb = Asc("^") Then
                    stb = 0
                End If
            End If
            gTimer.Wait(1000)
        Loop Until watch.ElapsedTimems >= LoadWaferTimeout * 1000.0F Or stb <> 0
        stb = CShort(Trim(CStr(stb)))
        ' Only 'G' counts as unloaded; it clears Probing and the reference-die flag. Every other
        ' byte, including 0 after the timeout, fails and stores the error text.
        Select Case stb
            Case Asc("G")
                rtnval = True
                If sbar IsNot Nothing Then sbar.Text = "Wafer Unloaded"
                SetProberLoadParameters(False)
                tmpstr = GetProberError(True, True)
            Case Else
                rtnval = False
                tmpstr = GetProberError(True, True)
                ErrorStringList = tmpstr
                If sbar IsNot Nothing Then sbar.Text = "Wafer Unload Error -" & tmpstr
        End Select

        ' A successful 'G' is still turned into False when CheckForProberError finds any error
        ' text, information messages included.
        If CheckForProberError(tmpstr) = True Then
            rtnval = False
            ErrorStringList = tmpstr
        End If
        UnloadWafer = rtnval
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Function
    ''' <summary>
    ''' Sends "z" and expects 't'. Any other byte reads the error text through GetProberError, which
    ''' also stores it in ErrorStringList, and the function returns False.
    ''' </summary>
    Public Function SetZProbePos() As Boolean

        Dim tmpstr As String
        Dim stb As Integer
        Dim rtnval As Boolean
        rtnval = True
        IBWrite("z" & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        stb = GpibDevice.SerialPoll()
        If stb <> Asc("t") Then
            rtnval = False
            tmpstr = GetProberError(True, True)
        End If
        Return rtnval
    End Function

    ''' <summary>
    ''' "i24" is the request RequestParameter would send for parameter 24.
    ''' </summary>
    Public Function ReadZPos() As Short

        IBWrite("i24" + EOString)

        Dim respstr As String = IBRead()
        Dim wtmpstr As String

        wtmpstr = ProcessStringStripLeftnRight(respstr, "i", EOString)

        ' A numeric, non-empty reply is returned as a Short; otherwise the result is 0, so 0 also
        ' stands for a missing reply.
        If Len(wtmpstr) <> 0 And IsNumeric(wtmpstr) Then
            Return Short.Parse(wtmpstr)
        End If
        Return 0

    End Function

    Public Function ProfileWafer() As Short
        'Return=0 if sucessful
        'Return=1 if not
    End Function
    Public Function AlignWafer() As Short
        'Return=0 if sucessful
        'Return=1 if not
    End Function
    ''' <summary>
    ''' Every path calls GetProberError(True, True), so the prober's code and message are read and
    ''' ErrorStringList is overwritten each time. Information-level text also makes the result True.
    ''' </summary>
    Public Function CheckForProberError(ByRef errstring As String) As Boolean
        'This is a routine that checks for an error when an SRQ line is asserted by 
        'the prober.  If there is an error, it returns true and appends an error string
        'that gives the name of the error.  After checking for the error, it clears the
        'buffer, so that it is ready for another question.
        'Check the 'E' status on the prober by sending an 'E' command to the prober
        'E Status
        Dim retval As Boolean

        Try
            GpibDevice.IOTimeout = TimeoutValue.T3s
            GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        Catch
            '' this is here because if the time out value is not proper than an exception goes off
            ''and it messes with the rest of the code
        End Try

        ' With a service request pending, a polled 'L' or 'V' is an error outright. Any other
        ' byte, or no service request at all, counts as an error only when GetProberError returns
        ' text.
        If (GpibDevice.LastStatus And GpibStatusFlags.DeviceServiceRequest) <> 0 Then
            Dim stbyte As Integer
            stbyte = GpibDevice.SerialPoll     'turns off SRQing by the device
            stbyte = CShort(Trim(CStr(stbyte)))
            Select Case stbyte
                Case Asc("L")        'alarm
                    retval = True
                    GpibDevice.IOTimeout = TimeoutValue.T3s
                    errstring = GetProberError(True, True)
                Case Asc("V")        'cease-test request(system failure) usually a hardware problem
                    retval = True
                    GpibDevice.IOTimeout = TimeoutValue.T3s
                    errstring = GetProberError(True, True)
                Case Else        'possible timeout error has occured use the error stuff to clear the registers(will get
                    ' information or warning in this case clear stb and error registers
                    errstring = GetProberError(True, True)
                    If errstring <> "" Then
                        retval = True
                    Else
                        retval = False
                    End If
            End Select
        Else
            errstring = GetProberError(True, True)
            If errstring <> "" Then
                retval = True
            End If
        End If
        ' Every exit leaves the I/O timeout at 3 s.
        GpibDevice.IOTimeout = TimeoutValue.T3s
        Return retval
    End Function

    Public Sub RequestRefDieCoords(ByRef xloc As Integer, ByRef yloc As Integer, ByRef tmpMethod As Integer)
        'This subroutine directly moves the prober to the reference die on
        'the wafer centers the die.  It also initiates the process of setting the
        'feducial on the reference die
        Dim LocalMethod As Integer
        LocalMethod = tmpMethod

    End Sub

    ''' <summary>
    ''' Reads the stored start die with "q" and the current index position with "Q", then sends one
    ''' relative "SY…X…" step covering the difference.
    ''' </summary>
    Public Function GoToStartDie() As Boolean
        'This is an important function that moves the prober and places
        'the needles on the start die.  It returns a boolean flag value depending
        'on whether the move was successful
        Dim reststr As String = Space(25)
        Dim yloc, xloc As Integer
        Dim relxloc As Short
        Dim relyloc As Short
        Dim wtmpstr As String
        Dim stdxyloc() As String
        Dim retval As Boolean
        Dim retx As Integer
        Dim rety As Integer
        Dim stb As Integer

        GoToStartDie = False
        retval = True

        If RequestStartDieCoords(retx, rety) Then retval = True Else retval = False

        IBWrite("Q" + EOString)
        reststr = IBRead()
        wtmpstr = ProcessStringStripLeftnRight(reststr, "Q", EOString)
        If wtmpstr <> "" Then
            stdxyloc = Split(wtmpstr, "X")
            yloc = CInt(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))
            xloc = CInt(stdxyloc(1))
            ' The Y index comes before "X" in the reply. relxloc = start X − current X and relyloc
            ' = start Y − current Y. For example, start X 5, Y 3 from current X 2, Y 7 sends
            ' "SY-004X+003".
            relxloc = CShort(retx - xloc)
            relyloc = CShort(rety - yloc)
            retval = True
        Else
            retval = False
        End If

        If retval = True Then
            ' "+000;-000" writes the sign and at least three digits.
            IBWrite("SY" & relyloc.ToString("+000;-000") & "X" & relxloc.ToString("+000;-000") & EOString)

            GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
            stb = GpibDevice.SerialPoll()

            ' 'C' counts a touchdown without a cleaning check, and 'B' also succeeds. 'J' and 'L'
            ' fail, and any other byte leaves the result True.
            Select Case stb
                Case Asc("C")        ' ChuckMoveCompleted
                    retval = True
                    IncProbeTipCleanCounter(False)
                Case Asc("B")        'ChuckMovePositionedToPadOrBetweenTarget
                    retval = True
                Case Asc("J")
                    retval = False
                Case Asc("L")
                    retval = False
            End Select
        End If

        GoToStartDie = retval
    End Function
    ''' <summary>
    ''' Moves the chuck to the target index taken from the "ku" device parameters by repeated
    ''' relative steps, then reports the "R" position there through xloc and yloc. With MoveBack it
    ''' returns by the summed steps and corrects any remaining offset. setFeducial uses the reported
    ''' position to set CurWC.
    ''' </summary>
    Public Function MoveToReferenceDie(ByRef MoveBack As Boolean, Optional ByRef xloc As Single = 0.0F, Optional ByRef yloc As Single = 0.0F) As Boolean

        'IMPORTANT NOTE: Be sure that Prober firmware version is PCN version3 or higher for proper functioning of this routine

        'This routine is important.  It moves the chuck to the reference die by moving the
        'block to an XY position on a serpentine path keeping the reference die
        'in view.  It then tilts the chuck to return to the previous XY position
        'to activate the motorized microscope stage.  It also tilts the chuck 
        'if required to ensure the wafer surface is perfectly parallel to the
        'needle bar before returning a value specifying success.
        Dim response As String
        Dim respstr As String
        Dim reststr As String
        Dim rtnstr As String
        Dim calstr As String = ""
        Dim yloc1, xloc1 As Short
        Dim relxloc As Short
        Dim relyloc As Short
        Dim refDieX, refDieY As Short
        Dim wtmpstr As String                        'Used to parse the GPIB return string
        Dim tmpstr As String
        Dim stdxyloc() As String
        Dim retval As Boolean
        Dim stb As Integer                           'Status byte.
        Dim holder As Short                          'Used to avoid an endless loop
        Dim startX, startY As Single                 ' "R" position before the search, for the tilt
        Dim deltaX, deltaY As Single
        Dim SamplePadsmovedX As Short                     'Number of sample pads moved along X
        Dim SamplePadsmovedY As Short                     'Number of sample pads moved along Y
        Dim endX, endY As Single
        Dim GotFeducialOnX As Boolean
        Dim GotFeducialOnY As Boolean

        reststr = Space(18)
        respstr = Space(25)
        response = Space(25)

        MoveToReferenceDie = False

        retval = True
        GotFeducialOnY = False                   'Start Moves Assuming it is not on X,Y Axis
        GotFeducialOnX = False
        SamplePadsmovedX = 0
        SamplePadsmovedY = 0


        ' The last four characters of the "ku" reply give the target X and Y index as two digits
        ' each; in a 196-character reply these are the PresetAddressX and PresetAddressY fields. A
        ' reply ending "0712" gives 7 and 12, and an empty reply leaves both at 0.
        If GetDeviceParameters(calstr) Then retval = True Else retval = False


        If calstr <> "" Then                 'Got Probing Device Parms like Waf Center,Index Space 
            tmpstr = Right(calstr, 4)        'Get last 2+2 bytes
            refDieX = CShort(Left(tmpstr, 2))
            refDieY = CShort(Right(tmpstr, 2))
        End If

        'Get Current Y-X Position  - Both Refdie Postion ,Sample Pads Move
        IBWrite("Q" + EOString)
        ' Index position before the search; its difference from the target gives the first step.
        reststr = IBRead()
        wtmpstr = ProcessStringStripLeftnRight(reststr, "Q", EOString)

        'Get Ref die Y-X Postion
        IBWrite("R" + EOString)
        ' "R" position before any move, kept in rtnstr and compared at the end with the position
        ' after the return move.
        respstr = IBRead()
        rtnstr = ProcessStringStripLeftnRight(respstr, "R", EOString)


        'Check Position
        If wtmpstr <> "" Then
            stdxyloc = Split(wtmpstr, "X")
            yloc1 = CShort(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))
            xloc1 = CShort(stdxyloc(1))
            ' The step counters start with the first commanded step and grow with each later step,
            ' so after the search they hold the total displacement.
            relxloc = refDieX - xloc1
            relyloc = refDieY - yloc1
            SamplePadsmovedX = SamplePadsmovedX + relxloc
            SamplePadsmovedY = SamplePadsmovedY + relyloc
            retval = True
        Else
            retval = False
        End If


        holder = 0
        ' Each pass sends the pending step, reads the index position again and marks an axis
        ' reached once it equals the target; reached axes get a zero step. The loop ends when both
        ' axes match, a "Q" reply is empty, or after 101 passes. From X 2, Y 7 to X 5, Y 3, the
        ' first step is X+3, Y−4; if the chuck lands on the target, the counters stay 3 and −4.
        Do
            If retval = True Then
                IBWrite("SY" & relyloc.ToString("+000;-000") & "X" & relxloc.ToString("+000;-000") & EOString)
                GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
                stb = GpibDevice.SerialPoll()

                Select Case stb
                    Case Asc("C")        ' ChuckMoveCompleted
                        retval = True
                        IncProbeTipCleanCounter(False)
                    Case Asc("B")        'ChuckMovePositionedToPadOrBetweenTarget
                        retval = True
                    Case Asc("J")
                        retval = False
                    Case Asc("L")
                        retval = False
                End Select


            End If

            'Get Current XY position fall on Ref die Xaxis or Y Axis

            IBWrite("Q" + EOString)
            reststr = IBRead()
            wtmpstr = ProcessStringStripLeftnRight(reststr, "Q", EOString)

            If wtmpstr <> "" Then
                stdxyloc = Split(wtmpstr, "X")
                yloc1 = CShort(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))
                xloc1 = CShort(stdxyloc(1))

                ' Get Remaining Delta Y-X

                If xloc1 = refDieX Then
                    ' An axis once marked reached stays marked, so its step remains zero on later
                    ' passes.
                    GotFeducialOnX = True
                End If
                If yloc1 = refDieY Then
                    GotFeducialOnY = True
                End If

                If GotFeducialOnX = False Then
                    relxloc = refDieX - xloc1
                    SamplePadsmovedX = SamplePadsmovedX + relxloc
                Else
                    relxloc = 0
                End If

                If GotFeducialOnY = False Then
                    relyloc = refDieY - yloc1
                    SamplePadsmovedY = SamplePadsmovedY + relyloc
                Else
                    relyloc = 0
                End If
                retval = True

            Else
                retval = False
            End If
            holder += 1

            If holder > 100 Then        'Avoid Endless  Loop
                retval = False
            End If

        Loop While retval = True And Not (GotFeducialOnY = True And GotFeducialOnX = True)

        'Get Ref Die XY Position
        If retval = True Then
            ' At the target, the "R" position divided by 10 is returned through xloc and yloc.
            IBWrite("R" + EOString)
            response = IBRead()
            wtmpstr = ProcessStringStripLeftnRight(response, "R", EOString)

            'Check xy position
            If wtmpstr <> "" Then
                stdxyloc = Split(wtmpstr, "X")
                yloc = CSng((Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))) / 10
                xloc = CSng(stdxyloc(1)) / 10
                retval = True
            Else
                retval = False
            End If

        End If


        If MoveBack = True Then
            ' The return move is the negated total, so totals of 3 and −4 send "SY+004X-003".
            IBWrite("SY" & ((-1) * SamplePadsmovedY).ToString("+000;-000") & "X" & ((-1) * SamplePadsmovedX).ToString("+000;-000") & EOString)
            GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
            stb = GpibDevice.SerialPoll()

            Select Case stb
                Case Asc("C")        ' ChuckMoveCompleted
                    retval = True
                    IncProbeTipCleanCounter(False)
                Case Asc("B")        'ChuckMovePositionedToPadOrBetweenTarget
                    retval = True
                Case Asc("J")
                    retval = False
                Case Asc("L")
                    retval = False
            End Select

            'Move Back to Currect Position the Prober from feducial Position - Offset

            IBWrite("R" + EOString)
            ' "R" position after the return move, compared with the reading taken before the
            ' search.
            reststr = IBRead()
            wtmpstr = ProcessStringStripLeftnRight(reststr, "R", EOString)

            If rtnstr <> "" And wtmpstr <> "" Then
                stdxyloc = Split(rtnstr, "X")
                startY = CSng(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))
                startX = CSng(stdxyloc(1))

                stdxyloc = Split(wtmpstr, "X")
                endY = CSng(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))
                endX = CSng(stdxyloc(1))

                retval = True
            Else
                retval = False
            End If

            ' rtnstr is the "R" reading taken before the search and wtmpstr the one taken after
            ' the move back. Any difference left over is removed with one "AY" move, divided by 10
            ' like every other "R" value.
            If startY - endY <> 0 Or startX - endX <> 0 Then
                deltaY = (endY - startY) / 10
                deltaX = (endX - startX) / 10
                IBWrite("AY" & deltaY.ToString("+000000;-000000") & "X" & deltaX.ToString("+000000;-000000") & EOString)
                GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
                stb = GpibDevice.SerialPoll()

                ' For this "AY" correction, 'A' is accepted as success, the same as in
                ' GoToAbsolutePosition.
                Select Case stb
                    Case Asc("C")        ' ChuckMoveCompleted
                        retval = True
                        IncProbeTipCleanCounter(False)
                    Case Asc("A")        'ChuckMovePositionedToPadOrBetweenTarget
                        retval = True
                    Case Asc("J")
                        retval = False
                    Case Asc("L")
                        retval = False
                End Select
            End If

        End If

        ' The result reflects the last stage performed: the search, the target reading or, with
        ' MoveBack, the return and correction moves.
        MoveToReferenceDie = retval
    End Function
    ''' <summary>
    ''' Sends lowercase "q". The reply uses the same "Y…X…" layout as "Q", so "Y003X005" gives yloc
    ''' 3 and xloc 5. An empty reply returns False and leaves both arguments unchanged.
    ''' </summary>
    Public Function RequestStartDieCoords(ByRef xloc As Integer, ByRef yloc As Integer) As Boolean
        'This function returns the coordinates of the die that has been defined in 
        'the prober as the start die.  It returns true if the location was successfully
        'obtained
        Dim reststr As String
        Dim respstr As String
        Dim stdxyloc() As String

        IBWrite("q" + EOString)
        reststr = Space(14)
        reststr = IBRead()
        respstr = ProcessStringStripLeftnRight(reststr, "q", EOString)

        If respstr <> "" Then
            stdxyloc = Split(respstr, "X")
            yloc = CInt(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1))
            xloc = CInt(stdxyloc(1))
            RequestStartDieCoords = True
        Else
            RequestStartDieCoords = False
        End If

    End Function

    ''' <summary>
    ''' Sends "G" and waits. 'C' counts a touchdown without a cleaning check, 'F' also succeeds,
    ''' anything else fails, and error text found afterwards fails the call too.
    ''' </summary>
    Public Function RepositionStartDie() As Boolean
        'repositions the needles on the start die.  This is a 
        'tricky routine, as the prober pattern recognition may move the
        'needles anywhere on the surface of the wafer.  This routine
        'reorients the pattern and the prober back to the start die.
        Dim retval As Boolean
        Dim tmpstr As String = ""
        Dim stb As Integer


        retval = True
        IBWrite("G" + EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)

        stb = GpibDevice.SerialPoll
        Select Case stb
            Case Asc("C")
                retval = True
                IncProbeTipCleanCounter(False)
            Case Asc("F")
                retval = True
            Case Else
                retval = False
        End Select
        If CheckForProberError(tmpstr) = True Then
            retval = False
            ErrorStringList = tmpstr
        End If
        RepositionStartDie = retval
    End Function
    ''' <summary>
    ''' Sends "X". The last character of the processed reply is the cassette number and the first
    ''' two are the slot, so "073" gives slot 7 and cassette 3. An empty reply returns False and
    ''' leaves both arguments unchanged.
    ''' </summary>
    Public Function WaferNumberRequest(ByRef CasseteNum As Short, ByRef SlotNumber As Short, Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean
        'This routine returns the wafer number of the next wafer to
        'be loaded into the prober

        Dim tmpstr As String
        Dim respstr As String


        tmpstr = Space(8)

        IBWrite("X" + EOString)
        tmpstr = IBRead()
        respstr = ProcessStringStripLeftnRight(tmpstr, "X", EOString)

        If respstr <> "" Then
            CasseteNum = CShort(Right(respstr, 1))
            SlotNumber = CShort(Left(respstr, 2))
        End If

        If respstr <> "" Then
            WaferNumberRequest = True
        Else
            WaferNumberRequest = False
        End If

    End Function

    'how many wafers to test?
    'is there a wafer on the chuck?

    '''''''''''''''''''''
    ' Get Wafer Status Command
    '''''''''''''''''''''''''''''''''''
    Public Function GetWaferStatus(ByRef wafstat As String, Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean

        'First Bit be Ignored(Core Status Only Which need care Basically
        '1- Wafer Loaded on Chuck
        '2- Wafer already auto-aligned
        'first two bits indicates success status of wafer allignment
        Dim respstr As String
        ' Sends "w" and returns the processed reply as text. LoadWafer splits it at "." and checks
        ' the first character of the first two parts.
        respstr = Space(100)


        IBWrite("w" + EOString)

        respstr = IBRead()
        wafstat = ProcessStringStripLeftnRight(respstr, "w", EOString)

        If wafstat <> "" Then
            GetWaferStatus = True
        Else
            GetWaferStatus = False
        End If
    End Function

    ' Get the Status of Cassette in the System(Not Supported by NXM 1500 and UF3000EX)

    'Application Notes: Availible Status from prober(*)
    '           Symbol                 Status
    '           None                  No Cassette
    '           A                    Ready To Test
    '           B                    Testing Under Way
    '           C                    Testing Finished
    '           J                   Rejected Wafer Cassette Non Rejected Wafer To Be Tested Later
    ' * Based upon Target ProberID

    Public Function GetCassetteStatus(ByRef cstStat As String, Optional ByRef blnGetDetail As Boolean = False, Optional ByRef sbar As ToolStripStatusLabel = Nothing) As Boolean
        ' Sends "x" and returns the processed reply. With blnGetDetail, the reply is replaced by a
        ' labelled string: four "!"-separated labels, ";", characters 1–2, "|", characters 3–4,
        ' "|", then "|" and a text for each of characters 5 and 6. "051210" ends "…;05|12||Ready
        ' To Test|No Cassette".
        Dim tmpstr As String
        Dim respstr As String
        Dim wkStrg As String
        Dim Idx As Short

        respstr = Space(100)

        IBWrite("x" + EOString)

        respstr = IBRead()
        cstStat = ProcessStringStripLeftnRight(respstr, "x", EOString)

        If cstStat <> "" Then
            GetCassetteStatus = True
            If blnGetDetail Then
                wkStrg = "Slot # of Current Wafer!Number of untested Wafers!Cassette 1!Cassette 2"
                wkStrg = wkStrg & ";" & Mid(cstStat, 1, 2) & "|" & _
                                                Mid(cstStat, 3, 2) & "|"

                For Idx = 5 To 6
                    tmpstr = ""
                    ' Digits 0–4 map to the texts below and other digits give an empty text. A
                    ' non-digit character makes CShort throw.
                    Select Case CShort(Mid(cstStat, Idx, 1))
                        Case 0
                            tmpstr = "No Cassette"

                        Case 1
                            tmpstr = "Ready To Test"

                        Case 2
                            tmpstr = "Testing Under Way"

                        Case 3
                            tmpstr = "Testing Finished"

                        Case 4
                            tmpstr = "Rejected Wafer Cassette"

                    End Select
                    wkStrg = wkStrg & "|" & tmpstr
                Next
                cstStat = wkStrg
            End If
        Else
            GetCassetteStatus = False
        End If
    End Function

    'reads the wafer ID and returns it.  The only data structure big enough to encompass
    'the ID return is a string.  In the future, you can reprogram these functions to return
    'different types of data
    Public Function GetWaferID(ByRef wafid As String, Optional ByRef sbar As ToolStripStatusLabel = Nothing) As Boolean

        ' Sends "b"; a non-empty reply is the wafer ID. An empty reply returns False but still
        ' supplies a label from WaferNumberRequest: cassette 5 or 6 gives "Inspection Tray", and
        ' otherwise, for example, cassette 2 slot 7 gives "Cst#2Slot#7".
        Dim respstr As String
        Dim cassNo As Short, slotNo As Short

        respstr = Space(25)

        IBWrite("b" + EOString)
        respstr = IBRead()
        wafid = ProcessStringStripLeftnRight(respstr, "b", EOString)

        If wafid <> "" Then
            GetWaferID = True
        Else
            GetWaferID = False
            ' read cassette number and slot number
            objProber.WaferNumberRequest(cassNo, slotNo, Nothing)
            If cassNo = 5 Or cassNo = 6 Then
                wafid = wafid + "Inspection Tray"
            Else
                wafid = wafid + "Cst#" + CStr(cassNo) + "Slot#" + CStr(slotNo)
            End If
        End If

    End Function
    ''' <summary>
    ''' Builds readable error text. "E" reads the category letter and code, "e" reads the message,
    ''' and "es" clears the error, each only when its flag is set. An "E" reply "I0413" with the
    ''' message "WAFER LOADING....." gives "Information: Code:= 0413: ErrMsg:= WAFER LOADING.....",
    ''' one of the strings LoadWafer tolerates.
    ''' </summary>
    Public Function GetProberError(ByRef GetErrorCode As Boolean, Optional ByRef GetErrorString As Boolean = False, Optional ByRef ClearErrorCode As Boolean = False, Optional ByRef RefErrCode As String = Nothing, Optional ByRef RefErrType As String = Nothing) As String
        Dim respstr As String = ""
        Dim rtnstr As String = ""
        Dim suberrstr As String = ""
        Dim SysTyp As String = ""
        Dim tmpstr As String = ""
        Dim stb As Integer

        GetProberError = ""
        Try

            If GetErrorCode = True Then
                respstr = Space(80)
                IBWrite("E" + EOString)
                respstr = IBRead()
                respstr = ProcessStringStripLeftnRight(respstr, "E", EOString)
            End If

            If IsNothing(GetErrorString) = False And GetErrorString = True Then
                rtnstr = Space(80)
                IBWrite("e" & EOString)
                rtnstr = IBRead()
                rtnstr = ProcessStringStripLeftnRight(rtnstr, "e", EOString)
            End If

            ' The clear uses a 300 ms timeout and then leaves the device at 10 s, not the 3 s that
            ' other methods restore.
            If IsNothing(ClearErrorCode) = False And ClearErrorCode = True Then
                GpibDevice.IOTimeout = TimeoutValue.T300ms
                IBWrite("es" + EOString)
                GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
                stb = GpibDevice.SerialPoll()
                stb = CShort(Trim(CStr(stb)))
                GpibDevice.IOTimeout = TimeoutValue.T10s
            End If

            ' An unknown category letter leaves the label empty, which produces ": Code:= …".
            If GetErrorCode = True Then
                If Len(respstr) > 0 Then
                    SysTyp = Left(respstr, 1)
                    suberrstr = Mid(respstr, 2, Len(respstr) - 1)
                    Select Case SysTyp
                        Case "S"
                            tmpstr = "System Error"
                        Case "E"
                            tmpstr = "Error State"
                        Case "O"
                            tmpstr = "Operator Call"
                        Case "W"
                            tmpstr = "Warning Condition"
                        Case "I"
                            tmpstr = "Information"
                    End Select
                    tmpstr = tmpstr & ": Code:= " & suberrstr
                End If
            End If

            If IsNothing(GetErrorString) = False And GetErrorString = True And Len(rtnstr) > 0 Then
                tmpstr = tmpstr + ": ErrMsg:= " & rtnstr
            End If

            ' When a clear was requested, the status polled after "es" is reported as passed only
            ' when it equals 119.
            If IsNothing(GetErrorString) = False And ClearErrorCode = True Then
                If stb = 119 Then
                    tmpstr = tmpstr + ": ErrClear Passed: Code: " & CStr(stb)
                Else
                    tmpstr = tmpstr + ": ErrClear Failed: Code: " & CStr(stb)
                End If
            End If

            ' The output arguments are filled only when the caller passes a string that is not
            ' Nothing, so pass "" to receive the code or the category letter.
            If IsNothing(RefErrCode) = False Then
                RefErrCode = suberrstr
            End If

            If IsNothing(RefErrType) = False Then
                RefErrType = SysTyp
            End If


            ' Written even when tmpstr is empty, so a call that finds no error empties
            ' ErrorStringList. An exception skips this assignment and the function returns "".
            ErrorStringList = tmpstr
            GetProberError = tmpstr

        Catch ex As Exception
            ExceptionHandler("GetProberError", ex, ErrModId)

        End Try
    End Function

    ''' <summary>
    ''' Sets the CrLf terminator that every command and reply parser in this class relies on.
    ''' </summary>
    Public Sub New()
        EOString = vbCrLf

        ToggleReadBias = True
    End Sub

    ''' <summary>
    ''' Sends "le" and applies the same wait checks as StartWaferTesting. 'b' returns True, and 'c'
    ''' or any other byte returns False. Error text found afterwards also forces False.
    ''' </summary>
    Public Function LotEndRequest(Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean        'LOT_END_REQ

        Dim tmpstr As String = ""
        Dim stb As Integer

        LotEndRequest = False
        IBWrite("le" + EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)   'wait for an SRQ signifying command has been completed   'if the status byte = SRQ_WAF_LOD Then
        If (GpibDevice.LastStatus And GpibStatusFlags.Error) <> 0 Then Return False
        If (GpibDevice.LastStatus And GpibStatusFlags.DeviceServiceRequest) = 0 Then Return False
        stb = GpibDevice.SerialPoll()                   '<---sends the serial poll command(User Manual Page#7-10)
        If (GpibDevice.LastStatus And GpibStatusFlags.Error) <> 0 Then Return False
        'NOTE:  on prober there 
        '-----------is a pause before it sends ready status(hesitates)

        stb = CShort(Trim(CStr(stb)))

        Select Case stb
            Case Asc("b")
                LotEndRequest = True
            Case Asc("c")
                LotEndRequest = False
        End Select

        If CheckForProberError(tmpstr) = True Then
            LotEndRequest = False
            ErrorStringList = tmpstr
        End If

    End Function

    Public Function RequestParameter(ByRef ParamNum As Short, ByRef ParamResult As String) As Boolean
        ' This function simultaneously sends the request and the parameter number and returns
        ' the value of the parameter requested.
        Dim tmpstr As String
        Dim respstr As String

        tmpstr = Space(8)

        ' The number is written with two digits, so 5 sends "i05" and 24 sends "i24". ParamResult
        ' is left unchanged when the reply is empty.
        IBWrite("i" + ParamNum.ToString("00") + EOString)
        tmpstr = IBRead
        respstr = ProcessStringStripLeftnRight(tmpstr, "i", EOString)

        If respstr <> "" Then
            ParamResult = respstr
            RequestParameter = True
        Else
            RequestParameter = False
        End If
    End Function

    ''' <summary>
    ''' Reads the "ku" reply with a 300 ms timeout, returns it in RetString and parses it into
    ''' DevParams. The result is True unless an exception escapes, and the timeout is set back to 3
    ''' s afterwards.
    ''' </summary>
    Public Function GetDeviceParameters(ByRef RetString As String) As Boolean
        Dim tmpstr As String
        Dim watch As CStopWatchMM = New CStopWatchMM
        GetDeviceParameters = True

        GpibDevice.IOTimeout = TimeoutValue.T300ms

        'from low address to high address
        IBWrite("ku" + EOString)

        Dim retcnt As Short = 0

        tmpstr = IBRead()
        RetString = ProcessStringStripLeftnRight(tmpstr, "ku", EOString)


        ' Parsing does not check the reply length. A short reply gives empty strings for the
        ' fields it does not reach, because Mid returns "" past the end.
        GetDeviceParameterInfo(RetString)
        retcnt += 1
        GpibDevice.IOTimeout = TimeoutValue.T3s
    End Function

    Public Function MoveZ(ByRef inc As Short, Optional ByRef newZpos As Short = 0) As Boolean
        'This moves the chuck a specific distance. 
        'It will move in 0.02 um increments
        'when accessed via ZINC its Resolution
        ' whereas same command while programming 
        ' the resolution will be around 1 um

        Dim tmpstr As String
        Dim retval As Boolean
        Dim stb As Integer
        retval = True
        ' The increment is written with a sign and two digits, so 5 sends "Z+05" and −12 sends
        ' "Z-12", unlike the bare "Z" that Probe sends.
        IBWrite("Z" & inc.ToString("+00;-00") & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        stb = GpibDevice.SerialPoll()
        ' A '\' status reads the new height with ReadZPos and counts a touchdown with a possible
        ' cleaning. Any other byte reads the error text and fails.
        If stb = Asc("\") Then
            newZpos = ReadZPos()
            IncProbeTipCleanCounter(True)
        Else
            tmpstr = GetProberError(True, True)
            retval = False
        End If
        MoveZ = retval
    End Function

    ''' <summary>
    ''' Sends the same "J" command as MoveToNextDie but returns a Boolean. 'Q' and 'B' succeed
    ''' without counting, 'C' counts a touchdown and may start cleaning, and anything else,
    ''' including 0, fails.
    ''' </summary>
    Public Function GoToNextDie() As Boolean
        Dim retval As Boolean
        Dim stb As Integer
        retval = True
        'goto the next die

        IBWrite("J" + EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)

        stb = GpibDevice.SerialPoll()
        Select Case stb
            Case Asc("Q")        'no next die exists
            Case Asc("C")
                IncProbeTipCleanCounter(True)
            Case Asc("B")
            Case Else
                retval = False
        End Select
        GoToNextDie = retval
    End Function

    Public Function GoToDie(ByRef X As Short, ByRef Y As Short) As Boolean
        'This one takes a while, so you have to call the obj property every once in a while
        'when you call the video interop function.
        'THis is being done by the GoToMaxContrastVideoLoc function which calls
        'the obj property

        Dim retval As Boolean
        Dim stb As Integer
        retval = True

        ' Y and X are written with the format "000;-00": 7 becomes "007" and −3 becomes "-03", so
        ' X 12, Y −3 sends "J-03X012".
        IBWrite("J" & Y.ToString("000;-00") & "X" & X.ToString("000;-00") & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)

        stb = GpibDevice.SerialPoll()
        ' 'Q', 'B' and 'J' succeed without counting, 'C' counts a touchdown and may start
        ' cleaning, and any other byte fails.
        Select Case stb
            Case Asc("Q")        'no next die exists
            Case Asc("C")
                IncProbeTipCleanCounter(True)
            Case Asc("B")
            Case Asc("J")
            Case Else
                retval = False
        End Select

        GoToDie = retval

    End Function

    Public Function GoToAbsolutePosition(ByVal X As Integer, ByVal Y As Integer) As Boolean
        'This subroutine moves the prober an absolute offset(X,Y).
        Dim retval As Boolean
        Dim stb As Integer
        retval = True

        ' Both values are written with a sign and six digits, so X 1500, Y −200 sends
        ' "AY-000200X+001500".
        IBWrite("AY" & Y.ToString("+000000;-000000") & "X" & X.ToString("+000000;-000000") & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)

        stb = GpibDevice.SerialPoll()
        ' 'A' succeeds, 'C' succeeds and counts a touchdown with a possible cleaning, and 'J' or
        ' any other byte fails.
        Select Case stb
            Case Asc("J")
                retval = False
            Case Asc("C")
                IncProbeTipCleanCounter(True)
            Case Asc("A")
            Case Else
                retval = False
        End Select

        GoToAbsolutePosition = retval
    End Function

    Public Function GoToWaferPos(ByVal XYwaf As PointF) As Boolean
        Dim reststr As String = Space(30)
        Dim respstr As String
        Dim ynow, xnow As Single
        Dim yto, xto As Single
        Dim stdxyloc() As String

        IBWrite("R" & objProber.EOString)
        reststr = IBRead()
        respstr = ProcessStringStripLeftnRight(reststr, "R", objProber.EOString)

        stdxyloc = Split(respstr, "X")
        ' Reads the "R" position divided by 10 and subtracts the requested point per axis. The
        ' results are converted to Integer, rounding halves to even, when passed to
        ' GoToAbsolutePosition. A position "Y010000X020000" with XYwaf (300, 150) sends X 1700 and
        ' Y 850.
        ynow = CDbl(Mid(stdxyloc(0), 2, Len(stdxyloc(0)) - 1)) / 10.0
        xnow = CDbl(stdxyloc(1)) / 10.0

        yto = ynow - XYwaf.Y
        xto = xnow - XYwaf.X

        GoToWaferPos = GoToAbsolutePosition(xto, yto)

    End Function
    Public Function MoveToPrevBlock() As Short
        'moves to the previous block
        Dim curblk As Short

        MoveToPrevBlock = 0
        curblk = CurrentBlock - 1
        ' Moves only to the immediately previous block, and only when it exists and is enabled. A
        ' disabled neighbour stops the move instead of being skipped, and 0 is returned; from
        ' block 3 with block 2 disabled, the prober stays on block 3.
        If curblk >= 0 AndAlso objWaferDesc.Blocks(curblk).Enabled Then
            MoveToBlock(curblk)
            MoveToPrevBlock = 1
        End If
    End Function
    Public Function MoveToNextBlock() As Short
        'moves to the next block
        Dim curblk As Short

        MoveToNextBlock = 0
        curblk = CurrentBlock + 1
        ' Same rule for the next block, with the upper bound at objWaferDesc.Blocks.Length.
        If curblk < objWaferDesc.Blocks.Length AndAlso objWaferDesc.Blocks(curblk).Enabled Then
            MoveToBlock(curblk)
            MoveToNextBlock = 1
        End If
    End Function
    Public Sub MoveToBlock(ByRef Block As Short)
        'This routine moves the prober to the block and then moves to the 
        'centerre die position in the block.


        Dim tmpXY As PointF


        ' Keeps the current die vector, computes its position in the target block and passes that
        ' position to GoToWaferPos.
        GetXYPositionInBlock(tmpXY, CurDieVector, Block)
        GoToWaferPos(tmpXY)
        ' CurrentBlock is set whether or not the move succeeded.
        CurrentBlock = Block
        'sets the block that the prober is on

    End Sub

    Public Sub MoveToSliderXYinBlock(ByRef trow As Short, ByRef tcol As Short)
        'moves to a specified die coordinate defined as trow and tcol.
        Dim tmpXY As PointF
        Dim rowsInBlk As Short
        Dim colsInBlk As Short
        Dim watch As CStopWatchMM = New CStopWatchMM

        'overwrite the row and column definitions
        rowsInBlk = objWaferDesc.Blocks(CurrentBlock).About.Rows
        colsInBlk = objWaferDesc.Blocks(CurrentBlock).About.Columns

        ' Indices are clamped into the block, and because they are ByRef the caller's variables
        ' change too: with 4 rows, a trow of 7 becomes 3 and −2 becomes 0. A block with no rows
        ' leaves trow at −1, because the upper clamp runs last.
        If trow < 0 Then trow = 0
        If tcol < 0 Then tcol = 0
        If trow > rowsInBlk - 1 Then trow = CShort(rowsInBlk - 1)
        If tcol > colsInBlk - 1 Then tcol = CShort(colsInBlk - 1)

        ' Point(trow, tcol) follows the convention that X is the row and Y the column.
        GetXYPositionInBlock(tmpXY, New Point(trow, tcol), CurrentBlock)

        ' if this is bias tuning mode than move to pre-probe XY first if check box is ON
        If objTester.PreProbe = True Then
            ' Pre-probe touches down at the offset position at least once, even when
            ' PreProbeNumberofTimes is 0 or less, then restores the earlier contact state and
            ' waits preprobedelay.
            GoToWaferPos(New PointF(tmpXY.X + CurWC.X + objTester.preprobeXOffset, tmpXY.Y + CurWC.Y + objTester.preprobeYOffset))
            Dim conprobe As Boolean = ProbeinContact
            For i As Integer = 1 To Math.Max(objTester.PreProbeNumberofTimes, 1)
                objProber.Probe(True)
                objProber.Probe(False)
            Next
            objProber.Probe(conprobe)
            watch.Wait(objTester.preprobedelay)
        End If

        ' The die position is block-relative, so CurWC is added before moving. CurDieVector is
        ' updated whatever the move returned.
        GoToWaferPos(New PointF(tmpXY.X + CurWC.X, tmpXY.Y + CurWC.Y))
        CurDieVector = New Point(trow, tcol)

    End Sub

    ''' <summary>
    ''' dieVect is ByVal, so clamping does not change the caller's point. With MoveOveride True no
    ''' motion happens, but CurDieVector is still updated to the clamped die.
    ''' </summary>
    Public Function MoveToSliderXYinBlockDualChan(ByVal dieVect As Point, Optional ByRef MoveOveride As Boolean = False) As Boolean
        'checks for dual channel and postitons correctly for both channels
        'moves to the chosen die based on coodinate of slider(position number) to set to.
        Dim tmpXY As PointF
        Dim rowsInBlk As Short
        Dim colsInBlk As Short
        Dim watch As CStopWatchMM = New CStopWatchMM
        Dim ret As Boolean = True

        'overwrite the row and column definitions
        rowsInBlk = objWaferDesc.Blocks(CurrentBlock).About.Rows
        colsInBlk = objWaferDesc.Blocks(CurrentBlock).About.Columns

        If dieVect.X < 0 Then dieVect.X = 0
        If dieVect.Y < 0 Then dieVect.Y = 0
        If dieVect.X > rowsInBlk - 1 Then dieVect.X = rowsInBlk - 1
        If dieVect.Y > colsInBlk - 1 Then dieVect.Y = colsInBlk - 1

        'move to the XY postion of the block.
        ' check if Dual channel enabled
        If objTester.PrbBothChannels = False Then
            ' With PrbBothChannels, the position comes from GetDualChanXYPositionInBlock, which
            ' may shift the die by one row or column.
            GetXYPositionInBlock(tmpXY, dieVect, CurrentBlock)
        Else
            GetDualChanXYPositionInBlock(tmpXY, dieVect, CurrentBlock)

        End If

        If MoveOveride = False Then

            '''''''Move to preprobe point
            Dim conprobe As Boolean = ProbeinContact
            ' if this is bias tuning mode than move to pre-probe XY first if check box is ON
            If objTester.PreProbe = True Then
                GoToWaferPos(New PointF(tmpXY.X + CurWC.X + objTester.preprobeXOffset, tmpXY.Y + CurWC.Y + objTester.preprobeYOffset))
                For i As Integer = 1 To Math.Max(objTester.PreProbeNumberofTimes, 1)
                    objProber.Probe(True)
                    objProber.Probe(False)
                Next
                objProber.Probe(conprobe)
                watch.Wait(objTester.preprobedelay)
            End If

            '''''''
            ret = GoToWaferPos(New PointF(tmpXY.X + CurWC.X, tmpXY.Y + CurWC.Y))
            ' With pre-probe on, the saved contact state is applied once more after the final
            ' move.
            If objTester.PreProbe Then
                objProber.Probe(conprobe)
            End If

        End If

        ' Only a successful move updates CurDieVector.
        If ret Then
            CurDieVector = New Point(dieVect.X, dieVect.Y)
        End If

        Return ret

    End Function

    Public Sub GetXYPositionInBlock(ByRef XY As PointF, Optional ByVal DieVect As Nullable(Of Point) = Nothing, Optional ByRef Block As Short = -1)
        'Find the new XY coordinates for a non-broken bar situation based on difference with the reference die
        'the Y corredinates of the reference die block are subtracted
        'from the Y coordinate corredinates of the current block
        'to arrive at the relative coordinates. Then
        'call GoTo Wafer location to move to that location
        'subtract (directly pass values to the sub-function)

        If Block < 0 Then Block = CurrentBlock
        ' A negative Block means CurrentBlock and a missing DieVect means CurDieVector. Block is
        ' ByRef, so a caller's variable holding −1 is changed to CurrentBlock; the position itself
        ' comes from the block's DieXYPosition.
        If IsNothing(DieVect) Then DieVect = CurDieVector
        objWaferDesc.Blocks(Block).DieXYPosition(DieVect.Value, XY)

    End Sub

    Public Sub GetDualChanXYPositionInBlock(ByRef XY As PointF, Optional ByVal DieVect As Nullable(Of Point) = Nothing, Optional ByRef Block As Short = -1)
        'Find the new XY coordinates for a non-broken bar situation based on difference with the reference die
        'the Y corredinates of the reference die block are subtracted
        'from the Y coordinate corredinates of the current block
        'to arrive at the relative coordinates. Then
        'call GoTo Wafer location to move to that location
        'subtract (directly pass values to the sub-function)

        Dim dv As Point
        If Block < 0 Then Block = CurrentBlock
        If IsNothing(DieVect) Then dv = CurDieVector Else dv = DieVect.Value

        ' For RowThenCol, an odd row moves one column back; otherwise an odd column moves one row
        ' back. In RowThenCol, die (3, 4) becomes (3, 3), (2, 4) is unchanged and (1, 0) becomes
        ' (1, −1).
        If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then ' snaky
            If dv.X Mod 2 = 1 Then dv.Y = dv.Y - 1
        Else
            If dv.Y Mod 2 = 1 Then dv.X = dv.X - 1
        End If
        objWaferDesc.Blocks(Block).DieXYPosition(dv, XY)

    End Sub

    'Local subroutine used to parse the wafer device parameter string

    Private Sub GetDeviceParameterInfo(ByRef BitString As String)
        ' The offsets are rewritten before each parse. Each slot 0 then gets Mid(BitString, start,
        ' length), so WaferName is characters 1–12 and WaferSize is character 13.
        SetDeviceParametersBits()

        DevParams.WaferName(0) = Mid(BitString, CInt(DevParams.WaferName(2)), CInt(DevParams.WaferName(1)))
        DevParams.WaferSize(0) = Mid(BitString, CShort(DevParams.WaferSize(2)), CShort(DevParams.WaferSize(1)))
        DevParams.FlatOrientationAngle(0) = Mid(BitString, CShort(DevParams.FlatOrientationAngle(2)), CInt(DevParams.FlatOrientationAngle(1)))
        DevParams.XAxis(0) = Mid(BitString, CInt(DevParams.XAxis(2)), CInt(DevParams.XAxis(1)))
        DevParams.YAxis(0) = Mid(BitString, CInt(DevParams.YAxis(2)), CInt(DevParams.YAxis(1)))
        DevParams.XThetaINTChip(0) = Mid(BitString, CInt(DevParams.XThetaINTChip(2)), CInt(DevParams.XThetaINTChip(1)))
        DevParams.YThetaINTChip(0) = Mid(BitString, CInt(DevParams.YThetaINTChip(2)), CInt(DevParams.YThetaINTChip(1)))
        DevParams.XStartPosition(0) = Mid(BitString, CInt(DevParams.XStartPosition(2)), CInt(DevParams.XStartPosition(1)))
        DevParams.YStartPosition(0) = Mid(BitString, CInt(DevParams.YStartPosition(2)), CInt(DevParams.YStartPosition(1)))
        DevParams.AlignmentAxis(0) = Mid(BitString, CInt(DevParams.AlignmentAxis(2)), CInt(DevParams.AlignmentAxis(1)))
        DevParams.ChipSizeCheck(0) = Mid(BitString, CInt(DevParams.ChipSizeCheck(2)), CInt(DevParams.ChipSizeCheck(1)))
        DevParams.XAlignmentSize(0) = Mid(BitString, CInt(DevParams.XAlignmentSize(2)), CInt(DevParams.XAlignmentSize(1)))
        DevParams.YAlignmentSize(0) = Mid(BitString, CInt(DevParams.YAlignmentSize(2)), CInt(DevParams.YAlignmentSize(1)))
        DevParams.ProbeSize(0) = Mid(BitString, CInt(DevParams.ProbeSize(2)), CInt(DevParams.ProbeSize(1)))
        DevParams.TargetSense(0) = Mid(BitString, CInt(DevParams.TargetSense(2)), CInt(DevParams.TargetSense(1)))
        DevParams.TargetPositionX1(0) = Mid(BitString, CInt(DevParams.TargetPositionX1(2)), CInt(DevParams.TargetPositionX1(1)))
        DevParams.TargetPositionY1(0) = Mid(BitString, CInt(DevParams.TargetPositionY1(2)), CInt(DevParams.TargetPositionY1(1)))
        DevParams.TargetPositionX2(0) = Mid(BitString, CInt(DevParams.TargetPositionX2(2)), CInt(DevParams.TargetPositionX2(1)))
        DevParams.TargetPositionY2(0) = Mid(BitString, CInt(DevParams.TargetPositionY2(2)), CInt(DevParams.TargetPositionY2(1)))
        DevParams.StandardChipX(0) = Mid(BitString, CInt(DevParams.StandardChipX(2)), CInt(DevParams.StandardChipX(1)))
        DevParams.StandardChipY(0) = Mid(BitString, CInt(DevParams.StandardChipY(2)), CInt(DevParams.StandardChipY(1)))
        DevParams.TargetPatternCheck(0) = Mid(BitString, CInt(DevParams.TargetPatternCheck(2)), CInt(DevParams.TargetPatternCheck(1)))
        DevParams.ReferenceChipX(0) = Mid(BitString, CInt(DevParams.ReferenceChipX(2)), CInt(DevParams.ReferenceChipX(1)))
        DevParams.ReferenceChipY(0) = Mid(BitString, CInt(DevParams.ReferenceChipY(2)), CInt(DevParams.ReferenceChipY(1)))
        DevParams.FlatOrientationSelect(0) = Mid(BitString, CInt(DevParams.FlatOrientationSelect(2)), CInt(DevParams.FlatOrientationSelect(1)))
        DevParams.NumberOfFlat(0) = Mid(BitString, CInt(DevParams.NumberOfFlat(2)), CInt(DevParams.NumberOfFlat(1)))
        DevParams.FlatOrientationPosition(0) = Mid(BitString, CInt(DevParams.FlatOrientationPosition(2)), CInt(DevParams.FlatOrientationPosition(1)))
        DevParams.ProbeAreaSelect(0) = Mid(BitString, CInt(DevParams.ProbeAreaSelect(2)), CInt(DevParams.ProbeAreaSelect(1)))
        DevParams.EdgeCorrect(0) = Mid(BitString, CInt(DevParams.EdgeCorrect(2)), CInt(DevParams.EdgeCorrect(1)))
        DevParams.SampleProbe(0) = Mid(BitString, CInt(DevParams.SampleProbe(2)), CInt(DevParams.SampleProbe(1)))
        DevParams.SampleStep1X(0) = Mid(BitString, CInt(DevParams.SampleStep1X(2)), CInt(DevParams.SampleStep1X(1)))
        DevParams.SampleStep1Y(0) = Mid(BitString, CInt(DevParams.SampleStep1Y(2)), CInt(DevParams.SampleStep1Y(1)))
        DevParams.SampleStep2X(0) = Mid(BitString, CInt(DevParams.SampleStep2X(2)), CInt(DevParams.SampleStep2X(1)))
        DevParams.SampleStep2Y(0) = Mid(BitString, CInt(DevParams.SampleStep2Y(2)), CInt(DevParams.SampleStep2Y(1)))
        DevParams.SampleStep3X(0) = Mid(BitString, CInt(DevParams.SampleStep3X(2)), CInt(DevParams.SampleStep3X(1)))
        DevParams.SampleStep3Y(0) = Mid(BitString, CInt(DevParams.SampleStep3Y(2)), CInt(DevParams.SampleStep3Y(1)))
        DevParams.SampleStep4X(0) = Mid(BitString, CInt(DevParams.SampleStep4X(2)), CInt(DevParams.SampleStep4X(1)))
        DevParams.SampleStep4Y(0) = Mid(BitString, CInt(DevParams.SampleStep4Y(2)), CInt(DevParams.SampleStep4Y(1)))
        DevParams.SampleStep5X(0) = Mid(BitString, CInt(DevParams.SampleStep5X(2)), CInt(DevParams.SampleStep5X(1)))
        DevParams.SampleStep5Y(0) = Mid(BitString, CInt(DevParams.SampleStep5Y(2)), CInt(DevParams.SampleStep5Y(1)))
        DevParams.SampleStep6X(0) = Mid(BitString, CInt(DevParams.SampleStep6X(2)), CInt(DevParams.SampleStep6X(1)))
        DevParams.SampleStep6Y(0) = Mid(BitString, CInt(DevParams.SampleStep6Y(2)), CInt(DevParams.SampleStep6Y(1)))
        DevParams.SampleStep7X(0) = Mid(BitString, CInt(DevParams.SampleStep7X(2)), CInt(DevParams.SampleStep7X(1)))
        DevParams.SampleStep7Y(0) = Mid(BitString, CInt(DevParams.SampleStep7Y(2)), CInt(DevParams.SampleStep7Y(1)))
        DevParams.SampleStep8X(0) = Mid(BitString, CInt(DevParams.SampleStep8X(2)), CInt(DevParams.SampleStep8X(1)))
        DevParams.SampleStep8Y(0) = Mid(BitString, CInt(DevParams.SampleStep8Y(2)), CInt(DevParams.SampleStep8Y(1)))
        DevParams.PassNet(0) = Mid(BitString, CInt(DevParams.PassNet(2)), CInt(DevParams.PassNet(1)))
        DevParams.ILLUMMode(0) = Mid(BitString, CInt(DevParams.ILLUMMode(2)), CInt(DevParams.ILLUMMode(1)))
        DevParams.StartPOSI(0) = Mid(BitString, CInt(DevParams.StartPOSI(2)), CInt(DevParams.StartPOSI(1)))
        DevParams.MicroPOSI(0) = Mid(BitString, CInt(DevParams.MicroPOSI(2)), CInt(DevParams.MicroPOSI(1)))
        DevParams.AlignAxis(0) = Mid(BitString, CInt(DevParams.AlignAxis(2)), CInt(DevParams.AlignAxis(1)))
        DevParams.AutoFocus(0) = Mid(BitString, CInt(DevParams.AutoFocus(2)), CInt(DevParams.AutoFocus(1)))
        DevParams.XAlignSize(0) = Mid(BitString, CInt(DevParams.XAlignSize(2)), CInt(DevParams.XAlignSize(1)))
        DevParams.YAlignSize(0) = Mid(BitString, CInt(DevParams.YAlignSize(2)), CInt(DevParams.YAlignSize(1)))
        DevParams.MonitorChipX(0) = Mid(BitString, CInt(DevParams.MonitorChipX(2)), CInt(DevParams.MonitorChipX(1)))
        DevParams.MonitorChip(0) = Mid(BitString, CInt(DevParams.MonitorChip(2)), CInt(DevParams.MonitorChip(1)))
        DevParams.MonitorChipSizeX(0) = Mid(BitString, CInt(DevParams.MonitorChipSizeX(2)), CInt(DevParams.MonitorChipSizeX(1)))
        DevParams.MonitorChipSizeY(0) = Mid(BitString, CInt(DevParams.MonitorChipSizeY(2)), CInt(DevParams.MonitorChipSizeY(1)))
        DevParams.MultiChipNumber(0) = Mid(BitString, CInt(DevParams.MultiChipNumber(2)), CInt(DevParams.MultiChipNumber(1)))
        DevParams.MultiLocation(0) = Mid(BitString, CInt(DevParams.MultiLocation(2)), CInt(DevParams.MultiLocation(1)))
        DevParams.UnloadStop(0) = Mid(BitString, CInt(DevParams.UnloadStop(2)), CInt(DevParams.UnloadStop(1)))
        DevParams.StopCounter(0) = Mid(BitString, CInt(DevParams.StopCounter(2)), CInt(DevParams.StopCounter(1)))
        DevParams.TestRejectCassette(0) = Mid(BitString, CInt(DevParams.TestRejectCassette(2)), CInt(DevParams.TestRejectCassette(1)))
        DevParams.AlignRejectCassette(0) = Mid(BitString, CInt(DevParams.AlignRejectCassette(2)), CInt(DevParams.AlignRejectCassette(1)))
        DevParams.ContinuousProcess(0) = Mid(BitString, CInt(DevParams.ContinuousProcess(2)), CInt(DevParams.ContinuousProcess(1)))
        DevParams.ContinuousPreset(0) = Mid(BitString, CInt(DevParams.ContinuousPreset(2)), CInt(DevParams.ContinuousPreset(1)))
        DevParams.SkipChipRow(0) = Mid(BitString, CInt(DevParams.SkipChipRow(2)), CInt(DevParams.SkipChipRow(1)))
        DevParams.CheckBackCount(0) = Mid(BitString, CInt(DevParams.CheckBackCount(2)), CInt(DevParams.CheckBackCount(1)))
        DevParams.RejectWaferCount(0) = Mid(BitString, CInt(DevParams.RejectWaferCount(2)), CInt(DevParams.RejectWaferCount(1)))
        DevParams.PolishAfterCheckBack(0) = Mid(BitString, CInt(DevParams.PolishAfterCheckBack(2)), CInt(DevParams.PolishAfterCheckBack(1)))
        DevParams.PolishNeedleCleaning(0) = Mid(BitString, CInt(DevParams.PolishNeedleCleaning(2)), CInt(DevParams.PolishNeedleCleaning(1)))
        DevParams.ZCount(0) = Mid(BitString, CInt(DevParams.ZCount(2)), CInt(DevParams.ZCount(1)))
        DevParams.ChipCount(0) = Mid(BitString, CInt(DevParams.ChipCount(2)), CInt(DevParams.ChipCount(1)))
        DevParams.WaferCount(0) = Mid(BitString, CInt(DevParams.WaferCount(2)), CInt(DevParams.WaferCount(1)))
        DevParams.OverDriveNeedleCleaning(0) = Mid(BitString, CInt(DevParams.OverDriveNeedleCleaning(2)), CInt(DevParams.OverDriveNeedleCleaning(1)))
        DevParams.TotalCountNeedlecleaninglimit(0) = Mid(BitString, CInt(DevParams.TotalCountNeedlecleaninglimit(2)), CInt(DevParams.TotalCountNeedlecleaninglimit(1)))
        DevParams.HotChuckTemp(0) = Mid(BitString, CInt(DevParams.HotChuckTemp(2)), CInt(DevParams.HotChuckTemp(1)))
        DevParams.PresetAddressX(0) = Mid(BitString, CInt(DevParams.PresetAddressX(2)), CInt(DevParams.PresetAddressX(1)))
        DevParams.PresetAddressY(0) = Mid(BitString, CInt(DevParams.PresetAddressY(2)), CInt(DevParams.PresetAddressY(1)))

        'Save in List 
        DevParamList = DevParams

    End Sub

    ''' <summary>
    ''' Sends "ni" with a 300 ms read timeout and returns the processed reply in RetString without
    ''' parsing it; GetProbeCardAllignInfo does the parsing. Returns True unless an exception
    ''' escapes.
    ''' </summary>
    Public Function GetProbeCardAllignResult(ByRef RetString As String) As Boolean
        Dim tmpstr As String

        Dim watch As CStopWatchMM = New CStopWatchMM
        GetProbeCardAllignResult = True

        GpibDevice.IOTimeout = TimeoutValue.T300ms

        'from low address to high address
        IBWrite("ni" + EOString)

        tmpstr = IBRead()
        RetString = ProcessStringStripLeftnRight(tmpstr, "ni", EOString)

        GpibDevice.IOTimeout = TimeoutValue.T3s
    End Function

    ''' <summary>
    ''' Cuts each field at its ProbeAlignBits start and width. Index sizes and card centre are
    ''' divided by 10 and card angle by 100000 before being stored as text, so an IndexSizeX field
    ''' "00012345" is stored as "1234.5" and a CardAngle field "00012345" as "0.12345". Non-numeric
    ''' text in those fields makes the division throw.
    ''' </summary>
    Public Sub GetProbeCardAllignInfo(ByRef BitString As String, ByRef Pcard As ProbeCardAlignResult)
        'Probe Card align result
        ' DEV=Mid(wtmpstr, 1, 16)
        ' indexA=Mid(wtmpstr, 17, 8) : indexs= indexA / 10
        ' indexB=Mid(wtmpstr, 25, 8) : indexs= indexB / 10

        Pcard.DeviceName = Mid(BitString, ProbeAlignBits.DeviceName_Loc, ProbeAlignBits.DeviceName_Size)
        Pcard.IndexSizeX = Mid(BitString, ProbeAlignBits.IndexSizeX_Loc, ProbeAlignBits.IndexSizeX_Size) / 10
        Pcard.IndexSizeY = Mid(BitString, ProbeAlignBits.IndexSizeY_Loc, ProbeAlignBits.IndexSizeY_Size) / 10
        Pcard.FlatOrientationAngle = Mid(BitString, ProbeAlignBits.FlatOrientationAngle_Loc, ProbeAlignBits.FlatOrientationAngle_Size)
        Pcard.ProbeTipOffsetLimitFromPadEdge = Mid(BitString, ProbeAlignBits.ProbeTipOffsetLimitFromPadEdge_Loc, ProbeAlignBits.ProbeTipOffsetLimitFromPadEdge_Size)
        Pcard.ProbeTipOffsetLimitFromPadCenter = Mid(BitString, ProbeAlignBits.ProbeTipOffsetLimitFromPadCenter_Loc, ProbeAlignBits.ProbeTipOffsetLimitFromPadCenter_Size)
        Pcard.ProbeTipHeightVariation = Mid(BitString, ProbeAlignBits.ProbeTipHeightVariation_Loc, ProbeAlignBits.ProbeTipHeightVariation_Size)
        Pcard.CardCenterX = Mid(BitString, ProbeAlignBits.CardCenterX_Loc, ProbeAlignBits.CardCenterX_Size) / 10
        Pcard.CardCenterY = Mid(BitString, ProbeAlignBits.CardCenterY_Loc, ProbeAlignBits.CardCenterY_Size) / 10
        Pcard.ProbeTipContactHeight = Mid(BitString, ProbeAlignBits.ProbeTipContactHeight_Loc, ProbeAlignBits.ProbeTipContactHeight_Size)
        Pcard.WaferThickness = Mid(BitString, ProbeAlignBits.WaferThickness_Loc, ProbeAlignBits.WaferThickness_Size)
        Pcard.CardAngle = Mid(BitString, ProbeAlignBits.CardAngle_Loc, ProbeAlignBits.CardAngle_Size) / 100000
        Pcard.MeasuredItems = Mid(BitString, ProbeAlignBits.MeasuredItems_Loc, ProbeAlignBits.MeasuredItems_Size)
        Pcard.MaxSiteNum = Mid(BitString, ProbeAlignBits.MaxSiteNum_Loc, ProbeAlignBits.MaxSiteNum_Size)
        Pcard.MaxPadNum = Mid(BitString, ProbeAlignBits.MaxPadNum_Loc, ProbeAlignBits.MaxPadNum_Size)
        Pcard.ProbeTipMeasuredYear = Mid(BitString, ProbeAlignBits.ProbeTipMeasuredYear_Loc, ProbeAlignBits.ProbeTipMeasuredYear_Size)
        Pcard.ProbeTipMeasuredMonth = Mid(BitString, ProbeAlignBits.ProbeTipMeasuredMonth_Loc, ProbeAlignBits.ProbeTipMeasuredMonth_Size)
        Pcard.ProbeTipMeasuredDay = Mid(BitString, ProbeAlignBits.ProbeTipMeasuredDay_Loc, ProbeAlignBits.ProbeTipMeasuredDay_Size)
        Pcard.ProbeTipMeasuredHour = Mid(BitString, ProbeAlignBits.ProbeTipMeasuredHour_Loc, ProbeAlignBits.ProbeTipMeasuredHour_Size)
        Pcard.ProbeTipMeasuredMinute = Mid(BitString, ProbeAlignBits.ProbeTipMeasuredMinute_Loc, ProbeAlignBits.ProbeTipMeasuredMinute_Size)
        Pcard.ProbeTipMeasuredSecond = Mid(BitString, ProbeAlignBits.ProbeTipMeasuredSecond_Loc, ProbeAlignBits.ProbeTipMeasuredSecond_Size)

    End Sub

    'checks whether the prober is in the probe state
    Public Function CheckIfProberInProbeState() As Boolean
        Dim stb As Integer
        Dim errMsg As String

        CheckIfProberInProbeState = False
        ' Sends an "AY" move with both values zero and judges the probe state from the response.
        IBWrite("AY+000000X+000000" & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)

        ' A wait that ended by timeout returns False; building errMsg here also reads and clears
        ' the prober error.
        If (GpibDevice.GetCurrentStatus() And GpibStatusFlags.Timeout) <> 0 Then
            errMsg = "Prober Not In Probe State: TIMO Occured" & vbCrLf & GetProberError(True, True, True)
            CheckIfProberInProbeState = False
        Else
            stb = GpibDevice.SerialPoll()
            ' A leading 'd' is skipped with one more poll before the status is judged.
            If stb = Asc("d") Then
                stb = GpibDevice.SerialPoll()
            End If
            ' 'L' or a timeout means not in the probe state. 'J', 'A' and 'C' mean it is, and 'C'
            ' also counts a touchdown without a cleaning check. Any other byte returns False after
            ' reading and clearing the error.
            If stb = Asc("L") Or (GpibDevice.GetCurrentStatus() And GpibStatusFlags.Timeout) <> 0 Then
                errMsg = "Prober Not In Probe State" & vbCrLf & GetProberError(True, True, True)
            ElseIf stb = Asc("J") Then
                CheckIfProberInProbeState = True
            ElseIf stb = Asc("C") Then
                IncProbeTipCleanCounter(False)
                CheckIfProberInProbeState = True
            ElseIf stb = Asc("A") Then
                CheckIfProberInProbeState = True
            Else
                errMsg = "Prober Not In Probe State" & vbCrLf & GetProberError(True, True, True)
            End If
        End If
    End Function

    'set wafer center
    Public Sub setFeducial()
        Dim xloc, yloc As Single

        ' Three cases. If already probing, or found in the probe state (which then sets Probing),
        ' the reference die is searched for and the chuck returned. Otherwise both flags are
        ' cleared, CurWC takes the fixed constants and the sub returns early. mvarRefDieAcquired
        ' takes the search result, but CurWC below is updated even when the search failed.
        If Probing Then
            mvarRefDieAcquired = MoveToReferenceDie(True, xloc, yloc)
        ElseIf CheckIfProberInProbeState() Then
            Probing = True
            mvarRefDieAcquired = MoveToReferenceDie(True, xloc, yloc)
        Else
            Probing = False
            mvarRefDieAcquired = False
            CurWC.X = mvarWCenterX
            CurWC.Y = mvarWCenterY
            Exit Sub
        End If
        ' These assignments apply after either probe-state branch. They set the wafer centre to the
        ' reference die position from MoveToReferenceDie minus the layout's reference die offset.
        ' For example, a reference die at X 5000.0 with RefDieXOffs 1200.0 gives CurWC.X = 3800.0.
        CurWC.X = xloc - objWaferDesc.RefDieXOffs
        CurWC.Y = yloc - objWaferDesc.RefDieYOffs
    End Sub

    Public Function getWaferPartId() As String
        Dim wafid As String = ""
        GetWaferID(wafid, gfrmMain._sbar_Panel1)
        ' Keeps the ID, or the cassette/slot label when no ID comes back, in waferPartID for
        ' EnableHeads and AutoLogChange.
        waferPartID = wafid
        Return wafid
    End Function

    Public Function GetWaferTemp() As Double
        Dim tmpstr As String = Space(13)
        Dim curTemp As Double
        Dim setTemp As Double
        Dim respstr As String

        IBWrite("f" & EOString)
        tmpstr = IBRead()
        respstr = ProcessStringStripLeftnRight(tmpstr, "f", EOString)
        ' An 8-character numeric reply holds the current and set temperatures ×10 in four digits
        ' each, so "02500300" gives 25.0 current and 30.0 set. Only the current value is returned;
        ' any other reply returns 0.
        If Len(respstr) = 8 And IsNumeric(respstr) Then
            curTemp = CDbl(Left(respstr, 4)) / 10
            setTemp = CDbl(Right(respstr, 4)) / 10
        End If
        Return curTemp
    End Function

    Public Function GetWaferTempAsString() As String
        Dim tmpstr As String = Space(13)
        Dim respstr As String
        Dim curTemp As Double
        Dim setTemp As Double

        IBWrite("f" & EOString)
        tmpstr = IBRead()
        respstr = ProcessStringStripLeftnRight(tmpstr, "f", EOString)
        ' Reads the same reply and returns the current temperature as text, so "02500300" gives
        ' "25". A reply that is not 8 numeric characters is returned raw.
        GetWaferTempAsString = respstr
        If Len(respstr) = 8 And IsNumeric(respstr) Then
            curTemp = CDbl(Left(respstr, 4)) / 10
            setTemp = CDbl(Right(respstr, 4)) / 10
            GetWaferTempAsString = CStr(curTemp)
        End If
    End Function

    Public Function SetWaferTemp(ByRef TargetTemp As Double, Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean
        Dim rtnval As Boolean
        Dim tmpstr As String = ""

        ' The target is sent ×10 with four digits, so 25.5 sends "h0255" and 125 sends "h1250".
        ' Only a ']' status counts as accepted; otherwise the error text is read and shown in the
        ' status bar.
        IBWrite("h" & (TargetTemp * 10).ToString("0000") & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        If GpibDevice.SerialPoll() = Asc("]") Then
            rtnval = True
            If sbar IsNot Nothing Then sbar.Text = "Chuck Temperature Being Set @ " & CStr(TargetTemp) & " C"
        Else
            rtnval = False
            CheckForProberError(tmpstr)
            If sbar IsNot Nothing Then sbar.Text = "Chuck Temperature Not Set:  " & tmpstr
        End If
        Return rtnval
    End Function

    Public Sub AutoLogChange(Optional ByRef reset As Boolean = False)
        Dim logOptions As Integer
        Dim logSuffix As String = ""

        ' With reset True no log is opened; the current wafer, block and die are only recorded as
        ' the new comparison point.
        If Not reset Then
            logOptions = objTester.AutoLogChange
            Dim logName As String
            Dim logBase As String
            Dim logDir As String
            Dim oldAutoCreate As Short
            ' And binds tighter than Or, so each enabled option is paired with its own change
            ' test, and any one pair triggers a new log.
            If (logOptions And clsTester.AutoLogE.everywafer) <> 0 And waferPartID <> AutoLogWafID Or _
               (logOptions And clsTester.AutoLogE.everyblocktype) <> 0 And objWaferDesc.Blocks(CurrentBlock).About.StrName <> AutoLogBlckType Or _
               (logOptions And clsTester.AutoLogE.everyblock) <> 0 And CurrentBlock <> AutoLogBlock Or _
               (logOptions And clsTester.AutoLogE.everyrow) <> 0 And CurDieVector.X <> AutoLogRow Or _
               (logOptions And clsTester.AutoLogE.everycol) <> 0 And CurDieVector.Y <> AutoLogColumn Then
                ' The suffix lists the current value of every enabled option, not just the one
                ' that changed: with everywafer and everyrow set, wafer "W1" and row 3, it is
                ' ".W1.3".
                If (logOptions And clsTester.AutoLogE.everywafer) <> 0 Then logSuffix = logSuffix & "." & waferPartID
                If (logOptions And clsTester.AutoLogE.everyblocktype) <> 0 Then logSuffix = logSuffix & "." & objWaferDesc.Blocks(CurrentBlock).About.StrName
                If (logOptions And clsTester.AutoLogE.everyblock) <> 0 Then logSuffix = logSuffix & "." & objWaferDesc.Blocks(CurrentBlock).BlockName()
                If (logOptions And clsTester.AutoLogE.everyrow) <> 0 Then logSuffix = logSuffix & "." & CStr(CurDieVector.X)
                If (logOptions And clsTester.AutoLogE.everycol) <> 0 Then logSuffix = logSuffix & "." & CStr(CurDieVector.Y)

                ' The new name is built from the directory and base name that ParseLast and
                ' ParseNext return from the current log name, followed by the suffix.
                logName = QST.OptionsParameters.LogFileName
                logDir = ParseLast(logName, "\")
                logBase = ParseNext(logName, ".")
                ' AutoCreateLogFile is forced True only for the OpenLogFile call. It is saved as a
                ' Short (True becomes −1) and converted back with CBool, which restores the
                ' original value.
                oldAutoCreate = CShort(QST.OptionsParameters.AutoCreateLogFile)
                QST.OptionsParameters.AutoCreateLogFile = True
                QST.QuasiParameters.OpenLogFile(logDir & "\" & logBase & logSuffix)
                QST.OptionsParameters.AutoCreateLogFile = CBool(oldAutoCreate)
            End If
        End If

        ' Recorded on every call, whether or not a log was opened.
        AutoLogWafID = waferPartID
        AutoLogBlckType = objWaferDesc.Blocks(CurrentBlock).About.StrName
        AutoLogBlock = CurrentBlock
        AutoLogRow = CShort(CurDieVector.X)
        AutoLogColumn = CShort(CurDieVector.Y)
    End Sub

    ''' <summary>
    ''' Fills the hdSelect grid for one row or column of a block and returns whether any head is
    ''' enabled. Column 1 is the block's indexed value for the die And a TestOutcome of 0 or less,
    ''' column 2 the GetHeadSN value, column 4 gets 0 or 1, and column 5 a channel value.
    ''' </summary>
    Public Function EnableHeads(Optional ByRef blockn As Short = -1, Optional ByRef rown As Short = -1, Optional ByRef dien As Short = -1) As Boolean
        Dim ii As Short
        Dim headCnt As Short
        Dim anyEnabled As Boolean
        Dim partIDs() As String
        Dim lastIdx As Integer
        Dim bothChannels As Boolean = objTester.PrbBothChannels
        Dim chToProbe As Short = objTester.ChToProbe
        Dim hdSel As clsXarrayShell
        Dim hdSN As clsXarrayShell

        ' Broken bar: every head reads row rown with 0 in column 4 and chToProbe in column 5.
        ' headCnt ends at the total number of heads, so every designator row gets the wafer ID.
        If BrokenBar Then
            If blockn < 0 Then blockn = CurrentBlock
            hdSel = QST.OptionsParameters.hdSelect
            ReDim partIDs(hdSel.Upperbound(1))
            ii = 0
            Do While ii <= hdSel.Upperbound(1)
                hdSel.Value(ii, 1) = objWaferDesc.Blocks(blockn)(New Point(rown, ii)) And objWaferDesc.Blocks(blockn).TestOutcome(New Point(rown, ii)) <= 0
                If CBool(hdSel.Value(ii, 1)) Then
                    anyEnabled = True
                End If
                hdSel.Value(ii, 2) = objWaferDesc.GetHeadSN(New Point(rown, ii), blockn)
                hdSel.Value(ii, 4) = 0
                hdSel.Value(ii, 5) = chToProbe
                partIDs(ii) = waferPartID
                ii += 1
            Loop
            hdSel = Nothing
            headCnt = ii
        Else
            If blockn < 0 Then blockn = CurrentBlock
            hdSel = QST.OptionsParameters.hdSelect
            ReDim partIDs(hdSel.Upperbound(1))
            headCnt = 0
            ii = 0
            ' RowThenCol assigns heads to the columns of one row. Any other order assigns
            ' them to the rows of one column. Throughout this class CurDieVector.X is the row and
            ' CurDieVector.Y the column.
            If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                ' With no row given, the current row is used. Heads past the last column are
                ' disabled and given a blank serial.
                If rown < 0 Then rown = CShort(CurDieVector.X)
                lastIdx = objWaferDesc.Blocks(blockn).About.Columns - 1
                Do While ii <= hdSel.Upperbound(1)
                    If ii > lastIdx Then
                        hdSel.Value(ii, 1) = False
                        hdSel.Value(ii, 2) = ""
                    Else
                        hdSel.Value(ii, 1) = objWaferDesc.Blocks(blockn)(New Point(rown, ii)) And objWaferDesc.Blocks(blockn).TestOutcome(New Point(rown, ii)) <= 0
                        If CBool(hdSel.Value(ii, 1)) Then
                            ' dien is ByRef and receives the first enabled column. In the other
                            ' order, rown receives the first enabled row instead.
                            If Not anyEnabled Then dien = ii
                            anyEnabled = True
                        End If
                        hdSel.Value(ii, 2) = objWaferDesc.GetHeadSN(New Point(rown, ii), blockn)
                    End If
                    ' CShort(True) is −1, so Abs(−1 × (ii Mod 2)) is 1 for odd heads when both
                    ' channels are probed and 0 otherwise.
                    hdSel.Value(ii, 4) = Math.Abs(CShort(bothChannels) * (ii Mod 2))
                    ' With both channels, column 5 alternates 0, 1, 0… when the pitch is positive
                    ' and 1, 0, 1… otherwise; heads 0–2 with a ColPitch of −50 get 1, 0, 1.
                    If bothChannels Then
                        If objWaferDesc.Blocks(blockn).About.ColPitch > 0 Then
                            hdSel.Value(ii, 5) = ii Mod 2
                        Else
                            hdSel.Value(ii, 5) = (ii + 1) Mod 2
                        End If
                    Else
                        hdSel.Value(ii, 5) = chToProbe
                    End If
                    ' partIDs is filled densely, one entry per enabled head, so its entries line
                    ' up with designator rows 0 to headCnt − 1.
                    If CBool(hdSel.Value(ii, 1)) Then
                        partIDs(headCnt) = waferPartID
                        headCnt += 1
                    End If
                    ii += 1
                Loop
            Else
                If dien < 0 Then dien = CShort(CurDieVector.Y)
                lastIdx = objWaferDesc.Blocks(blockn).About.Rows - 1
                Do While ii <= hdSel.Upperbound(1)
                    If ii > lastIdx Then
                        hdSel.Value(ii, 1) = False
                        hdSel.Value(ii, 2) = ""
                    Else
                        hdSel.Value(ii, 1) = objWaferDesc.Blocks(blockn)(New Point(ii, dien)) And objWaferDesc.Blocks(blockn).TestOutcome(New Point(ii, dien)) <= 0
                        If CBool(hdSel.Value(ii, 1)) Then
                            If Not anyEnabled Then rown = ii
                            anyEnabled = True
                        End If
                        hdSel.Value(ii, 2) = objWaferDesc.GetHeadSN(New Point(ii, dien), blockn)
                    End If
                    hdSel.Value(ii, 4) = Math.Abs(CShort(bothChannels) * (ii Mod 2))
                    If bothChannels Then
                        If objWaferDesc.Blocks(blockn).About.RowPitch > 0 Then
                            hdSel.Value(ii, 5) = ii Mod 2
                        Else
                            hdSel.Value(ii, 5) = (ii + 1) Mod 2
                        End If
                    Else
                        hdSel.Value(ii, 5) = chToProbe
                    End If
                    If CBool(hdSel.Value(ii, 1)) Then
                        partIDs(headCnt) = waferPartID
                        headCnt += 1
                    End If
                    ii += 1
                Loop
            End If
            hdSel = Nothing
        End If

        hdSN = QST.DesignatorsParameters.HdSerNumber
        ' Without any enabled head, the designators are left untouched.
        If anyEnabled Then
            QST.DesignatorsParameters.RedimDesignators()
            For ii = 0 To headCnt - 1
                hdSN.Value(ii, 1) = partIDs(ii)
            Next
        End If
        hdSN = Nothing
        Return anyEnabled
    End Function

    Public Function SetBBModeXY(ByRef rsltx As Integer, ByRef rsltY As Integer, ByRef ptnum As Short) As Boolean
        Dim xloc, yloc As Single
        Try
            ' The prober's current position is bar point 1 (mode 0) or the last slider (mode 1).
            GetXYCoordinates(xloc, yloc)
            ' The reading from GetXYCoordinates, already divided by 10, is returned rounded to
            ' Integer.
            rsltx = CInt(xloc)
            rsltY = CInt(yloc)
            Select Case ptnum
                Case 0
                    BarSetPt1X = rsltx
                    BarSetPt1Y = rsltY
                Case 1
                    ' Point 1 is slider 0, so the last slider is BrokenBarNumSliders - 1 pitches away.
                    If BrokenBarNumSliders < 2 Then Return False
                    ' The pitch uses the unrounded reading. With point 1 at (1000, 2000), a
                    ' reading of (1000, 2450) and 10 sliders, the X pitch is 0 and the Y pitch 50.
                    ' Any ptnum other than 0 or 1 only returns the reading.
                    BrokenBarXPitch = (xloc - BarSetPt1X) / (BrokenBarNumSliders - 1)
                    BrokenBarYPitch = (yloc - BarSetPt1Y) / (BrokenBarNumSliders - 1)
            End Select
            Return True
        Catch ex As Exception
            ExceptionHandler("SetBBModeXY", ex, ErrModId)
            Return False
        End Try
    End Function

    Public Sub GoToBBSlider(ByRef dienum As Short)
        If BrokenBarArc Then
            Dim ypos As Single
            Dim xpos As Single = BarSetPt1X
            ypos = BarSetPt1Y
            Dim radius As Single = BrokenBarRadius
            ' Arc: the angle in radians is (sliders/2 − dienum) × Y pitch / radius, using floating
            ' division, so 9 sliders put the centre at slider 4.5. With 10 sliders and dienum 5
            ' the angle is 0 and the target is bar point 1; other angles move X back by r − r·cos
            ' θ and Y by −r·sin θ.
            Dim theta As Single = CSng((BrokenBarNumSliders / 2 - dienum) * BrokenBarYPitch) / radius
            xpos = xpos - radius + radius * Math.Cos(theta)
            ypos = ypos - radius * Math.Sin(theta)
            GoToAbsolutePosition(CInt(xpos), CInt(ypos))
        Else
            ' Straight bar: slider n is bar point 1 plus n pitches, so with point 1 at (1000,
            ' 2000), pitch (0, 50) and dienum 3, the target is (1000, 2150).
            GoToAbsolutePosition(CInt(BarSetPt1X + dienum * BrokenBarXPitch), CInt(BarSetPt1Y + dienum * BrokenBarYPitch))
        End If
    End Sub

    ''' <summary>
    ''' Sends "y" and returns the processed reply text. RsltStr stays unchanged and the result is
    ''' False when the reply is empty.
    ''' </summary>
    Public Function YieldDataRequest(ByRef RsltStr As String) As Boolean
        Dim rtnval As Boolean = False
        Dim tmpstr As String = Space(8)
        Dim respstr As String

        IBWrite("y" & EOString)
        tmpstr = IBRead()
        respstr = ProcessStringStripLeftnRight(tmpstr, "y", EOString)
        If Len(respstr) <> 0 Then
            RsltStr = respstr
            rtnval = True
        End If
        Return rtnval
    End Function

    ''' <summary>
    ''' Same as YieldDataRequest but sends "Y".
    ''' </summary>
    Public Function GrossValueRequest(ByRef RsltStr As String) As Boolean
        Dim rtnval As Boolean = False
        Dim tmpstr As String = Space(8)
        Dim respstr As String

        IBWrite("Y" & EOString)
        tmpstr = IBRead()
        respstr = ProcessStringStripLeftnRight(tmpstr, "Y", EOString)
        If Len(respstr) <> 0 Then
            RsltStr = respstr
            rtnval = True
        End If
        Return rtnval
    End Function

    'sets the length(1) and the start position(2) of each device parameter
    Private Sub SetDeviceParametersBits()
        ' The fields are contiguous: each start is the previous start plus its length (1+12=13,
        ' 13+1=14, 14+3=17, … 193+2=195). PresetAddressY ends at character 196, so a full "ku"
        ' reply has at least 196 characters.
        DevParams.WaferName(1) = CStr(12)
        DevParams.WaferName(2) = CStr(1)
        DevParams.WaferSize(1) = CStr(1)
        DevParams.WaferSize(2) = CStr(13)
        DevParams.FlatOrientationAngle(1) = CStr(3)
        DevParams.FlatOrientationAngle(2) = CStr(14)
        DevParams.XAxis(1) = CStr(5)
        DevParams.XAxis(2) = CStr(17)
        DevParams.YAxis(1) = CStr(5)
        DevParams.YAxis(2) = CStr(22)
        DevParams.XThetaINTChip(1) = CStr(4)
        DevParams.XThetaINTChip(2) = CStr(27)
        DevParams.YThetaINTChip(1) = CStr(4)
        DevParams.YThetaINTChip(2) = CStr(31)
        DevParams.XStartPosition(1) = CStr(5)
        DevParams.XStartPosition(2) = CStr(35)
        DevParams.YStartPosition(1) = CStr(5)
        DevParams.YStartPosition(2) = CStr(40)
        DevParams.AlignmentAxis(1) = CStr(1)
        DevParams.AlignmentAxis(2) = CStr(45)
        DevParams.ChipSizeCheck(1) = CStr(1)
        DevParams.ChipSizeCheck(2) = CStr(46)
        DevParams.XAlignmentSize(1) = CStr(1)
        DevParams.XAlignmentSize(2) = CStr(47)
        DevParams.YAlignmentSize(1) = CStr(1)
        DevParams.YAlignmentSize(2) = CStr(48)
        DevParams.ProbeSize(1) = CStr(4)
        DevParams.ProbeSize(2) = CStr(49)
        DevParams.TargetSense(1) = CStr(1)
        DevParams.TargetSense(2) = CStr(53)
        DevParams.TargetPositionX1(1) = CStr(3)
        DevParams.TargetPositionX1(2) = CStr(54)
        DevParams.TargetPositionY1(1) = CStr(3)
        DevParams.TargetPositionY1(2) = CStr(57)
        DevParams.TargetPositionX2(1) = CStr(3)
        DevParams.TargetPositionX2(2) = CStr(60)
        DevParams.TargetPositionY2(1) = CStr(3)
        DevParams.TargetPositionY2(2) = CStr(63)
        DevParams.StandardChipX(1) = CStr(3)
        DevParams.StandardChipX(2) = CStr(66)
        DevParams.StandardChipY(1) = CStr(3)
        DevParams.StandardChipY(2) = CStr(69)
        DevParams.TargetPatternCheck(1) = CStr(1)
        DevParams.TargetPatternCheck(2) = CStr(72)
        DevParams.ReferenceChipX(1) = CStr(3)
        DevParams.ReferenceChipX(2) = CStr(73)
        DevParams.ReferenceChipY(1) = CStr(3)
        DevParams.ReferenceChipY(2) = CStr(76)
        DevParams.FlatOrientationSelect(1) = CStr(1)
        DevParams.FlatOrientationSelect(2) = CStr(79)
        DevParams.NumberOfFlat(1) = CStr(1)
        DevParams.NumberOfFlat(2) = CStr(80)
        DevParams.FlatOrientationPosition(1) = CStr(1)
        DevParams.FlatOrientationPosition(2) = CStr(81)
        DevParams.ProbeAreaSelect(1) = CStr(1)
        DevParams.ProbeAreaSelect(2) = CStr(82)
        DevParams.EdgeCorrect(1) = CStr(3)
        DevParams.EdgeCorrect(2) = CStr(83)
        DevParams.SampleProbe(1) = CStr(1)
        DevParams.SampleProbe(2) = CStr(86)
        DevParams.SampleStep1X(1) = CStr(3)
        DevParams.SampleStep1X(2) = CStr(87)
        DevParams.SampleStep1Y(1) = CStr(3)
        DevParams.SampleStep1Y(2) = CStr(90)
        DevParams.SampleStep2X(1) = CStr(3)
        DevParams.SampleStep2X(2) = CStr(93)
        DevParams.SampleStep2Y(1) = CStr(3)
        DevParams.SampleStep2Y(2) = CStr(96)
        DevParams.SampleStep3X(1) = CStr(3)
        DevParams.SampleStep3X(2) = CStr(99)
        DevParams.SampleStep3Y(1) = CStr(3)
        DevParams.SampleStep3Y(2) = CStr(102)
        DevParams.SampleStep4X(1) = CStr(3)
        DevParams.SampleStep4X(2) = CStr(105)
        DevParams.SampleStep4Y(1) = CStr(3)
        DevParams.SampleStep4Y(2) = CStr(108)
        DevParams.SampleStep5X(1) = CStr(3)
        DevParams.SampleStep5X(2) = CStr(111)
        DevParams.SampleStep5Y(1) = CStr(3)
        DevParams.SampleStep5Y(2) = CStr(114)
        DevParams.SampleStep6X(1) = CStr(3)
        DevParams.SampleStep6X(2) = CStr(117)
        DevParams.SampleStep6Y(1) = CStr(3)
        DevParams.SampleStep6Y(2) = CStr(120)
        DevParams.SampleStep7X(1) = CStr(3)
        DevParams.SampleStep7X(2) = CStr(123)
        DevParams.SampleStep7Y(1) = CStr(3)
        DevParams.SampleStep7Y(2) = CStr(126)
        DevParams.SampleStep8X(1) = CStr(3)
        DevParams.SampleStep8X(2) = CStr(129)
        DevParams.SampleStep8Y(1) = CStr(3)
        DevParams.SampleStep8Y(2) = CStr(132)
        DevParams.PassNet(1) = CStr(5)
        DevParams.PassNet(2) = CStr(135)
        DevParams.ILLUMMode(1) = CStr(1)
        DevParams.ILLUMMode(2) = CStr(140)
        DevParams.StartPOSI(1) = CStr(1)
        DevParams.StartPOSI(2) = CStr(141)
        DevParams.MicroPOSI(1) = CStr(1)
        DevParams.MicroPOSI(2) = CStr(142)
        DevParams.AlignAxis(1) = CStr(1)
        DevParams.AlignAxis(2) = CStr(143)
        DevParams.AutoFocus(1) = CStr(1)
        DevParams.AutoFocus(2) = CStr(144)
        DevParams.XAlignSize(1) = CStr(1)
        DevParams.XAlignSize(2) = CStr(145)
        DevParams.YAlignSize(1) = CStr(1)
        DevParams.YAlignSize(2) = CStr(146)
        DevParams.MonitorChipX(1) = CStr(1)
        DevParams.MonitorChipX(2) = CStr(147)
        DevParams.MonitorChip(1) = CStr(1)
        DevParams.MonitorChip(2) = CStr(148)
        DevParams.MonitorChipSizeX(1) = CStr(4)
        DevParams.MonitorChipSizeX(2) = CStr(149)
        DevParams.MonitorChipSizeY(1) = CStr(4)
        DevParams.MonitorChipSizeY(2) = CStr(153)
        DevParams.MultiChipNumber(1) = CStr(1)
        DevParams.MultiChipNumber(2) = CStr(157)
        DevParams.MultiLocation(1) = CStr(2)
        DevParams.MultiLocation(2) = CStr(158)
        DevParams.UnloadStop(1) = CStr(1)
        DevParams.UnloadStop(2) = CStr(160)
        DevParams.StopCounter(1) = CStr(2)
        DevParams.StopCounter(2) = CStr(161)
        DevParams.TestRejectCassette(1) = CStr(1)
        DevParams.TestRejectCassette(2) = CStr(163)
        DevParams.AlignRejectCassette(1) = CStr(1)
        DevParams.AlignRejectCassette(2) = CStr(164)
        DevParams.ContinuousProcess(1) = CStr(1)
        DevParams.ContinuousProcess(2) = CStr(165)
        DevParams.ContinuousPreset(1) = CStr(3)
        DevParams.ContinuousPreset(2) = CStr(166)
        DevParams.SkipChipRow(1) = CStr(2)
        DevParams.SkipChipRow(2) = CStr(169)
        DevParams.CheckBackCount(1) = CStr(1)
        DevParams.CheckBackCount(2) = CStr(171)
        DevParams.RejectWaferCount(1) = CStr(1)
        DevParams.RejectWaferCount(2) = CStr(172)
        DevParams.PolishAfterCheckBack(1) = CStr(1)
        DevParams.PolishAfterCheckBack(2) = CStr(173)
        DevParams.PolishNeedleCleaning(1) = CStr(1)
        DevParams.PolishNeedleCleaning(2) = CStr(174)
        DevParams.ZCount(1) = CStr(2)
        DevParams.ZCount(2) = CStr(175)
        DevParams.ChipCount(1) = CStr(4)
        DevParams.ChipCount(2) = CStr(177)
        DevParams.WaferCount(1) = CStr(2)
        DevParams.WaferCount(2) = CStr(181)
        DevParams.OverDriveNeedleCleaning(1) = CStr(3)
        DevParams.OverDriveNeedleCleaning(2) = CStr(183)
        DevParams.TotalCountNeedlecleaninglimit(1) = CStr(4)
        DevParams.TotalCountNeedlecleaninglimit(2) = CStr(186)
        DevParams.HotChuckTemp(1) = CStr(3)
        DevParams.HotChuckTemp(2) = CStr(190)
        DevParams.PresetAddressX(1) = CStr(2)
        DevParams.PresetAddressX(2) = CStr(193)
        DevParams.PresetAddressY(1) = CStr(2)
        DevParams.PresetAddressY(2) = CStr(195)
    End Sub

    Public Function AlarmBuzzer(ByRef alarmmsg As String, Optional ByRef sbar As ToolStripLabel = Nothing) As Boolean
        Dim stb As Integer
        Dim rtnval As Boolean
        Dim tmpstr As String = ""

        ' The message is cut to 20 characters, and because it is ByRef the caller's string is
        ' shortened too.
        If Len(alarmmsg) > 20 Then alarmmsg = alarmmsg.Substring(0, 20)
        IBWrite("em" & alarmmsg & EOString)
        GpibDevice.Wait(GpibStatusFlags.Timeout Or GpibStatusFlags.DeviceServiceRequest)
        stb = GpibDevice.SerialPoll()
        ' An 'e' status, or 0 when nothing was raised within the timeout, counts as success. Any
        ' other byte reads the error text into the status bar.
        If stb = Asc("e") Or stb = 0 Then
            rtnval = True
            If sbar IsNot Nothing Then sbar.Text = "Alarm Buzzer On: " & alarmmsg
        ElseIf stb = Asc("L") Then
            rtnval = False
            CheckForProberError(tmpstr)
            If sbar IsNot Nothing Then sbar.Text = "Could not Set Alarm Buzzer: " & tmpstr
        Else
            rtnval = False
            CheckForProberError(tmpstr)
            If sbar IsNot Nothing Then sbar.Text = "Could not Set Alarm Buzzer: " & tmpstr
        End If
        Return rtnval
    End Function

    ''' <summary>
    ''' Writes "R" without the terminator and reads with IBRead(-1, True).
    ''' </summary>
    Public Function ReadXYMotorPos() As PointF
        Dim pos As PointF = New PointF
        IBWrite("R")
        Dim respstr As String = IBRead(-1, True)
        If Len(respstr) <> 0 Then
            ' The reply is split at "Y": the X value starts at the third character of the first
            ' part, and the Y value follows the "Y". An empty reply returns (0, 0).
            Dim parts() As String = Split(respstr, "Y")
            pos.Y = CSng(parts(1))
            pos.X = CSng(Mid(parts(0), 3))
        End If
        Return pos
    End Function

    Public Property ProbeTipCleanTouchdownCount() As Integer
        Get
            ' Reads trigger the reset: once the count reaches 2147483632, the getter shows a
            ' message and sets it to 0. Since "+= 1" reads through the getter first, an increment
            ' from 2147483632 stores 1, which keeps the count below Integer.MaxValue.
            If m_ProbeTipCleanTouchdownCount >= 2147483632 Then
                gUserMSGBox("Probe tip accumulator is reset from " & m_ProbeTipCleanTouchdownCount.ToString(), MsgBoxStyle.OkOnly, "SolbeZa")
                m_ProbeTipCleanTouchdownCount = 0
            End If
            Return m_ProbeTipCleanTouchdownCount
        End Get
        Set(ByVal value As Integer)
            m_ProbeTipCleanTouchdownCount = value
        End Set
    End Property

    'sends a cleaning command and waits for the prober to report its completion
    Private Function ExeCleanCmd(ByVal cmd As String, ByVal prompt As String, ByVal successCode As Integer, Optional ByVal timeout As Single = 250.0F, Optional ByVal sbar As ToolStripStatusLabel = Nothing) As Boolean
        Dim rtnval As Boolean
        Dim stb As Integer
        Dim msg As String = ""
        ' The timeout is in seconds. The cursor is saved here and restored in Finally on every
        ' exit.
        Dim oldCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        Try
            rtnval = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            msg = "Starting '" & prompt & "' process"
            If sbar IsNot Nothing Then sbar.Text = msg
            If BlnLogErrors Then LogErrors(msg, False, "")
            ' Draining old service requests first means the poll loop below only sees status
            ' raised by this command.
            HandleUnproccessedSRQs()
            IBWrite(cmd & EOString)
            msg = "Waiting for '" & cmd & "' command to be completed"
            If sbar IsNot Nothing Then sbar.Text = msg
            If BlnLogErrors Then LogErrors(msg, False, "")

            ' Polls with DoEvents until the status is non-zero or the timeout passes.
            Dim watch As CStopWatchMM = New CStopWatchMM
            watch.Reset()
            Do
                System.Windows.Forms.Application.DoEvents()
                stb = GpibDevice.SerialPoll
            Loop Until watch.ElapsedTimems >= timeout * 1000.0F Or stb <> 0

            ' The error text is read before the status is judged, so it is available for both the
            ' success and the failure messages.
            msg = GetProberError(True, True)
            If sbar IsNot Nothing Then sbar.Text = msg
            If BlnLogErrors Then LogErrors(msg, False, "")

            ' A match with successCode succeeds, and counts a touchdown only when that code is
            ' 'C'; both callers pass 'b'.
            If stb = successCode Then
                If sbar IsNot Nothing Then sbar.Text = "'" & prompt & "' done"
                If BlnLogErrors Then LogErrors("'" & prompt & "' done", False, "")
                If successCode = Asc("C") Then IncProbeTipCleanCounter(False)
            Else
                rtnval = False
                ' A failure message is prefixed "(Timeout)" for 0, "(Aborted)" for 'Z', or the
                ' numeric byte otherwise.
                If stb = 0 Then
                    msg = "(Timeout) " & msg
                ElseIf stb = Asc("Z") Then
                    msg = "(Aborted) " & msg
                Else
                    msg = "(" & stb.ToString() & ") " & msg
                End If
                ErrorStringList = msg
                If sbar IsNot Nothing Then sbar.Text = "'" & prompt & "' error - " & msg
                If BlnLogErrors Then LogErrors(msg, False, "")
            End If

            ' Error text found afterwards also fails an otherwise successful command.
            If CheckForProberError(msg) Then
                rtnval = False
                ErrorStringList = msg
                If BlnLogErrors Then LogErrors(msg, False, "")
            End If
        Catch ex As Exception
            rtnval = False
            ExceptionHandler("ExeCleanCmd (" & cmd & ")", ex, ErrModId)
        Finally
            System.Windows.Forms.Cursor.Current = oldCursor
        End Try
        Return rtnval
    End Function

    Public Function ProbeTipClean_CleanTip(Optional ByVal sbar As ToolStripStatusLabel = Nothing, Optional ByRef errMsg As String = Nothing) As Boolean
        Dim msg As String = ""
        ProbeTipClean_CleanTip = True
        ' Both cleaning types expect 'b' and wait up to 600 s. On failure, a message including
        ' ErrorStringList is shown and logged.
        Select Case ProbeTipCleanType
            Case PTCleanTypes.ctUnit
                If BlnLogErrors Then LogErrors("Unit Type Cleaning in progress...", False, "")
                If ExeCleanCmd("W", "Unit Type Cleaning", Asc("b"), CleanTipTimeout / 1000.0F, sbar) Then
                    If BlnLogErrors Then LogErrors("Cleaning done", False, "")
                Else
                    msg = "Failed to complete unit type cleaning: " & ErrorStringList
                    gUserMSGBox(msg, MsgBoxStyle.OkOnly, "SolbeZa")
                    If BlnLogErrors Then LogErrors(msg, False, "")
                    ProbeTipClean_CleanTip = False
                End If
            Case PTCleanTypes.ctBrush
                If BlnLogErrors Then LogErrors("Brush Type Cleaning in progress...", False, "")
                If ExeCleanCmd("WB", "Brush Type Cleaning", Asc("b"), CleanTipTimeout / 1000.0F, sbar) Then
                    If BlnLogErrors Then LogErrors("Cleaning done", False, "")
                Else
                    msg = "Failed to complete brush type cleaning: " & ErrorStringList
                    gUserMSGBox(msg, MsgBoxStyle.OkOnly, "SolbeZa")
                    If BlnLogErrors Then LogErrors(msg, False, "")
                    ProbeTipClean_CleanTip = False
                End If
            Case Else
                gUserMSGBox("Internal error: unknown clean type (" & ProbeTipCleanType.ToString() & ")", MsgBoxStyle.OkOnly, "SolbeZa")
                ProbeTipClean_CleanTip = False
        End Select
        ' errMsg is filled only when the caller passes a string that is not Nothing, and receives
        ' "" on success.
        If errMsg IsNot Nothing Then errMsg = msg
    End Function

    Public Function ProbeTipCleanRoutine(Optional ByVal sbar As ToolStripStatusLabel = Nothing, Optional ByRef errMsg As String = Nothing) As Boolean
        Try
            ' The count is reset before cleaning, so a failed cleaning still restarts the count.
            ProbeTipCleanTouchdownCount = 0
            If Not ProbeTipClean_CleanTip(sbar, errMsg) Then
                gUserMSGBox("Probe tip cleaning failed: " & errMsg, MsgBoxStyle.OkOnly, "SolbeZa")
                Return False
            End If
            ProbeTipCleanRoutine = True
        Catch ex As Exception
            ExceptionHandler("ProbeTipCleanRoutine", ex, ErrModId)
            If errMsg IsNot Nothing Then errMsg = "Failed"
            ProbeTipCleanRoutine = False
        End Try
    End Function

    Public Function CheckForProbeTipClean(ByVal PerformCleanIfReady As Boolean) As Boolean
        Dim readyToClean As Boolean = False
        Dim msg As String
        ' Readiness needs all three settings and a count at or above the limit: with a limit of
        ' 100 touchdowns, 100 is ready and 99 is not.
        If ProbeTipCleanEnabled AndAlso ProbeTipCleanOnTouchdowns AndAlso ProbeTipCleanEveryNTouchdowns > 0 Then
            readyToClean = ProbeTipCleanTouchdownCount >= ProbeTipCleanEveryNTouchdowns
            msg = "To clean:" & CStr(readyToClean) & ";  Count:" & CStr(ProbeTipCleanTouchdownCount)
            If BlnLogErrors Then LogErrors(msg, False, "")
        End If
        If readyToClean Then
            If PerformCleanIfReady Then
                ' When ready and asked to, the cleaning runs, but its outcome does not change the
                ' returned readiness.
                ProbeTipCleanRoutine(Nothing, Nothing)
            End If
        End If
        Return readyToClean
    End Function

    ''' <summary>
    ''' Always counts one touchdown. MoveToNextDie, GoToNextDie, GoToDie, GoToAbsolutePosition and
    ''' MoveZ pass True; the other callers pass False and only count.
    ''' </summary>
    Public Function IncProbeTipCleanCounter(ByVal PerformCleanIfReady As Boolean) As Boolean
        ProbeTipCleanTouchdownCount += 1
        ' The readiness check, and any cleaning it starts, runs only when
        ' ProbeTipCleanEnabledInTests is set.
        If ProbeTipCleanEnabledInTests Then
            Return CheckForProbeTipClean(PerformCleanIfReady)
        Else
            Return False
        End If
    End Function

End Class
