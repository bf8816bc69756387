' Holds the program's shared state and common helpers: the host object QST, the prober, tester,
' video and wafer-description objects, one instance of each form, and flags read across modules.
' Message boxes and exception reports go through QST when it is set and fall back to local dialogs
' when it is not. GetAppDataPath must run before the log writers, the INI conversion or the
' generic database fallback read AppDataPath, because until then it is empty. The other helpers
' parse delimited strings, check array indexes, search tree nodes, map a step mode to prober step
' directions and switch the camera light.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Threading


Module ModMain
	Private Const ErrModId As String = "modMain: "
	Public AppDataPath As String = ""
	''' <summary>
	''' Only builds the path under the common application data folder; the folder is not created
	''' here.
	''' </summary>
	Public Sub GetAppDataPath()
		AppDataPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & _
							"\DalviDor Int'l\SolbeZa"
	End Sub

	Public QST As Quasi97.Application
	Public Device As Short
	Public tmpString As String
	Public FoundDevices() As Short
	Public BlnLogGPIBErrors As Boolean
	Public BlnLogProbeErrors As Boolean
	Public BlnLogErrors As Boolean
	Public ProbeStepXDirection As Short
	Public ProbeStepYDirection As Short

	'Clean up triggers-only push instead of push or lock
	Public Enum PurposeEnum As Short
		''' <summary>
		''' GetGradePurposeNumber returns these values: 1 when only failures were recorded, and 2 or
		''' more for a passing grade.
		''' </summary>
		Inputonly = 0
		FailHead = 1
		usergrade = 2
	End Enum

	''' <summary>
	''' All of these objects are created when the module is first used; gFrmWaferSetup and
	''' gfrmWaferFileSetup are two separate instances of the same form type.
	''' </summary>
	Public objProber As New ClsDRAVOFENProberUF300
	Public objVideo As New clsVideo
	Public objWaferDesc As New clsWaferDesc
	Public objTester As clsTester = New clsTester()
	Public gFrmDiag As New frmDiagnostics 'modified as dravofen diagnostics
	Public gfrmMain As New frmMain
	Public gfrmProbeCard As New FrmProbeCard
	Public gfrmPCAlign As New frmProbeCardAlign
	Public gfrmTesterOpt As New frmTesterOptions
	Public gFrmWaferDescr As New frmWaferDescription
	Public gFrmWaferSetup As New FrmWaferFileSetup
	Public gFrmWaferSM As New frmWaferSliderMap
	Public gFrmProberInterface As New FrmProberInterface
	Public gfrmProbeTipClean As New frmProbeTipClean
	Public gfrmWaferFileSetup As New FrmWaferFileSetup
	Public gfrmBarSetup As New frmBarSetup
	Public gfrmProbeCardChange As New FrmProbeCardChange

    Public AllAbort As Boolean
	Public clsDriverInitialized As Boolean
	Public clsDriverInstanceCounter As Short
	Public NeedToMove As Boolean
	Public GStartNextBlock As Boolean
	Public AppStarted As Boolean
	Public StartInProgress As Boolean
	Public BoardIndex As Short = 0
	Public PrimaryAddress As Short = 5
	Public SecondaryAddress As Short = 0
	Public FrontEndBoard As Quasi97.cls2xBarG3


	Public Const CONFIGHSA As Short = 1, CONFIG2XBARG3 As Short = 8
	Public Const Manufacturer As String = "DalviDor Int'l"
	Public SuppressTempMsg As Boolean
	Public gTimer As New Quasi97.CStopWatchMM
	Public IgnoreQSTEvents As Boolean = False

	Public gOneSliderMode As Boolean = False
	''' <summary>
	''' Shows the source tag, the message and the stack trace, titled with ex.Source, in the host's
	''' box when QST is set and in a Windows Forms box otherwise; nothing is written to a file.
	''' </summary>
	Public Sub ExceptionHandler(ByVal errsource As String, ByVal ex As Exception, ByVal errmodid As String)
		If Not QST Is Nothing Then

			QST.UserMsgBox("[" & errsource & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, MsgBoxStyle.OkOnly, ex.Source, 0)
		Else
			MessageBox.Show("[" & errsource & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, ex.Source, MessageBoxButtons.OK)
		End If
	End Sub

	Public Sub ConvertINItoXML(ByVal lAppDataPath As String, ByVal fNameNoExtension As String)
		Dim fpath As String = lAppDataPath & "\" & fNameNoExtension & ".ini"
		Dim fpathx As String = lAppDataPath & "\" & fNameNoExtension & ".xml"

		' Converts only when the INI file exists and no XML file does, so an existing XML file is
		' never overwritten and repeated calls do nothing.
		If IO.File.Exists(fpath) And Not IO.File.Exists(fpathx) Then
			ISIServdotNet.INI2XML.Convert(fpath, fpathx)
		End If
	End Sub
	Public Function CLogic(ByVal Testcase As Boolean) As Short
		If Testcase Then
			CLogic = 1
		Else
			CLogic = 0
		End If
	End Function

	''' <summary>
	''' Because frmPTr is ByRef, a missing or disposed form is replaced in the caller's variable by
	''' a new fType made with its parameterless constructor; fType must derive from Form.
	''' </summary>
	Public Sub GShowForm(ByRef frmPTr As Form, ByVal fType As Type)
		If frmPTr Is Nothing OrElse frmPTr.IsDisposed Then
			frmPTr = Activator.CreateInstance(fType)
		End If
		frmPTr.Show()
	End Sub
	''' <summary>
	''' The wafer setup database is checked and loaded only when the tester parameters are restored.
	''' The power check runs in either case, when QST is set and the light-pole alert is enabled.
	''' </summary>
	Public Sub InitializeTester()
		Dim resp As Short
		Try
			If objTester.RestoreParameters Then
				Dim setupFileFound As Boolean
				setupFileFound = False
				' Retry checks again for the file. Cancel substitutes generic.mdb and ends the loop
				' without checking that this file exists.
				Do
					If Not System.IO.File.Exists(objTester.WaferSetupFile) Then
						resp = gUserMSGBox("Wafer Setup File: " & objTester.WaferSetupFile & " Does not exist", MsgBoxStyle.RetryCancel, "Database Load Error")
						If resp = MsgBoxResult.Cancel Then
							objTester.WaferSetupFile = AppDataPath & "\generic.mdb"
						End If
					Else
						setupFileFound = True
					End If
				Loop While resp = MsgBoxResult.Retry And Not setupFileFound
				objWaferDesc.SetDBase(objTester.WaferSetupFile)
				objWaferDesc.RestoreParameters(-1)
			End If
			If Not QST Is Nothing And objTester.UseProberLightPoleToAlert Then
				If Not QST.QSTHardware.isPowerOn Then
					objProber.AlarmBuzzer("Tester Power is Off", Nothing)
				End If
			End If
		Catch ex As Exception
			ExceptionHandler("InitializeTester", ex, ErrModId)
		End Try
	End Sub
	''' <summary>
	''' Returns the button the user pressed, from the host's box when QST is set and from MsgBox
	''' otherwise.
	''' </summary>
	Public Function gUserMSGBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef title As String = "SolbeZa") As MsgBoxResult
		'as needed
		If QST Is Nothing Then
			gUserMSGBox = MsgBox(Prompt, style, title)
		Else
			gUserMSGBox = QST.UserMsgBox(Prompt, style, title, 0)
		End If
	End Function
	''' <summary>
	''' Checks only the first two dimensions, and the array must have at least two, or UBound on
	''' dimension 2 throws. For a 3 by 4 array, row 2 col 3 is valid and row 3 is not.
	''' </summary>
	Public Function ArrayIndexValid2D(ByVal TargArray As Array, ByVal row As Integer, ByVal col As Integer) As Boolean
		'Row starts at zero
		If TargArray Is Nothing Then Return False
		If row < 0 Then Return False
		If col < 0 Then Return False
		If row > UBound(TargArray, 1) Then Return False
		If col > UBound(TargArray, 2) Then Return False
		Return True
	End Function
	''' <summary>
	''' Trims the text, then cuts as many characters from the right as rightstring has and as many
	''' from the left as LeftString has, without checking that they match; "  [AB]  " with "[" and
	''' "]" gives "AB". Blank input gives "", and text shorter than rightstring makes Left throw.
	''' </summary>
	Public Function ProcessStringStripLeftnRight(ByRef StrtoProcess As String, ByRef LeftString As String, ByRef rightstring As String) As String
		Dim lstr As String
		lstr = Trim(StrtoProcess)
		If lstr <> "" And Len(lstr) <= Len(StrtoProcess) + Len(LeftString) + Len(rightstring) Then
			lstr = Left(lstr, Len(lstr) - Len(rightstring)) 'remove bcr string
			If lstr <> "" Then
				lstr = Right(lstr, Len(lstr) - Len(LeftString)) 'remove left string
			End If
		Else
			lstr = ""
		End If
		ProcessStringStripLeftnRight = lstr
	End Function
	''' <summary>
	''' Reads the first result of the host's test sequencer. A non-empty pass list gives its first
	''' entry plus 2, so entry 0 gives 2 and entry 3 gives 5. Failures alone give 1, and empty lists
	''' give 2. A missing result or any exception gives 0.
	''' </summary>
	Public Function GetGradePurposeNumber(ByRef Grade As String) As Short
		'find the purpose number of the first failed grade
		Dim t_res As Quasi97.ResultNet
		Try
			t_res = CType(QST.TestSequencer, Quasi97.clsLegacyInterface).TestObjNet.colResults(0)
			If t_res Is Nothing Then
				GetGradePurposeNumber = 0
			Else
				If t_res.PASSLIST.Count > 0 Then

					GetGradePurposeNumber = t_res.PASSLIST(0) + 2
				Else
					If t_res.PASSLIST.Count = 0 And t_res.FAILLIST.Count > 0 Then
						GetGradePurposeNumber = 1
					Else
						GetGradePurposeNumber = 2 'neither pass or fail list has anything so erase all map data
					End If
				End If
			End If


			Exit Function
		Catch ex As Exception
			ExceptionHandler("GetGradePurposeNumber", ex, ErrModId)
			GetGradePurposeNumber = 0
		End Try
	End Function
	''' <summary>
	''' Selects the map whose number matches the tester's map; with no match the first item is
	''' selected, and with several matches the last one wins.
	''' </summary>
	Public Sub RefreshMapCombo(ByRef cmbMapNumber As ComboBox)
		Dim indx As Short, selindx As Short
		cmbMapNumber.Items.Clear()
		For indx = 0 To objWaferDesc.MapCrossRefXAR.Count - 1
			cmbMapNumber.Items.Add(objWaferDesc.MapCrossRefXAR(indx).MapName)
			If objWaferDesc.MapCrossRefXAR(indx).MapNumber = objTester.WaferMapNumber Then selindx = indx
		Next
		cmbMapNumber.SelectedIndex = selindx

	End Sub
	''' <summary>
	''' Appends one line per call, opening and closing the file each time; while AppDataPath is
	''' still empty, the path becomes "/GPIBErrorLog.txt".
	''' </summary>
	Public Sub LogGPIBErrors(ByVal logstr As String)
		Try
			Dim fnam As String = AppDataPath & "/GPIBErrorLog.txt"

			Using Output As IO.StreamWriter = New IO.StreamWriter(fnam, True)

				Output.WriteLine(logstr)
			End Using
		Catch ex As Exception
			ExceptionHandler("LogGPIBErrors", ex, ErrModId)
		End Try
	End Sub

	Public Sub LogProbeErrors(ByVal logstr As String)
		Dim fnam As String = AppDataPath & "/ProberErrorLog.txt"
		Try
			Using Output As IO.StreamWriter = New IO.StreamWriter(fnam, True)

				Output.WriteLine(logstr)
			End Using
		Catch ex As Exception
			ExceptionHandler("LogProbeErrors", ex, ErrModId)
		End Try
	End Sub
	''' <summary>
	''' Each entry starts with the current date and time. When EndLineText is given and occurs in
	''' logstr, each piece goes on its own line: the first follows the time stamp and the rest are
	''' tab-indented, so "a|b" with "|" writes "time: a", then a tab and "b".
	''' </summary>
	Public Sub LogErrors(ByRef logstr As String, Optional ByRef LogMultiLines As Boolean = False, Optional ByRef EndLineText As String = "")
		Dim words() As String
		Dim fnam As String = AppDataPath & "/ErrorLog.txt"
		Dim i As Integer
		Dim str As String

		Try
			Using Output As IO.StreamWriter = New IO.StreamWriter(fnam, True)
				str = Date.Now.ToString & ": "
				If IsNothing(LogMultiLines) Then
					Output.WriteLine(str & logstr)
				Else
					If IsNothing(EndLineText) Or EndLineText = "" Then
						Output.WriteLine(str & logstr)
					Else
						words = Split(logstr, EndLineText)
						If UBound(words) <> 0 Then
							'write out each word
							For i = 0 To UBound(words)
								If i <> 0 Then
									str = vbTab
								End If


								Output.WriteLine(str & words(i))
							Next
						Else
							Output.WriteLine(str & logstr)
						End If
					End If
				End If
			End Using
		Catch ex As Exception
			ExceptionHandler("LogErrors", ex, ErrModId)
		End Try
	End Sub

	''' <summary>
	''' Modes 0 to 3 act as two bits: the upper bit makes the X step positive and the lower bit
	''' makes the Y step positive, so mode 2 gives X +1 and Y -1. Any other mode sets both to -1 and
	''' returns False.
	''' </summary>
	Public Function SetProberStepDirections(ByVal StepMode As Short) As Boolean
		SetProberStepDirections = False
		Try
			Dim ErrorFlag As Boolean
			Select Case StepMode
				Case 0
					ProbeStepXDirection = -1
					ProbeStepYDirection = -1
				Case 1
					ProbeStepXDirection = -1
					ProbeStepYDirection = 1
				Case 2
					ProbeStepXDirection = 1
					ProbeStepYDirection = -1
				Case 3
					ProbeStepXDirection = 1
					ProbeStepYDirection = 1
				Case Else
					ProbeStepXDirection = -1
					ProbeStepYDirection = -1
					ErrorFlag = True
			End Select

			If ErrorFlag Then
				SetProberStepDirections = False
			Else
				SetProberStepDirections = True
			End If
		Catch ex As Exception
			ExceptionHandler("SetProbeStepDirections", ex, ErrModId)
		End Try

	End Function
	''' <summary>
	''' Searches depth first in node order, testing each node before its children, and returns the
	''' first node whose Name matches, or Nothing when none does.
	''' </summary>
	Public Function LookupNodeRec(ByVal tn As TreeNodeCollection, ByVal nodeName As String) As TreeNode
		Dim n As TreeNode
		For Each n In tn
			If n.Name = nodeName Then
				Return n
			End If
			If n.Nodes.Count > 0 Then
				Dim rnode As TreeNode = LookupNodeRec(n.Nodes, nodeName)
				If Not rnode Is Nothing Then Return rnode
			End If
		Next
		Return Nothing
	End Function
	''' <summary>
	''' DoubleBuffered is not public on DataGridView, so it is set through reflection.
	''' </summary>
	Public Sub DoubleBufferedDGV(ByRef dgv As DataGridView, ByVal setting As Boolean)
		'this allows vscroll display while dragging
		dgv.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(dgv, setting, Nothing)
	End Sub

	''' <summary>
	''' Splits at the first occurrence of sDelim's first character, or at a space when sDelim is
	''' empty; "A,B,C" with "," returns "A" and leaves "B,C" in sLine. Without a delimiter, the
	''' whole line is returned and sLine becomes empty.
	''' </summary>
	Public Function ParseNext(ByRef sLine As String, ByRef sDelim As String) As String
		' A Short holds positions only up to 32767, so a delimiter found further along makes this
		' assignment throw an overflow exception.
		Dim iDelimPos As Short
		Dim sFirst As String
		Dim sRemainder As String
		Dim sCurrDelim As String
		If sDelim = "" Then
			sCurrDelim = " "
		Else
			sCurrDelim = Left(sDelim, 1)
		End If
		iDelimPos = InStr(sLine, sCurrDelim)

		If iDelimPos Then
			sFirst = Left(sLine, iDelimPos - 1)
			sRemainder = Right(sLine, Len(sLine) - iDelimPos)
		Else
			sFirst = sLine
			sRemainder = ""
		End If

		sLine = sRemainder
		ParseNext = sFirst
	End Function

	''' <summary>
	''' Works like ParseNext but splits at the last delimiter: "A,B,C" returns "A,B" and leaves "C".
	''' The InStr call only tests that a delimiter exists, and the backward loop finds its last
	''' position.
	''' </summary>
	Public Function ParseLast(ByRef sLine As String, ByRef sDelim As String) As String
		Dim iDelimPos As Short
		Dim sFirst As String
		Dim sRemainder As String
		Dim sCurrDelim As String
		If sDelim = "" Then
			sCurrDelim = " "
		Else
			sCurrDelim = Left(sDelim, 1)
		End If
		iDelimPos = InStr(sLine, sCurrDelim)

		If iDelimPos Then
			For i As Short = Len(sLine) To 1 Step -1
				If Mid(sLine, i, 1) = sCurrDelim Then
					iDelimPos = i
					Exit For
				End If
			Next
			sFirst = Left(sLine, iDelimPos - 1)
			sRemainder = Right(sLine, Len(sLine) - iDelimPos)
		Else
			sFirst = sLine
			sRemainder = ""
		End If

		sLine = sRemainder
		ParseLast = sFirst
	End Function

	''' <summary>
	''' Matches the whole sDelim and, unlike ParseNext, leaves it at the start of sLine: "key=:=val"
	''' with "=:=" returns "key" and leaves "=:=val". Callers must remove the delimiter before
	''' parsing on, or the next call returns "". With no match, it returns "" and leaves sLine
	''' unchanged.
	''' </summary>
	Public Function ParseNextString(ByRef sLine As String, ByVal sDelim As String) As String
		Dim iDelimPos As Short
		Dim sFirst As String
		Dim sRemainder As String
		Dim iDelLen As Short
		iDelLen = Len(sDelim)

		iDelimPos = InStr(sLine, sDelim)

		If iDelimPos Then
			sFirst = Left(sLine, iDelimPos - 1)
			sRemainder = Right(sLine, Len(sLine) - (iDelimPos - 1))
		Else
			sFirst = ""
			sRemainder = sLine
		End If

		sLine = sRemainder
		ParseNextString = sFirst
	End Function

	''' <summary>
	''' QST must be set. Each branch writes the host hardware register and swaps the main form's
	''' camera-light check box image to match the new state.
	''' </summary>
	Public Sub TurnOnOffLedPower(ByVal TurnOff As Boolean)

		'2 outputs called power and flash to the light. if off for camera, turn out both
		If TurnOff Then
			QST.Hardware.SetRegBits(6, &H800S, &H800S) 'turn both off
			gfrmMain.ChkBxCameraLed.Image = My.Resources.Lightoff
		Else
			QST.Hardware.SetRegBits(6, &H800S, 0) 'turn both on
			gfrmMain.ChkBxCameraLed.Image = My.Resources.Lighton
		End If
	End Sub
End Module
