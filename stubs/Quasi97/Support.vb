' Stand-in for the host tester program's library (Quasi97): enums, stopwatch, 2-D tables,
' front-end board, test collections and result objects.

Namespace Quasi97

    Public Enum enumDevice
        Biaspoint = 0
        MEDIUM_POWER = 1
    End Enum

    Public Enum enumTesterConfig
        Barx2_G3 = 8
    End Enum

    Public Enum enumSecurityLevel
        Engineer = 0
        [Operator] = 1
    End Enum

    Public Class CStopWatchMM
        Private mWatch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()

        Public Sub Reset()
            mWatch.Restart()
        End Sub

        ' Milliseconds since creation or the last Reset.
        Public ReadOnly Property ElapsedTimems() As Double
            Get
                Return mWatch.Elapsed.TotalMilliseconds
            End Get
        End Property

        Public Sub Wait(ByVal ms As Single)
            If ms > 0 Then Threading.Thread.Sleep(CInt(ms))
        End Sub
    End Class

    ' A 2-D table of values (row, column), 0-based.
    Public Class clsXarrayShell
        Private mData(,) As Object

        Public Sub New(ByVal rows As Integer, ByVal cols As Integer)
            ReDim mData(rows - 1, cols - 1)
        End Sub

        Default Public Property Value(ByVal i As Integer, ByVal j As Integer) As Object
            Get
                Return mData(i, j)
            End Get
            Set(ByVal v As Object)
                mData(i, j) = v
            End Set
        End Property

        Public Function Upperbound(ByVal dimension As Integer) As Integer
            Return UBound(mData, dimension)
        End Function

        ' Changes the row count in place (callers may hold this object); keep=False clears all cells.
        Friend Sub SetRows(ByVal rows As Integer, ByVal keep As Boolean)
            Dim old(,) As Object = mData
            ReDim mData(rows - 1, UBound(old, 2))
            If keep Then
                For i As Integer = 0 To Math.Min(UBound(old, 1), rows - 1)
                    For j As Integer = 0 To UBound(old, 2)
                        mData(i, j) = old(i, j)
                    Next
                Next
            End If
        End Sub
    End Class

    ' The 2x bar G3 front-end board.
    Public Class cls2xBarG3
        Public SkipProbeCardRead As Boolean
        Public SliderType As Short
        Public MuxAddr As Short
        Public HeadGroundFast As Boolean
        ' Pin-to-pin resistance (ohm) the board measures on channel 0 and 1.
        Public PinPinRes() As Single = {50.0F, 50.0F}
        Private mChannelEnabled() As Boolean = {True, True}

        Public Property ChannelEnabled(ByVal ch As Integer) As Boolean
            Get
                Return mChannelEnabled(ch)
            End Get
            Set(ByVal value As Boolean)
                mChannelEnabled(ch) = value
            End Set
        End Property

        Public Sub FastReadHeadGround(ByVal isOn As Boolean)
            HeadGroundFast = isOn
        End Sub

        Public Function ReadPinPinRes(ByVal ch As Integer, ByVal samples As Integer, ByVal bias As Single, ByVal range As Integer, ByVal mode As Integer) As Single
            Return PinPinRes(ch)
        End Function
    End Class

    ' 1-based collection of tests keyed by ID; adding an ID that is there throws.
    Public Class clsColTests
        Private mCol As New Collection

        Public Sub AddKeyed(ByVal item As Object, ByVal key As String)
            mCol.Add(item, key)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mCol.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return mCol(index)
            End Get
        End Property

        Public Sub Remove(ByVal index As Integer)
            mCol.Remove(index)
        End Sub
    End Class

    ' One result added by a static test: the head it was measured on, result name, cycle, value.
    Public Class clsResultEntry
        Public Head As Short
        Public Name As String
        Public Cycle As Short
        Public Value As Object
    End Class

    ' Results of the static tests. Only registered result names can be added.
    Public Class clsStaticResults
        Private mOwner As clsStaticTests
        Public ReadOnly Entries As New List(Of clsResultEntry)

        Friend Sub New(ByVal owner As clsStaticTests)
            mOwner = owner
        End Sub

        Public Sub AddResult(ByVal name As String, ByVal value As Object, ByVal cycle As Short)
            If Not mOwner.ResultNames.Contains(name) Then Throw New ArgumentException("Result not registered: " & name)
            Entries.Add(New clsResultEntry With {.Head = mOwner.App.QuasiParameters.CurrentHead, .Name = name, .Cycle = cycle, .Value = value})
        End Sub

        ' The last value added for this head, name and cycle, or Nothing.
        Public Function GetResult(ByVal head As Short, ByVal name As String, Optional ByVal cycle As Short = 1) As Object
            For i As Integer = Entries.Count - 1 To 0 Step -1
                If Entries(i).Head = head And Entries(i).Name = name And Entries(i).Cycle = cycle Then Return Entries(i).Value
            Next
            Return Nothing
        End Function
    End Class

    ' The host's static (non-preamp) test: the registered tests run on it for each head.
    Public Class clsStaticTests
        Friend App As Application
        Public ReadOnly ColnonPreampTests As New clsColTests
        Public ReadOnly ResultNames As New List(Of String)
        Public cycles As Short = 1
        ' 1-based; item 1 holds the results.
        Public ReadOnly colResults As New Collection

        Friend Sub New(ByVal owner As Application)
            App = owner
            colResults.Add(New clsStaticResults(Me))
        End Sub

        Public Sub RegisterResult(ByVal name As String)
            If Not ResultNames.Contains(name) Then ResultNames.Add(name)
        End Sub

        Public ReadOnly Property Results() As clsStaticResults
            Get
                Return colResults(1)
            End Get
        End Property
    End Class

    ' Grade lists of a test result: purpose numbers of the pass and fail grades.
    Public Class ResultNet
        Public ReadOnly PASSLIST As New List(Of Integer)
        Public ReadOnly FAILLIST As New List(Of Integer)
    End Class

    Public Class clsTestObjNet
        Public ReadOnly colResults As New List(Of ResultNet) From {New ResultNet}
    End Class

    ' The host's test sequencer.
    Public Class clsLegacyInterface
        Public Cycles As Integer = 1
        Public ReadOnly TestObjNet As New clsTestObjNet
    End Class

End Namespace
