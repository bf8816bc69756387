' Wraps a National Instruments NI-488.2 GPIB device for string reads, writes, serial polls and
' service-request notification, with a simulate switch that bypasses the bus. IBWrite records each
' command in LastWriteCommand before sending it. IBRead uses that history to label its error
' reports and to resend the newest command once when a read is aborted. GpibDevice and GPIBIF must
' be assigned before use, and errors go to ModMain's ExceptionHandler instead of reaching callers.
' The My.Resources module loads the UI bitmaps through one shared resource manager.
Imports NationalInstruments.NI4882

Module modGPIB
	Const ErrModID As String = "modGPIB"
	Public Const GPIBTIMO As NationalInstruments.NI4882.TimeoutValue = NationalInstruments.NI4882.TimeoutValue.T3s
	Public GPIBIF As NationalInstruments.NI4882.Board 'GPIB device is assigned to board, not direct interface
	Public PrimaryAddress As Byte = 0 'private one
	Public GpibDevice As NationalInstruments.NI4882.Device
	Public notifyUpdateStatusHandler As NationalInstruments.NI4882.NotifyCallback 'gpiib srq handler
	Public LastGPIBError As NationalInstruments.NI4882.GpibError
	''' <summary>
	''' Command history: index 1 holds the newest write, index 2 the one before it, and index 0 a
	''' "newest: previous" label used in IBRead error messages. The entries start empty, so IBRead
	''' skips the resend until something has been written.
	''' </summary>
	Public LastWriteCommand() As String = {"", "", ""}
	''' <summary>
	''' When True, IBRead returns the fixed reply "MC", and writes, serial polls and SRQ hookup do
	''' nothing, so the program runs without the bus.
	''' </summary>
	Friend Simulate As Boolean = False
	''' <summary>
	''' Keeps only the text before the first line feed, then drops one trailing carriage return,
	''' changing the caller's string in place; "12.5" &amp; vbCr &amp; vbLf &amp; "x" becomes
	''' "12.5".
	''' </summary>
	Private Sub TrimmedStr(ByRef inpstr As String)
		Dim tmpstr() As String
		'this does exactly what the visual basic command would should have!!!!
		If Len(inpstr) > 0 Then
			tmpstr = Split(inpstr, vbLf)
			inpstr = tmpstr(0)
			If Right(inpstr, 1) = vbLf Or Right(inpstr, 1) = vbCr Then inpstr = Mid(inpstr, 1, Len(inpstr) - 1)
		End If
	End Sub

	Public Function IBRead(Optional ByVal TimeOutms As Integer = -1, Optional ByVal doTrim As Boolean = False) As String
		'this function is needed for the 995 driver
		Dim locIBStr As String
		locIBStr = Space$(100)
		' Checked before the device test so that simulation works even when no device was opened.
		If Simulate Then Return "MC"
		If GpibDevice Is Nothing Then Return ""
		Try
			locIBStr = GpibDevice.ReadString
		Catch ex As NationalInstruments.NI4882.GpibException
			' On an aborted read the newest command is resent and the read is tried once more.
			' Resending goes through IBWrite and shifts the history: with newest "A" and previous
			' "B" it becomes newest "A", previous "A", label "A: A". A second failure is reported
			' and returns an empty string.
			If ex.ErrorCode = NationalInstruments.NI4882.GpibError.IOOperationAborted Then
				Try
					If LastWriteCommand(1) <> "" Then IBWrite(LastWriteCommand(1))
					locIBStr = GpibDevice.ReadString
				Catch ex2 As Exception
					ExceptionHandler("ibread2", ex2, ErrModID)
					Return ""
				End Try
			Else
				' Every other failure also returns an empty string, so callers cannot tell a
				' failed read from an empty reply.
				ExceptionHandler("IBRead: " & LastWriteCommand(0), ex, "ModMain")
				Return ""
			End If
		Catch ex As Exception
			ExceptionHandler("IBRead: " & LastWriteCommand(0), ex, "ModMain")
			Return ""
		End Try
		If doTrim Then Call TrimmedStr(locIBStr)
		Return locIBStr
	End Function
	''' <summary>
	''' Returns without touching the history when there is no device or simulation is on. The
	''' history is updated before sending, so a write that throws still becomes the newest command;
	''' writing "A" then "B" gives the label "B: A".
	''' </summary>
	Public Sub IBWrite(ByVal str As String)
		If GpibDevice Is Nothing Or Simulate Then Exit Sub
		Try
			LastWriteCommand(2) = LastWriteCommand(1)
			LastWriteCommand(1) = str
			LastWriteCommand(0) = LastWriteCommand(1) & ": " & LastWriteCommand(2)
			GpibDevice.Write(str)
		Catch ex As Exception
			ExceptionHandler("IBWrite: " & str, ex, "ModMain")
		End Try
	End Sub
	'should only need serial poll in software, not wait times, hardware or lowest level functions
	Public Function IBRSP() As Integer
		If Simulate Then Return 0
		' Inside this module, PrimaryAddress resolves to this module's Byte field, not ModMain's;
		' Connect sets it to the prober's address. The value returned is the device status byte.
		Return GPIBIF.SerialPoll(New NationalInstruments.NI4882.Address(PrimaryAddress))
	End Function
	''' <summary>
	''' Registers SRQNotify for device service requests and passes "SRQ" as user data; if GpibDevice
	''' is Nothing, the exception is caught and reported.
	''' </summary>
	Public Sub ConnectSRQHandler()
		If Simulate Then Exit Sub
		Try
			GpibDevice.Notify(NationalInstruments.NI4882.GpibStatusFlags.DeviceServiceRequest, AddressOf SRQNotify, "SRQ")
		Catch ex As Exception
			ExceptionHandler("ConnectSRQHandler", ex, ErrModID)
		End Try
	End Sub

	''' <summary>
	''' Stores only the error carried by the notification; GPIBCleanup later reads LastGPIBError.
	''' </summary>
	Public Sub SRQNotify(ByVal sender As Object, ByVal nData As NationalInstruments.NI4882.NotifyData)
		LastGPIBError = nData.Error
	End Sub
	Public Sub CheckGPIBErr(ByRef cmd As String)
	End Sub

	''' <summary>
	''' Shows the last device status in hex and LastGPIBError as a number plus the geErr entry at
	''' that index, then disposes GpibDevice, so the device must be reopened before any further I/O.
	''' </summary>
	Private Sub GPIBCleanup(ByRef Msg As String)

		Dim geErr() As String = {"EDVR", "ECIC", "ENOL", "EADR", "EARG", "ESAC", "EABO", "ENEB", "EDMA", "", "EOIP", "ECAP", "EFSO", "", "EBUS", "ESTB", "ESRQ", "", "", "", "ETAB"}

		gUserMSGBox(Msg & vbCr & "ibsta = &H" & CInt(GpibDevice.LastStatus).ToString("X") & vbCr & "iberr = " & CStr(CInt(LastGPIBError)) & " <" & geErr(LastGPIBError) & ">", MsgBoxStyle.Critical, "Error")

		GpibDevice.Dispose()
	End Sub

End Module

Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        
        ''' <summary>
        ''' Created on first access to ResourceManager and reused after that.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SolbeZa.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property button_turn_off_01() As System.Drawing.Bitmap
            Get
                ' Each bitmap property looks up its resource by name on every call, and CType
                ' yields Nothing when the resource is absent.
                Dim obj As Object = ResourceManager.GetObject("button_turn_off_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property button_turn_on_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("button_turn_on_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ExpandDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExpandDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ExpandUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExpandUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Lightoff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lightoff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Lighton() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lighton", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property [lock]() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lock", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
