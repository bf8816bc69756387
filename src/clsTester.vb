' Holds tester-wide settings for a probing station and saves them to an XML file in the
' application data folder, along with many prober settings kept on objProber. StoreParameters and
' RestoreParameters build the same file path. They run the same one-time move of a legacy .ini
' file out of the program folder, and they use the same section and key names, so a key renamed in
' one must be renamed in the other. RestoreParameters also works out the channel-selection fields
' and passes the step mode to SetProberStepDirections. The VideoDriver setter binds objVideo to an
' active "AlignVideo" hardware option module. MagnetOverHeatDelayRoutine polls magnet resistance
' in timed waits until it drops to a limit or an abort flag is raised.
Imports System.IO
Imports System.Globalization
Imports Quasi97

Public Class clsTester
    Const ErrModId As String = "clsTester: "
    ''' <summary>
    ''' Each value is a distinct power of two, so several can be ORed into one Integer such as the
    ''' AutoLogChange field; everywafer Or everyrow gives 9.
    ''' </summary>
    Enum AutoLogE
        everywafer = 1
        everyblocktype = 2
        everyblock = 4
        everyrow = 8
        everycol = 16
    End Enum

    ''' <summary>
    ''' A plain holder whose members default to zero or empty strings; the shown code only creates
    ''' the BarSetupParams list of these and never fills one.
    ''' </summary>
    Public Class BarSetupParam
        Public Property DevNumber As Integer = 0
        Public Property DevID As String = ""
        Public Property Devices As Integer = 0
        Public Property FirstDieLocation As String = ""
        Public Property CenterDieLocation As String = ""
        Public Property EndDieLocation As String = ""
        Public Property Pitch As Single = 0
        Public Property Radius As Single = 0
        Public Property ArcCenterAngle As Single = 0
        Public Property FirstLocX As Single = 0
        Public Property FirstLocY As Single = 0
        Public Property ArcCenterX As Single = 0
        Public Property ArcCenterY As Single = 0
    End Class

    Public MapHeadsToCH0 As Boolean
    Public MapHeadsToCH1 As Boolean
    ''' <summary>
    ''' Not saved; RestoreParameters sets it to True only when both MapHeadsToCH0 and MapHeadsToCH1
    ''' are True.
    ''' </summary>
    Public PrbBothChannels As Boolean
    ''' <summary>
    ''' Set by RestoreParameters only when exactly one channel is mapped, 0 for CH0 and 1 for CH1;
    ''' with both or neither mapped it keeps its previous value.
    ''' </summary>
    Public ChToProbe As Int16
    Public GPIBaddress As Int16
    Public PreProbe As Boolean
    Public preprobeYOffset As Single
    Public preprobeXOffset As Single
    Public preprobedelay As Single
    ''' <summary>
    ''' Saved as hexadecimal text and parsed back with NumberStyles.HexNumber, so 24 is stored as
    ''' "18".
    ''' </summary>
    Public AutoLogChange As Integer
    Public frmMainLeft As Integer
    Public frmMainTop As Integer
    ''' <summary>
    ''' Neither written by StoreParameters nor read by RestoreParameters.
    ''' </summary>
    Public PreProbeNumberofTimes As Integer

    ''' <summary>
    ''' Starts at 1 and is restored with a fallback of 1 when the key is missing.
    ''' </summary>
    Public Property WaferMapNumber As Int16 = 1
    Private lVideoDriver As String
    Public Property WaferSetupFile As String
    Public Property VideoDriver() As String
        Get
            VideoDriver = lVideoDriver
        End Get
        Set(ByVal vNewVal As String)
            'sets video driver
            Dim objVid As Object = Nothing
            ' Starts as the requested name and is replaced by the module handle's ID only when the
            ' module is active and gets bound, so reading the property back can return a different
            ' string than the one assigned.
            Dim vnewvid$ = vNewVal
            Dim iAddedModule As Boolean = False
            If Not (QST Is Nothing) Then
                objVid = QST.HOptionManager.GetPointerByFunction("AlignVideo")
                If objVid Is Nothing Then
                    'user may not have had the matrox video module installed
                    If gUserMSGBox("Video module was not found in the hardware configuration table - would you like to add it?", _
                                  vbQuestion + vbYesNoCancel + vbDefaultButton1, "SolbeZa") = MsgBoxResult.Yes Then
                        ' After adding the module the lookup is repeated; iAddedModule then lets
                        ' the newly added module be bound even though no handle has been checked
                        ' yet.
                        QST.HOptionManager.AddModule("vdMatrox9Opt.Driver", "*", "AlignVideo", "")
                        objVid = QST.HOptionManager.GetPointerByFunction("AlignVideo")
                        iAddedModule = True
                    End If
                End If
                If objVid IsNot Nothing Then
                    ' objVid is typed Object, so Active, GetHandle and ID are resolved by late
                    ' binding at run time.
                    If objVid.Active Then
                        'there may not be a handle created yet
                        If (objVid.GetHandle IsNot Nothing) Or iAddedModule Then
                            'already been up
                            objVideo.InitializeNew(objVid)
                            vnewvid = objVid.GetHandle.ID
                        Else
                            objVideo.Terminate()
                        End If
                    Else
                        objVideo.Terminate()
                    End If
                End If
            Else
                'first run, need to get the video loaded
                objVideo.Terminate()
            End If
            ' Stored on every path, including when QST is Nothing or no module is found, in which
            ' case the assigned name is kept unchanged.
            lVideoDriver = vnewvid
        End Set
    End Property
    Public Property SetupPath As String
    Public Property UseProberLightPoleToAlert As Boolean
    Public Property CheckForMagnetOverheat As Boolean
    Public Property MagnetOverheatResThreshold As Single
    Public Property MagnetOverheatDelayTime As Single
    Public Property MagnetOverheatThresholdPct As Single
    Public Property MagnetOverheatAction As Int16
    Public Property MagnetLoopAbort As Boolean
    Public Property ProberStepMode As Int16
    Public Property DisableTemperatureWarning As Boolean

    Public BarSetupParams As New List(Of BarSetupParam)

    ''' <summary>
    ''' Loads the existing XML first and then overwrites only the listed keys, so sections and keys
    ''' this method does not write survive the rewrite.
    ''' </summary>
    Public Sub StoreParameters()
        Dim sFullFileName$ = AppDataPath & "\" & "DRAVOFENSetup.xml"
        Dim OldIniFile$ = My.Application.Info.DirectoryPath & "\" & "DRAVOFENSetup.ini"
        Dim ds As System.Data.DataSet

        'move the ini file over to app data if it is not already there
        If (Not File.Exists(sFullFileName$)) AndAlso (File.Exists(OldIniFile$)) Then
            File.Copy(OldIniFile$, sFullFileName$)
            File.Delete(OldIniFile$)
        End If

        'convert from .ini to xml file
        ConvertINItoXML(AppDataPath, "DRAVOFENSetup")

        'Check if the file is readonly; with no file yet, a new one is written
        Dim fattr As System.IO.FileAttributes
        ' fattr stays at its zero default when the file is missing, so the read-only test below
        ' passes.
        If File.Exists(sFullFileName$) Then fattr = System.IO.File.GetAttributes(sFullFileName$)
        ' The bitwise And isolates the ReadOnly flag, so other attributes such as Archive do not
        ' block saving.
        If (fattr And FileAttributes.ReadOnly) <> 0 Then
            gUserMSGBox("The DRAVOFENSetup.xml is read-only. settings were not saved.", vbOKOnly, "SolbeZa")
            Exit Sub
        End If

        ds = New System.Data.DataSet
        If File.Exists(sFullFileName$) Then ds.ReadXml(sFullFileName$, XmlReadMode.Auto)

        ADOUtils.SetXMLitem(ds, "Broken Bar", "NumSliders", objProber.BrokenBarNumSliders, Nothing)
        ADOUtils.SetXMLitem(ds, "Broken Bar", "BarSetPt1X", objProber.BarSetPt1X, Nothing)
        ADOUtils.SetXMLitem(ds, "Broken Bar", "BarSetPt1Y", objProber.BarSetPt1Y, Nothing)
        ADOUtils.SetXMLitem(ds, "Broken Bar", "XSliderPitch", objProber.BrokenBarXPitch, Nothing)
        ADOUtils.SetXMLitem(ds, "Broken Bar", "YSliderPitch", objProber.BrokenBarYPitch, Nothing)
        ' Keys passed through CLogic here are read back in RestoreParameters with Integer
        ' fallbacks, while the Options booleans are written as-is and read with Boolean fallbacks;
        ' keep each key's write form and read form paired.
        ADOUtils.SetXMLitem(ds, "Broken Bar", "UseCustomZ", CLogic(objProber.UseCustomZ), Nothing)
        ADOUtils.SetXMLitem(ds, "Broken Bar", "CustomZHeight", objProber.CustomZHeight, Nothing)
        ADOUtils.SetXMLitem(ds, "Broken Bar", "CustomZTravelOffset", objProber.CustomZTravelOffset, Nothing)

        ADOUtils.SetXMLitem(ds, "LastSettings", "frmMainTop", frmMainTop, Nothing)
        ADOUtils.SetXMLitem(ds, "LastSettings", "frmMainLeft", frmMainLeft, Nothing)
        ADOUtils.SetXMLitem(ds, "LastSettings", "WaferMapNumber", WaferMapNumber, Nothing)
        ADOUtils.SetXMLitem(ds, "LastSettings", "TestAllBlocks", objProber.TestAllBlocks, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "WaferSetupFile", WaferSetupFile, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "GPIBAddress", GPIBaddress, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "PreProbe", PreProbe, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "PreProbeXOffset", preprobeXOffset, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "PreProbeYOffset", preprobeYOffset, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "PreProbeDelay", preprobedelay, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "UseCH0", MapHeadsToCH0, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "UseCH1", MapHeadsToCH1, Nothing)
        ' Hex keeps the round trip exact, even for negatives: -1 is written as "FFFFFFFF" and
        ' HexNumber parsing returns -1.
        ADOUtils.SetXMLitem(ds, "Options", "AutoLogChange", Hex(AutoLogChange), Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "AlertWithProberPole", Me.UseProberLightPoleToAlert, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "CheckForMagnetOverheat", Me.CheckForMagnetOverheat, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "MagnetOverheatResistanceThreshold", Me.MagnetOverheatResThreshold, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "MagnetOverheatDelayTime", Me.MagnetOverheatDelayTime, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "MagnetOverheatThresholdPct", Me.MagnetOverheatThresholdPct, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "MagnetOverheatAction", Me.MagnetOverheatAction, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "ProberStepMode", Me.ProberStepMode, Nothing)
        ADOUtils.SetXMLitem(ds, "Options", "DisableTemperatureWarning", Me.DisableTemperatureWarning, Nothing)

        ADOUtils.SetXMLitem(ds, "Probe Tip Cleaning", "CleanEnabled", CLogic(objProber.ProbeTipCleanEnabled), Nothing)
        ADOUtils.SetXMLitem(ds, "Probe Tip Cleaning", "CleanByTouchdowns", CLogic(objProber.ProbeTipCleanOnTouchdowns), Nothing)
        ADOUtils.SetXMLitem(ds, "Probe Tip Cleaning", "CleanEveryNTouchdowns", objProber.ProbeTipCleanEveryNTouchdowns, Nothing)
        ADOUtils.SetXMLitem(ds, "Probe Tip Cleaning", "CleanType", CInt(objProber.ProbeTipCleanType), Nothing)
        ' The running touchdown count is saved so RestoreParameters can put it back, with 0 used
        ' when the key is missing.
        ADOUtils.SetXMLitem(ds, "Probe Tip Cleaning", "TouchdownCount", objProber.ProbeTipCleanTouchdownCount, Nothing)
        ADOUtils.SetXMLitem(ds, "Probe Tip Cleaning", "CleanEnabledInTests", CLogic(objProber.ProbeTipCleanEnabledInTests), Nothing)

        ' There is no Try in this method, so an I/O failure while writing propagates to the
        ' caller, unlike in RestoreParameters.
        ds.WriteXml(sFullFileName$)
    End Sub


    ''' <summary>
    ''' Returns True only after every key has been read. A missing file or any exception returns
    ''' False; on an exception, fields read before the failure keep their new values and later ones
    ''' keep their old values.
    ''' </summary>
    Public Function RestoreParameters() As Boolean

        Dim sFullFileName$ = AppDataPath & "\" & "DRAVOFENSetup.xml"
        Dim OldIniFile$
        Dim ds As System.Data.DataSet

        RestoreParameters = False

        Try
            OldIniFile$ = My.Application.Info.DirectoryPath & "\" & "DRAVOFENSetup.ini"

            'move the ini file over to app data if it is not already there
            If (Not File.Exists(sFullFileName$)) AndAlso (File.Exists(OldIniFile$)) Then
                File.Copy(OldIniFile$, sFullFileName$)
                File.Delete(OldIniFile$)
            End If

            'convert from .ini to xml file
            ConvertINItoXML(AppDataPath, "DRAVOFENSetup")

            ' With no file, every field keeps whatever value it already had and the function
            ' returns False.
            If Not File.Exists(sFullFileName$) Then
                gUserMSGBox("Warning!" & vbCrLf & _
                "DRAVOFENSetup.xml file was not found. All system parameters will be set to default.", vbOKOnly, "SolbeZa")
                RestoreParameters = False
                Exit Function
            End If

            ds = New System.Data.DataSet
            ds.ReadXml(sFullFileName$, XmlReadMode.Auto)

            ' Each read passes a per-key fallback as the fourth argument, for example 50 sliders
            ' and an X pitch of 1000.
            objProber.BrokenBarNumSliders = ADOUtils.GetXMLItem(ds, "Broken Bar", "NumSliders", CShort(50), True)
            objProber.BarSetPt1X = ADOUtils.GetXMLItem(ds, "Broken Bar", "BarSetPt1X", CShort(0), True)
            objProber.BarSetPt1Y = ADOUtils.GetXMLItem(ds, "Broken Bar", "BarSetPt1Y", CShort(0), True)
            objProber.BrokenBarXPitch = ADOUtils.GetXMLItem(ds, "Broken Bar", "XSliderPitch", CSng(1000), True)
            objProber.BrokenBarYPitch = ADOUtils.GetXMLItem(ds, "Broken Bar", "YSliderPitch", CSng(0), True)
            objProber.UseCustomZ = ADOUtils.GetXMLItem(ds, "Broken Bar", "UseCustomZ", CInt(0), True)
            objProber.CustomZHeight = ADOUtils.GetXMLItem(ds, "Broken Bar", "CustomZHeight", CInt(0), True)
            objProber.CustomZTravelOffset = ADOUtils.GetXMLItem(ds, "Broken Bar", "CustomZTravelOffset", CInt(0), True)

            WaferMapNumber = ADOUtils.GetXMLItem(ds, "LastSettings", "WaferMapNumber", CShort(1), True)
            frmMainTop = ADOUtils.GetXMLItem(ds, "LastSettings", "frmMainTop", CInt(0), True)
            frmMainLeft = ADOUtils.GetXMLItem(ds, "LastSettings", "frmMainLeft", CInt(0), True)
            objProber.TestAllBlocks = ADOUtils.GetXMLItem(ds, "LastSettings", "TestAllBlocks", CShort(0), True)

            GPIBaddress = ADOUtils.GetXMLItem(ds, "Options", "GPIBAddress", CShort(2), True)
            WaferSetupFile = ADOUtils.GetXMLItem(ds, "Options", "WaferSetupFile", "", True)
            PreProbe = ADOUtils.GetXMLItem(ds, "Options", "PreProbe", False, True)
            preprobeXOffset = ADOUtils.GetXMLItem(ds, "Options", "PreProbeXOffset", CInt(100), True)
            preprobeYOffset = ADOUtils.GetXMLItem(ds, "Options", "PreProbeYOffset", CInt(100), True)
            preprobedelay = ADOUtils.GetXMLItem(ds, "Options", "PreProbeDelay", CInt(0), True)
            MapHeadsToCH0 = ADOUtils.GetXMLItem(ds, "Options", "UseCH0", True, True)
            MapHeadsToCH1 = ADOUtils.GetXMLItem(ds, "Options", "UseCH1", False, True)
            ' Example: UseCH0 True and UseCH1 False gives PrbBothChannels False and ChToProbe 0;
            ' both True gives PrbBothChannels True and leaves ChToProbe untouched.
            PrbBothChannels = MapHeadsToCH0 And MapHeadsToCH1
            If Not PrbBothChannels Then
                If MapHeadsToCH0 = True Then
                    ChToProbe = 0
                ElseIf MapHeadsToCH1 = True Then
                    ChToProbe = 1
                End If
            End If
            ' A stored value that is not valid hex throws here; the Catch below then returns
            ' False, and the settings after this line stay unread.
            AutoLogChange = Integer.Parse(ADOUtils.GetXMLItem(ds, "Options", "AutoLogChange", "0", True), NumberStyles.HexNumber)
            UseProberLightPoleToAlert = ADOUtils.GetXMLItem(ds, "Options", "AlertWithProberPole", False, True)
            CheckForMagnetOverheat = ADOUtils.GetXMLItem(ds, "Options", "CheckForMagnetOverheat", False, True)
            MagnetOverheatResThreshold = ADOUtils.GetXMLItem(ds, "Options", "MagnetOverheatResistanceThreshold", CInt(0), True)
            MagnetOverheatDelayTime = ADOUtils.GetXMLItem(ds, "Options", "MagnetOverheatDelayTime", CInt(0), True)
            MagnetOverheatThresholdPct = ADOUtils.GetXMLItem(ds, "Options", "MagnetOverheatThresholdPct", CInt(0), True)
            MagnetOverheatAction = ADOUtils.GetXMLItem(ds, "Options", "MagnetOverheatAction", CShort(0), True)
            DisableTemperatureWarning = ADOUtils.GetXMLItem(ds, "Options", "DisableTemperatureWarning", False, True)
            ' Only warns; loading continues and the stored flag is still kept.
            If CheckForMagnetOverheat Then
                gUserMSGBox("'Check for Magnet Overheat' is obsolete in DRAVOFEN driver.  Please disable this option in Tester Option menu." & "Similar feature can be found in 'Magnet Overheat' under Production test configuration menu.", _
                            MsgBoxStyle.OkOnly, "SolbeZa")
            End If
            ProberStepMode = ADOUtils.GetXMLItem(ds, "Options", "ProberStepMode", CShort(0), True)
            ' The restored step mode is applied to the prober's step directions straight away, not
            ' just stored.
            SetProberStepDirections(ProberStepMode)

            objProber.ProbeTipCleanEnabled = ADOUtils.GetXMLItem(ds, "Probe Tip Cleaning", "CleanEnabled", CInt(0), True)
            objProber.ProbeTipCleanOnTouchdowns = ADOUtils.GetXMLItem(ds, "Probe Tip Cleaning", "CleanByTouchdowns", CInt(-1), True)  '' defaults to touchdown cleaning
            ' Overwrites the value just read, so touchdown-based cleaning is on after every
            ' successful restore, whatever the file holds.
            objProber.ProbeTipCleanOnTouchdowns = True
            objProber.ProbeTipCleanEveryNTouchdowns = ADOUtils.GetXMLItem(ds, "Probe Tip Cleaning", "CleanEveryNTouchdowns", CInt(1000), True)
            objProber.ProbeTipCleanType = ADOUtils.GetXMLItem(ds, "Probe Tip Cleaning", "CleanType", CInt(1), True)
            objProber.ProbeTipCleanTouchdownCount = ADOUtils.GetXMLItem(ds, "Probe Tip Cleaning", "TouchdownCount", CInt(0), True)
            objProber.ProbeTipCleanEnabledInTests = ADOUtils.GetXMLItem(ds, "Probe Tip Cleaning", "CleanEnabledInTests", CInt(0), True)
            RestoreParameters = True

        Catch ex As Exception
            ' The failure is passed to ExceptionHandler with this module's prefix, and the
            ' function keeps its initial False result.
            ExceptionHandler("RestoreParameters", ex, ErrModId)
        End Try

    End Function


    ''' <summary>
    ''' The cooling limit is ResThreshold minus PctOfThreshold percent of it; for 10 and 20 the
    ''' limit is 8. Returns True once a reading is at or below that limit, and False on abort. The
    ''' ByRef arguments are only read.
    ''' </summary>
    Public Function MagnetOverHeatDelayRoutine(ByRef ResThreshold As Single, ByRef PctOfThreshold As Single, ByRef DelayTime As Single) As Boolean
        Dim cTimer As CStopWatchMM = New CStopWatchMM
        Dim Resistance As Single
        MagnetOverHeatDelayRoutine = False
        ' Cleared on entry so an abort left over from an earlier run does not end this one; code
        ' run during DoEvents can set it while waiting.
        MagnetLoopAbort = False
        Resistance = QST.PSBoardParameters.MagnetResistance(0.5)
        ' Status text is written only when the status bar object exists; the same guard is used
        ' for every update below.
        If gfrmMain.sbar IsNot Nothing Then gfrmMain._sbar_Panel1.Text = "MagnetOverheat Detected:  Res = " & Resistance

        ' If the first reading is already at or below the limit, the loop is skipped and no
        ' waiting happens.
        While Resistance > ResThreshold - ((ResThreshold * PctOfThreshold) / 100)
            cTimer.Reset()
            Do
                ' Lets the UI process events during the busy wait, which is the only way AbortTest
                ' or MagnetLoopAbort can change while this loop runs.
                System.Windows.Forms.Application.DoEvents()
                If (QST.QuasiParameters.AbortTest) Or (MagnetLoopAbort) Then
                    MagnetOverHeatDelayRoutine = False
                    Exit Function
                End If
            Loop While cTimer.ElapsedTimems < DelayTime * 1000
            Resistance = QST.PSBoardParameters.MagnetResistance(0.5)
            ' The time shown is the length of the wait that just ended, roughly DelayTime, not the
            ' total time spent cooling.
            If gfrmMain.sbar IsNot Nothing Then gfrmMain._sbar_Panel1.Text = "MagnetOverheat Detected: Res = " & Resistance & " Time = " & cTimer.ElapsedTimems / 1000

        End While
        ' Reached only after the while condition fails, so Resistance is already at or below the
        ' limit here; an abort during a wait has already returned False.
        If (MagnetLoopAbort) Or (QST.QuasiParameters.AbortTest) Then
            If gfrmMain.sbar IsNot Nothing Then gfrmMain._sbar_Panel1.Text = "Magnet Cooling Routine Aborted"

        Else
            If gfrmMain.sbar IsNot Nothing Then gfrmMain._sbar_Panel1.Text = "MagnetOver Cooled: Res = " & Resistance
        End If
        ' Uses the same limit formula as the loop condition, so both must change together: a
        ' reading at or below the limit is a successful cooling.
        If Resistance <= ResThreshold - ((ResThreshold * PctOfThreshold) / 100) Then
            MagnetOverHeatDelayRoutine = True
        Else
            MagnetOverHeatDelayRoutine = False
        End If
    End Function
End Class
