' Stand-in for the host tester program's library (Quasi97): the interfaces an add-in option
' implements, with the signatures the add-in's Driver implements them with.

Namespace Quasi97

    ' Only imported by the add-in; nothing from it is used.
    Public Module QuasiCls
    End Module

    ' Only imported by the add-in; nothing from it is used.
    Public Module iPTGCallBacks
    End Module

    Public Interface iHOption
        Inherits ihCallBacks
        Property NetHostCallBack() As Object
        ReadOnly Property EventInterests() As Integer
        ReadOnly Property Initialized() As Boolean
        Sub UpdateUserFeedback(ByRef lastUserFeedback As String, ByRef prg As Single)
        Sub Initialize3(ByVal str As String, ByRef q As Object)
        ReadOnly Property Status() As Short
        Sub AddNotifier(ByRef notobj As Object)
        Sub RemoveNotifier(ByRef notobj As Object)
        Sub detectAllNew(ByRef DevAr() As String)
        Sub NotifyOptionsUpdated()
        Function CheckHealth(ByRef usrdescr As String, ByVal PartLoadedState As Byte) As Short
        Function Recover(ByRef usrdescr As String) As Short
        Sub ShowUserMenu()
        Sub ShowDiagnostics()
        Sub FillOutPartIDTerminate(ByRef HeadNum As Short, ByRef partid As String)
        Sub SetBiasInitiate(ByRef chan As Short, ByRef Bias As Single)
        Sub GetBiasTerminate(ByRef chan As Short, ByRef Bias As Single)
    End Interface

    Public Interface ihCallBacks
        Sub DisplayResultsInitiate(ByRef FuncPTR As Object)
        Sub FailureThresholdFlag(ByRef state As Short)
        Sub ProductionFormKeyDown(ByRef KeyCode As Short, ByRef Shift As Short)
        Sub ValidateHeadNew(ByRef state As Short, ByRef res As Single)
        Sub ProductionTestEvents_RunTestInitiate()
        Sub ProductionTestEvents_RunTestTerminate()
        Sub GetMechDriverBlockNames(ByVal SetupFilename As String, ByRef BlockNames() As String)
        Sub OpenMechDriverSetup(ByVal SetupFilename As String, ByVal WaferMode As Short, ByVal SingleBlockName As String, ByRef retState As Boolean)
        Sub SetMechDriverIgnoreEvents(ByVal isOn As Boolean)
        Sub GetMechDriverIgnoreEvents(ByRef isOn As Boolean)
        Sub OperatorModeProduction(ByVal started As Boolean)
        Sub AbortTestInitiate(ByRef aborted As Boolean)
        Sub CloseLogFileInitiate(ByRef Filename As String, ByRef Abort As Boolean)
        Sub LogResultsInitiate(ByRef Abort As Boolean)
        Sub CurrentHeadInitiate(ByRef hd As Short)
        Sub LoginInitiate()
        Sub OpenSetupFileTerminate(ByRef Filename As String, ByRef DB As Object)
        Sub OpenLogFileTerminate(ByRef Filename As String)
        Sub OpenTextLogFileInitiate(ByRef Filename As String, ByRef Abort As Boolean)
        Sub StartStopDeviceInitiate(ByRef state As Boolean)
        Sub StartStopDeviceTerminate(ByRef state As Boolean)
        Sub ShowDeviceSetupMenu()
        Sub Terminate()
        Sub GradeHeadTerminate(ByRef GradeHead As String)
        Sub SingleTestGradeTestInitiate(ByRef TestObj As Object, ByRef RsltIDX As Short)
        Sub SingleTestGradeTestTerminate(ByRef TestObj As Object, ByRef RsltIDX As Short)
        Sub LoadOnTest()
        Sub LoadOnStress()
        Sub RetestSlider()
        Sub ConnectHead(ByRef doConnect As Byte)
        Sub CurrentHeadTerminate(ByVal hdNum As Short)
        Sub GetChannels(ByRef Channels() As Short)
        Function GetNewProperties2(ByRef propDetails(,) As String) As Object
        Sub SetChannels(ByRef Channels() As Short)
        Sub SetupOpenClose(ByVal DoOpen As Boolean)
        Sub StartStop(ByRef doStart As Boolean)
        ReadOnly Property UserControl() As String
    End Interface

End Namespace
