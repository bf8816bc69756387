' Stand-in for NI-488.2's .NET GPIB library (NationalInstruments.NI4882.dll), which cannot be had.
' Only the types and members the add-in uses. The bus holds one device: the simulated wafer prober
' of SimulatedProber.vb at the address Bus.ProberAddress; any other address has no listener.
Namespace NationalInstruments.NI4882

    Public Enum TimeoutValue
        T10ms = 7
        T300ms = 10
        T3s = 12
        T10s = 13
    End Enum

    <Flags()> Public Enum GpibStatusFlags
        DeviceServiceRequest = &H800
        Timeout = &H4000
        [Error] = &H8000
    End Enum

    ' The values are the NI-488.2 error codes (iberr), so modGPIB's name table lines up with them.
    Public Enum GpibError
        SystemError = 0
        NoListeners = 2
        IOOperationAborted = 6
    End Enum

    Public Enum EndOfStringComparison
        SevenBit = 0
        EightBit = 1
    End Enum

    ' A serial poll answers the device's status byte; bit 6 is set while it requests service.
    <Flags()> Public Enum SerialPollFlags As Byte
        RequestingService = &H40
    End Enum

    Public Class GpibException
        Inherits Exception
        Private ReadOnly mErrorCode As GpibError

        Public Sub New(ByVal errorCode As GpibError, ByVal message As String)
            MyBase.New(message)
            mErrorCode = errorCode
        End Sub

        Public ReadOnly Property ErrorCode() As GpibError
            Get
                Return mErrorCode
            End Get
        End Property
    End Class

    Public Class NotifyData
        Private ReadOnly mError As GpibError

        Public Sub New(ByVal err As GpibError)
            mError = err
        End Sub

        Public ReadOnly Property [Error]() As GpibError
            Get
                Return mError
            End Get
        End Property
    End Class

    Public Delegate Sub NotifyCallback(ByVal sender As Object, ByVal notifyData As NotifyData)

    Public Class Address
        Private ReadOnly mPrimary As Byte

        Public Sub New(ByVal primaryAddress As Byte)
            mPrimary = primaryAddress
        End Sub

        Public ReadOnly Property PrimaryAddress() As Byte
            Get
                Return mPrimary
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mPrimary.ToString()
        End Function
    End Class

    Public Class AddressCollection
        Inherits System.Collections.ObjectModel.Collection(Of Address)
    End Class

    Public Class Board
        Private mStatus As GpibStatusFlags

        ''' <summary>
        ''' The board number is ignored and no interface is opened, unlike NI-488.2, which binds to
        ''' that board.
        ''' </summary>
        Public Sub New(ByVal boardNumber As Integer)
        End Sub

        Public ReadOnly Property LastStatus() As GpibStatusFlags
            Get
                Return mStatus
            End Get
        End Property

        ''' <summary>
        ''' Reports only the simulated prober's address without polling the bus, unlike the
        ''' library's search over every primary address.
        ''' </summary>
        Public Function FindListeners() As AddressCollection
            Dim found As New AddressCollection
            found.Add(New Address(ProberAddress))
            Return found
        End Function

        Public Function FindListener(ByVal address As Address) As Boolean
            Return ListenerAt(address.PrimaryAddress) IsNot Nothing
        End Function

        Public Function SerialPoll(ByVal address As Address) As SerialPollFlags
            Dim p As Prober = RequireListener(address.PrimaryAddress, mStatus)
            mStatus = 0
            Return CType(p.TakeStatus(), SerialPollFlags)
        End Function
    End Class

    Public Class Device
        Implements IDisposable

        Private ReadOnly mPrimary As Byte
        Private mStatus As GpibStatusFlags
        Private mNotify As NotifyCallback

        Public Property IOTimeout As TimeoutValue
        ''' <summary>
        ''' Stored but never consulted: a read here returns the whole queued reply, not text cut at
        ''' an end-of-string character.
        ''' </summary>
        Public Property EndOfStringCharacter As Integer
        Public Property EndOfStringComparison As EndOfStringComparison
        Public Property TerminateReadOnEndOfString As Boolean

        Public Sub New(ByVal boardNumber As Integer, ByVal primaryAddress As Byte, ByVal secondaryAddress As Byte, ByVal timeout As TimeoutValue)
            mPrimary = primaryAddress
            IOTimeout = timeout
        End Sub

        Public ReadOnly Property LastStatus() As GpibStatusFlags
            Get
                Return mStatus
            End Get
        End Property

        Public Function GetCurrentStatus() As GpibStatusFlags
            Return mStatus
        End Function

        Private Function Listener() As Prober
            Return RequireListener(mPrimary, mStatus)
        End Function

        Public Sub Write(ByVal data As String)
            Dim p As Prober = Listener()
            p.Receive(data)
            mStatus = 0
            If mNotify IsNot Nothing AndAlso p.HasStatus() Then mNotify(Me, New NotifyData(GpibError.SystemError))
        End Sub

        ' A reply the device has not got (nothing asked, or a command with no answer) times out.
        Public Function ReadString() As String
            ' There is no wait for IOTimeout: an absent reply fails at once, whereas the library
            ' blocks up to that timeout.
            Dim reply As String = Listener().TakeReply()
            If reply Is Nothing Then
                mStatus = GpibStatusFlags.Error Or GpibStatusFlags.Timeout
                Throw New GpibException(GpibError.IOOperationAborted, "GPIB read timed out: the device has nothing to send")
            End If
            mStatus = 0
            Return reply
        End Function

        ' Returns at once: service request when the device has a status byte queued, else timeout.
        Public Function Wait(ByVal mask As GpibStatusFlags) As GpibStatusFlags
            ' The mask is ignored.
            Dim p As Prober = ListenerAt(mPrimary)
            If p IsNot Nothing AndAlso p.HasStatus() Then
                mStatus = GpibStatusFlags.DeviceServiceRequest
            Else
                mStatus = GpibStatusFlags.Timeout
            End If
            Return mStatus
        End Function

        ' Takes the next queued status byte; 0 when none is left.
        Public Function SerialPoll() As SerialPollFlags
            Dim stb As Byte = Listener().TakeStatus()
            mStatus = 0
            Return CType(stb, SerialPollFlags)
        End Function

        Public Sub Clear()
            Listener().DeviceClear()
            mStatus = 0
        End Sub

        ''' <summary>
        ''' The mask and userData are ignored, and the callback fires only synchronously inside
        ''' Write, with SystemError as its error.
        ''' </summary>
        Public Sub Notify(ByVal mask As GpibStatusFlags, ByVal callback As NotifyCallback, ByVal userData As Object)
            mNotify = callback
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mNotify = Nothing
        End Sub
    End Class

End Namespace
