' Stand-in for the host tester program's library (Quasi97): the host object an add-in gets as
' QST, its parameter objects, and the host's part of a production run.

Namespace Quasi97

    Public Class Application
        Public ReadOnly QuasiParameters As clsQuasiParameters
        Public ReadOnly OptionsParameters As New clsOptionsParameters
        Public ReadOnly SystemParameters As clsSystemParameters
        Public ReadOnly DesignatorsParameters As clsDesignatorsParameters
        Public ReadOnly StaticTests As clsStaticTests
        Public ReadOnly TestSequencer As New clsLegacyInterface
        Public ReadOnly HOptionManager As New clsHOptionManager
        Public ReadOnly Barx2G3Parameters As New cls2xBarG3
        Public ReadOnly Hardware As New clsHardware
        Public ReadOnly PSBoardParameters As New clsPSBoardParameters
        Public ReadOnly QSTHardware As New clsQSTHardware

        ' When set, UserMsgBox returns it without showing anything.
        Public MsgBoxAnswer As Nullable(Of MsgBoxResult)
        ' Every prompt UserMsgBox was asked to show.
        Public ReadOnly Messages As New List(Of String)

        ' The loaded option whose callbacks the host calls.
        Private mDriver As ihCallBacks
        ' Posts work to the UI thread's message queue, as the host's own window does.
        Private ReadOnly mPoster As New Control

        Public Sub New()
            QuasiParameters = New clsQuasiParameters(Me)
            SystemParameters = New clsSystemParameters(Me)
            DesignatorsParameters = New clsDesignatorsParameters(Me)
            StaticTests = New clsStaticTests(Me)
        End Sub

        ' Loads an option: its callbacks are called from now on.
        Public Sub LoadOption(ByVal opt As ihCallBacks)
            mDriver = opt
        End Sub

        Public ReadOnly Property LoadedOption() As ihCallBacks
            Get
                Return mDriver
            End Get
        End Property

        Public Function UserMsgBox(ByVal prompt As String, Optional ByVal style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "", Optional ByVal helpId As Integer = 0) As MsgBoxResult
            Messages.Add(prompt)
            If MsgBoxAnswer.HasValue Then Return MsgBoxAnswer.Value
            Return MsgBox(prompt, style, title)
        End Function

        ' The start of a production run: whether the loaded option took it.
        Friend Function StartDevice() As Boolean
            Dim state As Boolean = True
            QuasiParameters.BreakProduction = False
            mDriver.StartStopDeviceInitiate(state)
            mDriver.StartStopDeviceTerminate(state)
            Return state
        End Function

        ' Runs work on the UI thread once the caller has returned to the message loop.
        Friend Sub Post(ByVal work As MethodInvoker)
            If Not mPoster.IsHandleCreated Then mPoster.CreateControl()
            mPoster.BeginInvoke(work)
        End Sub

        ' The cycles of a started run over the loaded option's callbacks, then its stop.
        Friend Sub RunCycles()
            Dim state As Boolean
            Dim stopRun As Boolean
            Dim grade As String
            Dim test As Object
            Dim st As Object
            Dim res As ResultNet

            For c As Integer = 1 To TestSequencer.Cycles
                mDriver.ProductionTestEvents_RunTestInitiate()
                For h As Short = 0 To Math.Min(SystemParameters.NumberOfHeads - 1, OptionsParameters.hdSelect.Upperbound(1))
                    If CBool(OptionsParameters.hdSelect(h, 1)) Then
                        QuasiParameters.CurrentHead = h
                        stopRun = ProductionStopped()
                        If stopRun Then Exit For
                        For i As Integer = 1 To StaticTests.ColnonPreampTests.Count
                            test = StaticTests.ColnonPreampTests.Item(i)
                            st = StaticTests
                            test.Execute(st)
                        Next
                        res = TestSequencer.TestObjNet.colResults(0)
                        grade = If(res.FAILLIST.Count > 0, "FAIL", "PASS")
                        mDriver.GradeHeadTerminate(grade)
                    End If
                Next
                If Not stopRun Then
                    mDriver.ProductionTestEvents_RunTestTerminate()
                    stopRun = ProductionStopped()
                End If
                If stopRun Then Exit For
            Next

            If QuasiParameters.AbortTest Then mDriver.AbortTestInitiate(True)
            state = False
            mDriver.StartStopDeviceInitiate(state)
            mDriver.StartStopDeviceTerminate(state)
        End Sub

        Private Function ProductionStopped() As Boolean
            Return QuasiParameters.BreakProduction Or QuasiParameters.AbortTest Or Not QuasiParameters.mStart
        End Function

        Friend Sub HeadChanged(ByRef hd As Short)
            If mDriver Is Nothing Then Exit Sub
            mDriver.CurrentHeadInitiate(hd)
        End Sub

        Friend Sub HeadChangeDone(ByVal hd As Short)
            If mDriver Is Nothing Then Exit Sub
            mDriver.CurrentHeadTerminate(hd)
        End Sub
    End Class

    Public Class clsQuasiParameters
        Private mApp As Application
        Private mCurrentHead As Short
        Friend mStart As Boolean
        Private mRunning As Boolean
        Private mStartAgain As Boolean
        Private mPartReference As New Dictionary(Of Integer, String)

        Public AbortTest As Boolean
        Public BreakProduction As Boolean
        Public ExecutionPending As Boolean
        Public ReadBias As Boolean
        Public SecurityLevel As enumSecurityLevel = enumSecurityLevel.Engineer
        Public ConnectedDevice As enumDevice = enumDevice.Biaspoint
        Public LogFileOpened As String = ""

        Friend Sub New(ByVal owner As Application)
            mApp = owner
        End Sub

        ' Setting a head tells the loaded option before and after the change, even when the head is unchanged.
        Public Property CurrentHead() As Short
            Get
                Return mCurrentHead
            End Get
            Set(ByVal value As Short)
                mApp.HeadChanged(value)
                mCurrentHead = value
                mApp.HeadChangeDone(value)
            End Set
        End Property

        ' True starts production: the start callbacks at once, then the cycles on the UI thread after
        ' the caller has returned (a start asked for during a run follows it); False stops it.
        ' Reads whether the last start was accepted and not stopped.
        Public Property Start() As Boolean
            Get
                Return mStart
            End Get
            Set(ByVal value As Boolean)
                mStart = value
                If Not value Or mApp.LoadedOption Is Nothing Then Exit Property
                If mRunning Then
                    mStartAgain = True
                    Exit Property
                End If
                mStart = mApp.StartDevice()
                If Not mStart Then Exit Property
                mRunning = True
                mApp.Post(AddressOf RunStarted)
            End Set
        End Property

        ' True from a taken start until its run has stopped.
        Public ReadOnly Property Running() As Boolean
            Get
                Return mRunning
            End Get
        End Property

        Private Sub RunStarted()
            Try
                mApp.RunCycles()
            Finally
                mRunning = False
            End Try
            If mStartAgain Then
                mStartAgain = False
                Start = True
            End If
        End Sub

        Public Property PartReference(ByVal index As Integer) As String
            Get
                Dim s As String = ""
                mPartReference.TryGetValue(index, s)
                Return s
            End Get
            Set(ByVal value As String)
                mPartReference(index) = value
            End Set
        End Property

        Public Sub ConnectDevice(ByVal dev As enumDevice)
            ConnectedDevice = dev
        End Sub

        Public Sub OpenLogFile(ByVal path As String)
            LogFileOpened = path
        End Sub
    End Class

    Public Class clsOptionsParameters
        ' Per head: column 1 selected, 2 serial, 4 0/1, 5 channel.
        Public ReadOnly hdSelect As New clsXarrayShell(2, 6)
        Public DisableHdSelectRestore As Boolean
        Public AutoCreateLogFile As Boolean
        Public LogFileName As String = ""
    End Class

    Public Class clsSystemParameters
        Private mApp As Application
        Private mNumberOfHeads As Short = 2
        Public TesterConfig As enumTesterConfig = enumTesterConfig.Barx2_G3
        Public PartID As String = ""
        Public DefaultReadBiasCh1 As Single = 100
        Public DefaultReadBiasCh2 As Single = 100

        Friend Sub New(ByVal owner As Application)
            mApp = owner
        End Sub

        ' More heads than hdSelect has rows grow it.
        Public Property NumberOfHeads() As Short
            Get
                Return mNumberOfHeads
            End Get
            Set(ByVal value As Short)
                mNumberOfHeads = value
                If value - 1 > mApp.OptionsParameters.hdSelect.Upperbound(1) Then mApp.OptionsParameters.hdSelect.SetRows(value, True)
            End Set
        End Property
    End Class

    Public Class clsDesignatorsParameters
        Private mApp As Application
        ' Per head: column 1 serial number.
        Public ReadOnly HdSerNumber As New clsXarrayShell(2, 2)

        Friend Sub New(ByVal owner As Application)
            mApp = owner
        End Sub

        ' Clears the designators and sizes them to the heads of hdSelect.
        Public Sub RedimDesignators()
            HdSerNumber.SetRows(mApp.OptionsParameters.hdSelect.Upperbound(1) + 1, False)
        End Sub
    End Class

    ' Option modules by the function they serve.
    Public Class clsHOptionManager
        Private mModules As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ' Creates the module from its type name (progId) in this library; an unknown type adds nothing.
        Public Sub AddModule(ByVal progId As String, ByVal devName As String, ByVal func As String, ByVal settings As String)
            For Each t As Type In GetType(clsHOptionManager).Assembly.GetTypes()
                If t.FullName = progId OrElse t.FullName.EndsWith("." & progId) Then
                    mModules(func) = Activator.CreateInstance(t)
                    Exit Sub
                End If
            Next
        End Sub

        Public Function GetPointerByFunction(ByVal func As String) As Object
            Dim m As Object = Nothing
            mModules.TryGetValue(func, m)
            Return m
        End Function

        Public Function GetPointerByFunctionNET(ByVal func As String) As Object
            Return GetPointerByFunction(func)
        End Function
    End Class

    Public Class clsHardware
        Public ReadOnly Registers As New Dictionary(Of Integer, Integer)

        ' Sets the bits of mask in register reg to those of value.
        Public Sub SetRegBits(ByVal reg As Integer, ByVal mask As Integer, ByVal value As Integer)
            Dim old As Integer = 0
            Registers.TryGetValue(reg, old)
            Registers(reg) = (old And Not mask) Or (value And mask)
        End Sub
    End Class

    Public Class clsPSBoardParameters
        ' Magnet coil resistance (ohm) the board measures.
        Public MagnetRes As Single = 5

        Public Function MagnetResistance(ByVal current As Double) As Single
            Return MagnetRes
        End Function
    End Class

    Public Class clsQSTHardware
        Public isPowerOn As Boolean = True
    End Class

End Namespace
