Imports System.IO
Imports System.Reflection

' Starts the add-in as the host program does: the host object (with the video option configured), the Driver
' loaded into it, Initialize3 and OpenSetupFileTerminate. Message boxes answer `answer` without showing, and are kept in Host.Messages.
Module TestHost
    Public ReadOnly DataFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "DalviDor Int'l", "SolbeZa")

    Public Function StartAddIn(Optional ByVal answer As MsgBoxResult = MsgBoxResult.Ok) As Driver
        Dim qst As New Quasi97.Application
        qst.MsgBoxAnswer = answer
        qst.HOptionManager.AddModule("vdMatrox9Opt.Driver", "*", "AlignVideo", "")
        Dim drv As New Driver
        qst.LoadOption(drv)
        drv.Initialize3("", qst)
        drv.OpenSetupFileTerminate("", Nothing)
        Return drv
    End Function

    Public ReadOnly Property Host As Quasi97.Application
        Get
            Return ModMain.QST
        End Get
    End Property

    ' Raises a control's event through its protected On... method, as the control does when the user acts on it.
    Public Sub Raise(ByVal control As Object, ByVal method As String, ByVal e As EventArgs)
        control.GetType.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType}, Nothing).Invoke(control, {e})
    End Sub

    ' A click on a button or menu item, as its Handles clause receives it.
    Public Sub Click(ByVal item As Object)
        Raise(item, "OnClick", EventArgs.Empty)
    End Sub

    ' Pumps the UI thread's messages until the started run, and every restart it arms, has ended.
    Public Sub WaitForRun()
        Dim limit As Date = Now.AddSeconds(60)
        Do While (Host.QuasiParameters.Running Or gfrmMain.tmrRestartTest.Enabled) And Now < limit
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ' Runs body with the data folder's settings file as it is now, and puts it back afterwards.
    Public Sub KeepingSettings(ByVal body As Action)
        Dim settings As String = Path.Combine(DataFolder, "DRAVOFENSetup.xml")
        Dim saved As String = File.ReadAllText(settings)
        Try
            body()
        Finally
            File.WriteAllText(settings, saved)
            File.Delete(Path.Combine(DataFolder, "DRAVOFENSetup.ini"))
        End Try
    End Sub
End Module
