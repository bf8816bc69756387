''' <summary>
''' Holds one block of dies on a wafer: a skip map and a test-outcome map sized from the geometry in
''' About, plus the math that turns a die vector into a probe X/Y position. Blocks nest through
''' ParentBlock and BlockPt, and position, name and enabled state are each found by recursing up
''' that chain. ResetDieMap allocates both maps, so it must run after About is set and before the
''' maps are read or written. Die vectors carry the row in X and the column in Y.
''' </summary>
Public Class clsBlock
    Const ErrModId = "clsBlock: "
    'this represents the currently used maps
    Private DieSkipMap(,) As Boolean
    Private TestOutcomes(,) As Short

    Public About As clsBlockInfo
    Public ParentBlock As clsBlock
    Public isParentBlock As Boolean
    Public BlockPt As Point

    ''' <summary>
    ''' Array.Copy treats both arrays as one flat row-major run, so TOMap must already be allocated
    ''' with the same rank and at least as many elements; a different column count shifts values
    ''' between rows.
    ''' </summary>
    Public Sub GetTestMap(ByRef TOMap(,) As Short)
        Array.Copy(TestOutcomes, TOMap, TestOutcomes.Length)
    End Sub

    Public Sub SetTestMap(ByRef frommap(,) As Short)
        Array.Copy(frommap, TestOutcomes, frommap.Length)
    End Sub

    Public Sub DieXYPosition(ByVal DieVector As Point, ByRef pt As PointF)
        Dim ParentPt As PointF
        Dim RowDirection As Integer = 0

        ' The parent's position for the die at BlockPt is found first, recursively up to the top
        ' block, and subtracted below; a top-level block leaves ParentPt at (0,0).
        If ParentBlock IsNot Nothing Then
            ParentBlock.DieXYPosition(BlockPt, ParentPt)
        End If

        ' With a map file, only DieVector.X picks the entry, and the result is its offset from the
        ' reference die with X sign flipped; ParentPt and step directions are not applied.
        If objWaferDesc.LoadMapFromFile Then
            pt.X = About.ColRefOffset - (CSng(objWaferDesc.MapFileList(DieVector.X).XLoc) - objWaferDesc.lnRefDieXLoc)
            pt.Y = About.RowRefOffset + (CSng(objWaferDesc.MapFileList(DieVector.X).YLoc) - objWaferDesc.lnRefDieYLoc)
        Else
            If objProber.BrokenBar Then
                If objTester.BarSetupParams(objProber.CurrentBlock).Radius = 0 Then
                    pt.X = ProbeStepXDirection * (About.ColRefOffset - About.ColPitch * About.ColRef + DieVector.Y * About.ColPitch - ParentPt.X)
                    pt.Y = ProbeStepYDirection * (About.RowRefOffset - About.RowPitch * About.RowRef + DieVector.X * About.RowPitch - ParentPt.Y)
                    objProber.PartRadius = 0
                    objProber.PartAngle = 0
                Else
                    Dim centerlocs() As String
                    Dim endlocs() As String
                    Dim radius, pitch, angularpitch, ArcCenterAngle As Single
                    Dim firstx, firsty, centerx, centery As Single
                    radius = objTester.BarSetupParams(objProber.CurrentBlock).Radius
                    'minor arc angle in radians is arc length/radius: (pitch) * 360/circum.
                    angularpitch = 360 * (About.RowPitch) / CSng(2 * Math.PI * radius) * CSng(Math.PI / 180)

                    ' This value replaces the one above and works out to pitch over radius in
                    ' radians, e.g. pitch 50 and radius 5000 give 0.01.
                    angularpitch = 360 * (objTester.BarSetupParams(objProber.CurrentBlock).Pitch) / CSng(2 * Math.PI * radius) * CSng(Math.PI / 180)

                    ArcCenterAngle = objTester.BarSetupParams(objProber.CurrentBlock).ArcCenterAngle
                    firstx = objTester.BarSetupParams(objProber.CurrentBlock).FirstLocX
                    firsty = objTester.BarSetupParams(objProber.CurrentBlock).FirstLocY
                    centerx = objTester.BarSetupParams(objProber.CurrentBlock).ArcCenterX
                    centery = objTester.BarSetupParams(objProber.CurrentBlock).ArcCenterY
                    'calculate the sign of the unit arc vector, dependent on if firstloc.x=centerloc.x and which side of circle the total block is

                    centerlocs = Split(objTester.BarSetupParams(objProber.CurrentBlock).CenterDieLocation, ";")
                    endlocs = Split(objTester.BarSetupParams(objProber.CurrentBlock).EndDieLocation, ";")
                    ' Split gives one empty entry for an empty or unset location.
                    If centerlocs(0) = "" Or endlocs(0) = "" Then
                        RowDirection = -1
                    Else
                        ' RowDirection sets which way the rows run along the arc. When the centre
                        ' die is within 500 of the first die in X, the arc centre angle decides:
                        ' angles below pi/2 or above 1.5 pi give +1. CSng throws on a non-numeric
                        ' first field.
                        If Math.Abs(CSng(centerlocs(0)) - objTester.BarSetupParams(objProber.CurrentBlock).FirstLocX) <= 500 Then
                            If ArcCenterAngle < (Math.PI / 2) Or ArcCenterAngle > (1.5 * Math.PI) Then
                                RowDirection = 1
                            Else
                                RowDirection = -1
                            End If
                        Else
                            ' When the centre die is more than 500 away, a centre at or left of
                            ' the first die in X gives -1 and one to the right gives +1.
                            If CSng(centerlocs(0)) - objTester.BarSetupParams(objProber.CurrentBlock).FirstLocX <= 0 Then
                                RowDirection = -1
                            Else
                                RowDirection = 1
                            End If
                        End If
                    End If

                    'calculate part angle
                    objProber.PartAngle = CSng(ArcCenterAngle + (RowDirection * -1 * angularpitch * DieVector.X)) * 180 / Math.PI
                    objProber.PartRadius = radius

                    ' x = xo + P(COS(A-Ap)-COS(A))
                    ' y = yo - P(SIN(A-Ap)-SIN(A))

                    pt.X = ProbeStepXDirection * (About.ColRefOffset - About.ColPitch * About.ColRef + radius * CSng(Math.Cos(ArcCenterAngle - (RowDirection * DieVector.X * angularpitch)) - Math.Cos(ArcCenterAngle)) - ParentPt.X)
                    pt.Y = ProbeStepYDirection * (About.RowRefOffset - About.RowPitch * About.RowRef - radius * CSng(Math.Sin(ArcCenterAngle - (RowDirection * DieVector.X * angularpitch)) - Math.Sin(ArcCenterAngle)) - ParentPt.Y)
                End If
            Else
                ' Equals offset plus (index minus reference) times pitch; e.g. ColRefOffset 100,
                ' ColPitch 10, ColRef 2, column 5 in a top-level block give 130, times
                ' ProbeStepXDirection.
                pt.X = ProbeStepXDirection * (About.ColRefOffset - About.ColPitch * About.ColRef + DieVector.Y * About.ColPitch - ParentPt.X)
                pt.Y = ProbeStepYDirection * (About.RowRefOffset - About.RowPitch * About.RowRef + DieVector.X * About.RowPitch - ParentPt.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A top block gives just its Prefix; a nested one gives its parent's name, its BlockPt in
    ''' brackets, then its Prefix, e.g. "A(2-3)B".
    ''' </summary>
    Public Function BlockName() As String
        Dim RtnStr As String = ""
        If ParentBlock IsNot Nothing Then
            RtnStr = ParentBlock.BlockName & "(" & BlockPt.X & "-" & BlockPt.Y & ")"
        End If
        BlockName = RtnStr & About.Prefix

    End Function

    Public Sub ResetDieMap()
        If About IsNot Nothing Then
            ' Fresh arrays are all False and 0, so after a reset every die is on with outcome 0;
            ' with About Nothing the old arrays stay.
            ReDim DieSkipMap(About.Rows - 1, About.Columns - 1)
            ReDim TestOutcomes(About.Rows - 1, About.Columns - 1)
        End If
    End Sub


    ''' <summary>
    ''' Stored inverted, with True in DieSkipMap meaning skipped; reads outside the map give False,
    ''' so such dies count as off, while writes are unchecked and throw.
    ''' </summary>
    Default Public Property DieON(ByVal DieVector As Point) As Boolean
        Get
            If ArrayIndexValid2D(DieSkipMap, DieVector.X, DieVector.Y) Then
                Return Not DieSkipMap(DieVector.X, DieVector.Y)
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            DieSkipMap(DieVector.X, DieVector.Y) = Not Value
        End Set
    End Property


    Public Property TestOutcome(ByVal DieVector As Point) As Short
        Get
            If ArrayIndexValid2D(TestOutcomes, DieVector.X, DieVector.Y) Then
                TestOutcome = TestOutcomes(DieVector.X, DieVector.Y)
            Else
                TestOutcome = 0
            End If
        End Get
        Set(ByVal Value As Short)
            TestOutcomes(DieVector.X, DieVector.Y) = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when every ancestor is enabled and each block's die at its BlockPt is on in its
    ''' parent; a top-level block is always enabled.
    ''' </summary>
    Public Function Enabled() As Boolean
        If ParentBlock IsNot Nothing Then
            Enabled = ParentBlock.Enabled And ParentBlock.DieON(BlockPt)
        Else
            Enabled = True
        End If
    End Function
End Class
Public Class clsBlockInfo
    Const ErrModId = "clsBlockInfo: "
    Public StrName As String = Now.ToString
    Public StrComment As String = ""
    Public Prefix As String = ""
    Public StrColor As Integer = 0
    Public Columns As Short = 1
    Public Rows As Short = 1
    Public ColPitch As Single = 0
    Public RowPitch As Single = 0
    Public Radius As Single = 0
    Public FirstLoc As String = ""
    Public SecondLoc As String = ""
    Public ThirdLoc As String = ""
    Public ColRef As Short
    Public RowRef As Short
    ' Result Translation Variables
    Public ColRefOffset As Single
    Public RowRefOffset As Single
    Public ParentStructure As String = ""
    Public Children As Short = 0
End Class
