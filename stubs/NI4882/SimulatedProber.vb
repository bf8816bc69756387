' Stand-in for the wafer prober on the GPIB bus (a device, not rebuilt): a plain simulation that keeps
' its state and answers the prober commands the add-in sends, with the reply text and the status
' byte (SRQ) each command's caller expects. Its GPIB primary address is the environment variable
' NI4882_SIM_PROBER_ADDRESS, default 5 (the GPIBAddress in the shipped DRAVOFENSetup.xml).
Namespace NationalInstruments.NI4882

    Friend Module Bus
        Friend ReadOnly ProberAddress As Byte = CByte(Val(If(Environment.GetEnvironmentVariable("NI4882_SIM_PROBER_ADDRESS"), "5")))
        Private ReadOnly TheProber As New Prober

        Friend Function ListenerAt(ByVal primaryAddress As Byte) As Prober
            If primaryAddress = ProberAddress Then Return TheProber
            Return Nothing
        End Function

        ' The device at this address, or a GpibException (no listeners) as the bus gives, with the
        ' Error flag in the caller's status.
        Friend Function RequireListener(ByVal primaryAddress As Byte, ByRef status As GpibStatusFlags) As Prober
            Dim p As Prober = ListenerAt(primaryAddress)
            If p Is Nothing Then
                status = GpibStatusFlags.Error
                Throw New GpibException(GpibError.NoListeners, "No listener at GPIB address " & primaryAddress.ToString())
            End If
            Return p
        End Function
    End Module

    ' Stage positions are in um, replies in tenths of um. The die grid has the reference die at the
    ' wafer centre; Q and R always report the grid index and position of the current stage position.
    Friend Class Prober
        Const PitchX As Double = 1000, PitchY As Double = 1500      ' index sizes (um)
        Const CenterX As Double = 123861, CenterY As Double = 115710 ' reference die position (um)
        Const RefDieX As Integer = 10, RefDieY As Integer = 10
        Const StartDieX As Integer = 3, StartDieY As Integer = 2
        Const MaxDie As Integer = 20                                ' die indexes run 0..MaxDie
        Const Travel As Double = 250000                             ' stage travel 0..Travel (um)
        Const Slots As Integer = 25                                 ' wafers in cassette 1
        Const LoadTimeMs As Integer = 1500                          ' load and align takes this long

        Private posX, posY As Double            ' stage position (um)
        Private zPos As Integer                 ' chuck height (um); in contact at contactZ or above
        Private contactZ As Integer = 150
        Private stopped As Boolean              ' False = probe state
        Private onChuck As Integer              ' slot of the wafer on the chuck, 0 = none
        Private nextSlot As Integer = 1
        Private lotNumber As Integer = 1
        Private lotActive As Boolean
        Private setTemp As Integer = 250        ' tenths of a degree; the chuck follows at once
        Private passes, fails As Integer
        Private cardTime As Date = Now, cardX As Double, cardY As Double
        Private errType As String = "", errCode As String = "", errMsg As String = ""
        Private reply As String
        ' status bytes raised (SRQ), each with the time it is due; a load's comes when the load is done
        Private ReadOnly queue As New List(Of KeyValuePair(Of Date, Byte))

        Friend Function HasStatus() As Boolean
            Return queue.Exists(Function(s) s.Key <= Now)
        End Function

        Friend Function TakeStatus() As Byte
            Dim i As Integer = queue.FindIndex(Function(s) s.Key <= Now)
            If i < 0 Then Return 0
            Dim stb As Byte = queue(i).Value
            queue.RemoveAt(i)
            Return stb
        End Function

        Friend Function TakeReply() As String
            Dim r As String = reply
            reply = Nothing
            Return r
        End Function

        Friend Sub DeviceClear()
            reply = Nothing
        End Sub

        Private Sub Srq(ByVal code As Char, Optional ByVal delayMs As Integer = 0)
            queue.Add(New KeyValuePair(Of Date, Byte)(Now.AddMilliseconds(delayMs), CByte(AscW(code))))
        End Sub

        Private Sub Answer(ByVal text As String)
            reply = text & vbCrLf
        End Sub

        Private Sub SetError(ByVal type As String, ByVal code As String, ByVal msg As String)
            errType = type : errCode = code : errMsg = msg
        End Sub

        ' An alarm: the error is kept for E/e and the 'L' status byte is raised.
        Private Sub Alarm(ByVal code As String, ByVal msg As String)
            SetError("E", code, msg)
            Srq("L"c)
        End Sub

        ' Chuck moves need a wafer (else alarm) and the probe state (when stopped they are ignored).
        Private Function Ready() As Boolean
            If onChuck = 0 Then
                Alarm("0201", "NO WAFER ON CHUCK")
            ElseIf stopped Then
                SetError("O", "1001", "PROBER STOPPED: PRESS START")
            Else
                Return True
            End If
            Return False
        End Function

        Private ReadOnly Property DieX() As Integer
            Get
                Return RefDieX + CInt(Math.Round((posX - CenterX) / PitchX))
            End Get
        End Property

        Private ReadOnly Property DieY() As Integer
            Get
                Return RefDieY + CInt(Math.Round((posY - CenterY) / PitchY))
            End Get
        End Property

        ' Moves the stage; the status byte is doneCode, or 'C' (touchdown) when the chuck is up.
        Private Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal doneCode As Char)
            If x < 0 Or x > Travel Or y < 0 Or y > Travel Then
                SetError("E", "0310", "MOVE OUT OF STAGE TRAVEL")
                Srq("J"c)
                Return
            End If
            posX = x : posY = y
            Srq(If(zPos >= contactZ, "C"c, doneCode))
        End Sub

        Private Sub MoveToDie(ByVal ix As Integer, ByVal iy As Integer, ByVal doneCode As Char)
            MoveTo(CenterX + (ix - RefDieX) * PitchX, CenterY + (iy - RefDieY) * PitchY, doneCode)
        End Sub

        ' "Y<y>X<x>" (signed numbers) into y and x.
        Private Shared Sub ParseYX(ByVal s As String, ByRef y As Double, ByRef x As Double)
            Dim parts() As String = s.Substring(1).Split("X"c)
            y = Val(parts(0).Replace("+", ""))
            x = Val(parts(1).Replace("+", ""))
        End Sub

        ' At power-on the lot's first wafer is on the chuck and the prober is in the probe state.
        Public Sub New()
            PlaceNextWafer()
        End Sub

        Private Sub LoadNextWafer()
            onChuck = 0
            If nextSlot > Slots Then
                Alarm("0405", "NO WAFER IN CASSETTE")
                Return
            End If
            PlaceNextWafer()
            Srq("F"c, LoadTimeMs)
        End Sub

        ' The next wafer of the cassette on the chuck, aligned, at the start die.
        Private Sub PlaceNextWafer()
            onChuck = nextSlot
            nextSlot += 1
            lotActive = True
            stopped = False
            zPos = 0
            passes = 0 : fails = 0
            posX = CenterX + (StartDieX - RefDieX) * PitchX
            posY = CenterY + (StartDieY - RefDieY) * PitchY
        End Sub

        Private Function Untested() As Integer
            Return Slots - nextSlot + 1
        End Function

        ' Cassette 1 state: 1 ready to test, 2 testing under way, 3 finished.
        Private Function CassetteState() As String
            If lotActive Then Return "2"
            If Untested() = 0 Then Return "3"
            Return "1"
        End Function

        Private Shared Function Digits(ByVal value As Double, ByVal width As Integer) As String
            Return CLng(value).ToString(New String("0"c, width) & ";-" & New String("0"c, width - 1))
        End Function

        ' Device parameters ("ku"): 196 characters in the layout the add-in parses.
        Private Function DeviceParameters() As String
            Dim p As Char() = New String("0"c, 196).ToCharArray()
            Dim put = Sub(start As Integer, text As String) text.CopyTo(0, p, start - 1, text.Length)
            put(1, "SOLBEZA-SIM ")
            put(13, "8")
            put(17, Digits(PitchX, 5))
            put(22, Digits(PitchY, 5))
            put(35, Digits(StartDieX, 5))
            put(40, Digits(StartDieY, 5))
            put(73, Digits(RefDieX, 3))
            put(76, Digits(RefDieY, 3))
            put(190, Digits(setTemp / 10, 3))
            put(193, Digits(RefDieX, 2))
            put(195, Digits(RefDieY, 2))
            Return New String(p)
        End Function

        ' Probe card align result ("ni"): 98 characters; the card centre, contact height and time are
        ' those of the last "z" (set Z probe position).
        Private Function CardAlignResult() As String
            Return "SOLBEZA-SIM     " & Digits(PitchX * 10, 8) & Digits(PitchY * 10, 8) & "000" & "000000" & _
                Digits(cardX * 10, 8) & Digits(cardY * 10, 8) & Digits(contactZ, 5) & "00625" & "00000000" & _
                "0001" & "001" & "0001" & cardTime.ToString("yyMMddHHmmss")
        End Function

        Private Function Yield() As String
            If passes + fails = 0 Then Return "0.0"
            Return (passes * 100.0 / (passes + fails)).ToString("0.0", Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Sub Receive(ByVal data As String)
            Dim terminated As Boolean = data.EndsWith(vbLf)
            Dim cmd As String = data.TrimEnd(ChrW(13), ChrW(10))
            Dim x, y As Double
            reply = Nothing
            Select Case True
                ' queries
                Case cmd = "B" : Answer("BSIM-PROBER GPIB" & ProberAddress.ToString())
                Case cmd = "ms" : Answer("ms" & If(lotActive, "W", " ") & If(errCode <> "", "E", If(lotActive And Not stopped, "R", "I")))
                Case cmd = "O" : Answer("OY" & DieY.ToString("000;-00") & "X" & DieX.ToString("000;-00"))
                Case cmd = "Q" : Answer("QY" & DieY.ToString("000;-00") & "X" & DieX.ToString("000;-00"))
                Case cmd = "q" : Answer("qY" & StartDieY.ToString("000") & "X" & StartDieX.ToString("000"))
                Case cmd = "R" And terminated : Answer("RY" & Digits(posY * 10, 7) & "X" & Digits(posX * 10, 7))
                Case cmd = "R" : Answer("RX" & Digits(posX, 6) & "Y" & Digits(posY, 6))       ' motor position (um)
                Case cmd = "i24" : Answer("i" & Digits(zPos, 5))
                Case cmd = "X" : Answer("X" & If(nextSlot > Slots, 0, nextSlot).ToString("00") & "1")
                Case cmd = "x" : Answer("x" & onChuck.ToString("00") & Untested().ToString("00") & CassetteState() & "0")
                Case cmd = "w" : Answer("w" & If(onChuck <> 0, "2", If(Untested() > 0, "1", "0")) & ".0")
                Case cmd = "b" : Answer("b" & If(onChuck <> 0, "LOT" & lotNumber.ToString("000") & "-W" & onChuck.ToString("00"), ""))
                Case cmd = "E" : Answer("E" & errType & errCode)
                Case cmd = "e" : Answer("e" & errMsg)
                Case cmd = "f" : Answer("f" & setTemp.ToString("0000") & setTemp.ToString("0000"))
                Case cmd = "y" : Answer("y" & Yield())
                Case cmd = "Y" : Answer("Y" & (passes + fails).ToString("0000"))
                Case cmd = "ku" : Answer("ku" & DeviceParameters())
                Case cmd = "ni" : Answer("ni" & CardAlignResult())
                Case cmd = "es"
                    SetError("", "", "")
                    Srq("w"c)
                Case Else
                    ' commands: each starts with the previous command's error cleared
                    SetError("", "", "")
                    Select Case True
                        Case cmd = "st"         ' start: resume probing, or start the lot with a load
                            If onChuck <> 0 Then
                                stopped = False
                                Srq("x"c)
                            ElseIf nextSlot > Slots Then
                                SetError("E", "0405", "NO WAFER IN CASSETTE")
                                Srq("y"c)
                            Else
                                Srq("x"c)
                                LoadNextWafer()
                            End If
                        Case cmd = "L" : LoadNextWafer()     ' unload the current wafer, load the next
                        Case cmd = "U"
                            If onChuck = 0 Then
                                Alarm("0201", "NO WAFER ON CHUCK")
                            Else
                                onChuck = 0 : stopped = True : zPos = 0
                                Srq("G"c)
                            End If
                        Case cmd = "le"
                            If lotActive Then
                                onChuck = 0 : stopped = True : zPos = 0 : lotActive = False
                                lotNumber += 1 : nextSlot = 1
                                Srq("b"c)
                            Else
                                Srq("c"c)
                            End If
                        Case cmd = "K"
                            stopped = True : zPos = 0
                            Srq("Z"c)
                        Case cmd = "Z"
                            If Ready() Then
                                zPos = contactZ
                                Srq("C"c)
                            End If
                        Case cmd = "D"
                            zPos = 0
                            Srq("D"c)
                        Case cmd Like "Z[+-]#*"
                            zPos += CInt(Val(cmd.Substring(1).Replace("+", "")))
                            Srq("\"c)
                        Case cmd = "z"
                            If zPos > 0 Then
                                contactZ = zPos : cardX = posX : cardY = posY : cardTime = Now
                                Srq("t"c)
                            Else
                                Alarm("0502", "Z NOT RAISED")
                            End If
                        Case cmd Like "AY*X*"        ' move by minus the given um
                            If Ready() Then
                                ParseYX(cmd.Substring(1), y, x)
                                MoveTo(posX - x, posY - y, "A"c)
                            End If
                        Case cmd Like "SY*X*"        ' step by the given dies
                            If Ready() Then
                                ParseYX(cmd.Substring(1), y, x)
                                MoveToDie(DieX + CInt(x), DieY + CInt(y), "B"c)
                            End If
                        Case cmd = "J"               ' next die along the row
                            If Ready() Then
                                If DieX >= MaxDie Then Srq("Q"c) Else MoveToDie(DieX + 1, DieY, "B"c)
                            End If
                        Case cmd Like "J*X*"         ' go to die
                            If Ready() Then
                                ParseYX("Y" & cmd.Substring(1), y, x)
                                MoveToDie(CInt(x), CInt(y), "B"c)
                            End If
                        Case cmd = "G"               ' back to the start die
                            If Ready() Then MoveToDie(StartDieX, StartDieY, "F"c)
                        Case cmd Like "h*"
                            If Val(cmd.Substring(1)) >= 0 And Val(cmd.Substring(1)) <= 1500 Then
                                setTemp = CInt(Val(cmd.Substring(1)))
                                Srq("]"c)
                            Else
                                Alarm("0701", "TEMPERATURE OUT OF RANGE")
                            End If
                        Case cmd Like "em*"
                            SetError("O", "0800", cmd.Substring(2))
                            Srq("e"c)
                        Case cmd = "W" Or cmd = "WB"  ' probe tip cleaning (unit or brush)
                            zPos = 0
                            Srq("b"c)
                        Case cmd = "P" : passes += 1
                        Case cmd = "F" : fails += 1
                        Case Else
                            SetError("E", "0999", "UNKNOWN COMMAND " & cmd)
                    End Select
            End Select
        End Sub
    End Class

End Namespace
