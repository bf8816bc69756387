Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' The wafer description: the structures (clsBlockInfo), the blocks built from them, the wafer
''' settings, the maps and the die map file list. It is kept in a setup file, an SQLite database
''' with the tables Wafer (one row of settings), Structures, Maps, MapFile and Dies (one row per
''' die of each block and map: DieSkip, TestOutcome).
''' </summary>
Public Class clsWaferDesc
    Const ErrModId = "clsWaferDesc: "

    Public Class MapFList
        Public Id As String = ""
        Public XLoc As String = ""
        Public YLoc As String = ""
    End Class

    Public Class clsWaferMapItem
        Public MapName As String = ""
        Public MapNumber As Short
    End Class

    Public Enum ProdOrder
        RowThenCol = 0
        ColThenRow = 1
    End Enum

    Private Db As SqliteConnection
    Private mSetupName As String = ""
    Private mLoadMap As Boolean
    Private WSList As New List(Of clsBlockInfo)

    ''' <summary>
    ''' Built by BuildWaferMap: one block per root structure, followed by one child block per die
    ''' of each parent block. A block's About is its structure object itself.
    ''' </summary>
    Public Blocks() As clsBlock = {}
    Public MapFileList As New List(Of MapFList)
    Public MapCrossRefXAR As New List(Of clsWaferMapItem)
    Public ProductionOrder As ProdOrder = ProdOrder.RowThenCol
    Public OperatorDescription As String = ""
    Public WaferSNModule As String = ""
    Public WaferDiameter As Single = 150
    Public RefDieXOffs, RefDieYOffs As Single
    Public lnRefDieXLoc, lnRefDieYLoc, lnRefDieXOffs, lnRefDieYOffs, lnRefDieAngle As Single
    Public lnRefDieName As String = ""

    Public ReadOnly Property SetupName() As String
        Get
            Return mSetupName
        End Get
    End Property

    ''' <summary>
    ''' In map-file mode the wafer is block 0 alone, so turning the mode on gives an empty
    ''' description one block to hold the file's dies.
    ''' </summary>
    Public Property LoadMapFromFile() As Boolean
        Get
            Return mLoadMap
        End Get
        Set(ByVal Value As Boolean)
            mLoadMap = Value
            If Value And Blocks.Length = 0 Then
                AddWFStructure()
                BuildWaferMap()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The reference die is the RowRef/ColRef die of block 0.
    ''' </summary>
    Public ReadOnly Property BlockRef() As Short
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property XRef() As Short
        Get
            Return Blocks(BlockRef).About.RowRef
        End Get
    End Property
    Public ReadOnly Property YRef() As Short
        Get
            Return Blocks(BlockRef).About.ColRef
        End Get
    End Property

#Region "Structures"
    Public ReadOnly Property NumberOfStructures() As Short
        Get
            Return CShort(WSList.Count)
        End Get
    End Property

    Public Function AddWFStructure() As clsBlockInfo
        AddWFStructure = New clsBlockInfo
        WSList.Add(AddWFStructure)
    End Function

    ''' <summary>
    ''' With a name the structure is looked up by name, otherwise by index. Nothing when not found.
    ''' </summary>
    Public Function GetWaferStructure(ByVal index As Integer, ByVal name As String) As clsBlockInfo
        If name <> "" Then Return WSList.Find(Function(ws) ws.StrName = name)
        If index >= 0 And index < WSList.Count Then Return WSList(index)
        Return Nothing
    End Function

    ''' <summary>
    ''' By name the structure and its descendants are removed. By index (the Build Map loops, which
    ''' keep only block 0's structure) the entry is blanked, so later indexes stay put, and
    ''' UpdateWGridsHS drops the blanks; block 0's structure is kept.
    ''' </summary>
    Public Sub RemoveWFStructure(ByVal index As Short, ByVal name As String)
        Dim ws As clsBlockInfo = GetWaferStructure(index, name)
        If ws Is Nothing Then Exit Sub
        If name = "" Then
            If Blocks.Length = 0 OrElse ws IsNot Blocks(0).About Then WSList(index) = Nothing
            Exit Sub
        End If
        WSList.Remove(ws)
        For Each child In WSList.FindAll(Function(c) c.ParentStructure = ws.StrName)
            RemoveWFStructure(0, child.StrName)
        Next
    End Sub

    ''' <summary>
    ''' Drops the entries RemoveWFStructure blanked and counts each structure's children.
    ''' </summary>
    Public Sub UpdateWGridsHS()
        WSList.RemoveAll(Function(ws) ws Is Nothing)
        For Each ws In WSList
            ws.Children = CShort(WSList.FindAll(Function(c) c.ParentStructure = ws.StrName).Count)
        Next
    End Sub

    Public Sub BuildWaferMap()
        Dim lst As New List(Of clsBlock)
        UpdateWGridsHS()
        For Each ws In WSList.FindAll(Function(c) c.ParentStructure = "")
            AddBlock(lst, ws, Nothing, New Point(0, 0))
        Next
        Blocks = lst.ToArray
    End Sub

    Private Sub AddBlock(ByVal lst As List(Of clsBlock), ByVal ws As clsBlockInfo, ByVal parent As clsBlock, ByVal pt As Point)
        Dim blk As New clsBlock With {.About = ws, .ParentBlock = parent, .BlockPt = pt, .isParentBlock = ws.Children > 0}
        blk.ResetDieMap()
        lst.Add(blk)
        For Each child In WSList.FindAll(Function(c) c.ParentStructure = ws.StrName)
            For r = 0 To ws.Rows - 1
                For c = 0 To ws.Columns - 1
                    AddBlock(lst, child, blk, New Point(r, c))
                Next
            Next
        Next
    End Sub
#End Region

#Region "Names"
    ''' <summary>
    ''' User rows, columns and block positions count from 1: real "A(0-2)B" is user "A(1-3)B".
    ''' </summary>
    Public Function GetUsrBlockFromReal(ByVal RealName As String) As String
        Return Regex.Replace(RealName, "\((\d+)-(\d+)\)", Function(m) "(" & (CInt(m.Groups(1).Value) + 1) & "-" & (CInt(m.Groups(2).Value) + 1) & ")")
    End Function

    Public Sub GetUserFromRealSTR(ByRef UserRow As String, ByRef UserCol As String, ByVal Die As Point, ByVal BlockName As String)
        UserRow = CStr(Die.X + 1)
        UserCol = CStr(Die.Y + 1)
    End Sub

    Public Sub GetRealFromUserSTR(ByVal UserRow As String, ByVal UserCol As String, ByRef RealRow As Short, ByRef RealCol As Short, ByVal BlockName As String)
        RealRow = CShort(Val(UserRow) - 1)
        RealCol = CShort(Val(UserCol) - 1)
    End Sub

    ''' <summary>
    ''' The die's file Id in map-file mode, otherwise user block, row and column, as "A(1-3)B-2-5".
    ''' </summary>
    Public Function GetHeadSN(ByVal Die As Point, ByVal Block As Short) As String
        If mLoadMap Then Return MapFileList(Die.X).Id
        Return GetUsrBlockFromReal(Blocks(Block).BlockName) & "-" & (Die.X + 1) & "-" & (Die.Y + 1)
    End Function
#End Region

#Region "Production"
    ''' <summary>
    ''' From block Block on, finds the first enabled die with outcome 0 or less (untested) of an
    ''' enabled leaf block, in production order. Block, X (row) and Y (column) are set only when
    ''' one is found.
    ''' </summary>
    Public Function FindNextEnabledSlider(ByRef Block As Short, ByRef X As Short, ByRef Y As Short) As Boolean
        For b = Block To Blocks.Length - 1
            With Blocks(b)
                If .About.Children = 0 And .Enabled Then
                    Dim n As Integer = .About.Rows * .About.Columns
                    For i = 0 To n - 1
                        Dim p As Point
                        If ProductionOrder = ProdOrder.RowThenCol Then
                            p = New Point(i \ .About.Columns, i Mod .About.Columns)
                        Else
                            p = New Point(i Mod .About.Rows, i \ .About.Rows)
                        End If
                        If .DieON(p) And .TestOutcome(p) <= 0 Then
                            Block = CShort(b)
                            X = CShort(p.X)
                            Y = CShort(p.Y)
                            Return True
                        End If
                    Next
                End If
            End With
        Next
        Return False
    End Function

    Public Function MaxNumberofHeadsperRow() As Short
        MaxNumberofHeadsperRow = 0
        For Each blk In Blocks
            MaxNumberofHeadsperRow = Math.Max(MaxNumberofHeadsperRow, blk.About.Columns)
        Next
    End Function

    Public Function MaxNumberofHeadsperCol() As Short
        MaxNumberofHeadsperCol = 0
        For Each blk In Blocks
            MaxNumberofHeadsperCol = Math.Max(MaxNumberofHeadsperCol, blk.About.Rows)
        Next
    End Function

    ''' <summary>
    ''' Sets every enabled die of the wafer back to untested.
    ''' </summary>
    Public Sub ResetTestoutcomes()
        For Each blk In Blocks
            For r = 0 To blk.About.Rows - 1
                For c = 0 To blk.About.Columns - 1
                    If blk.DieON(New Point(r, c)) Then blk.TestOutcome(New Point(r, c)) = 0
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies the block's enable flags (or, with Outcomes, its test outcomes) to every other block
    ''' of the same structure.
    ''' </summary>
    Public Sub ApplySelToAllBlocks(ByVal BlockIndex As Short, ByVal Outcomes As Boolean)
        Dim src As clsBlock = Blocks(BlockIndex)
        Dim outcomeMap(src.About.Rows - 1, src.About.Columns - 1) As Short
        src.GetTestMap(outcomeMap)
        For Each blk In Blocks
            If blk IsNot src And blk.About Is src.About Then
                If Outcomes Then
                    blk.SetTestMap(outcomeMap)
                Else
                    For r = 0 To src.About.Rows - 1
                        For c = 0 To src.About.Columns - 1
                            blk.DieON(New Point(r, c)) = src.DieON(New Point(r, c))
                        Next
                    Next
                End If
            End If
        Next
    End Sub
#End Region

#Region "Storage"
    ''' <summary>
    ''' A file that is not a setup throws, and the open setup (name and connection) stays.
    ''' </summary>
    Public Sub SetDBase(ByVal FileName As String)
        Dim NewDb As New SqliteConnection("Data Source=" & FileName.Replace("\"c, IO.Path.DirectorySeparatorChar) & ";FailIfMissing=True")
        Try
            NewDb.Open()
            Using cmd As New SqliteCommand("SELECT COUNT(*) FROM Wafer", NewDb)
                cmd.ExecuteScalar()
            End Using
        Catch
            NewDb.Dispose()
            Throw
        End Try
        Db?.Close()
        mSetupName = FileName
        Db = NewDb
    End Sub

    Public Sub CloseDbase()
        Db?.Close()
        Db = Nothing
    End Sub

    ''' <summary>
    ''' Runs sql with args bound in order to its ? parameters.
    ''' </summary>
    Private Function Exec(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Exec = New DataTable
        Using cmd As New SqliteCommand(sql, Db)
            For Each a In args
                cmd.Parameters.Add(New SqliteParameter With {.Value = a})
            Next
            Using rd = cmd.ExecuteReader()
                For i = 0 To rd.FieldCount - 1
                    Exec.Columns.Add(rd.GetName(i), GetType(Object))
                Next
                While rd.Read()
                    Dim vals(rd.FieldCount - 1) As Object
                    rd.GetValues(vals)
                    Exec.Rows.Add(vals)
                End While
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Block -1 stores everything; otherwise only that block's dies. Dies are kept under the
    ''' current map number (objTester.WaferMapNumber).
    ''' </summary>
    Public Sub StoreParameters(ByVal Block As Short)
        ' An error part way rolls the whole store back.
        Using t = Db.BeginTransaction()
            If Block = -1 Then
                Exec("DELETE FROM Wafer")
                Exec("INSERT INTO Wafer VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)", OperatorDescription, WaferSNModule, WaferDiameter, CInt(ProductionOrder),
                     RefDieXOffs, RefDieYOffs, mLoadMap, lnRefDieXLoc, lnRefDieYLoc, lnRefDieXOffs, lnRefDieYOffs, lnRefDieAngle, lnRefDieName)
                ' The Structures columns are named as clsBlockInfo's fields.
                Dim flds = GetType(clsBlockInfo).GetFields()
                Dim sql As String = "INSERT INTO Structures (""" & String.Join(""",""", Array.ConvertAll(flds, Function(f) f.Name)) &
                    """) VALUES (" & String.Join(",", Array.ConvertAll(flds, Function(f) "?")) & ")"
                Exec("DELETE FROM Structures")
                For Each ws In WSList
                    Exec(sql, Array.ConvertAll(flds, Function(f) f.GetValue(ws)))
                Next
                Exec("DELETE FROM Maps")
                For Each m In MapCrossRefXAR
                    Exec("INSERT INTO Maps VALUES (?,?)", m.MapNumber, m.MapName)
                Next
                Exec("DELETE FROM MapFile")
                For Each d In MapFileList
                    Exec("INSERT INTO MapFile VALUES (?,?,?)", d.Id, d.XLoc, d.YLoc)
                Next
                Exec("DELETE FROM Dies WHERE MapNumber=? AND Block>=?", objTester.WaferMapNumber, Blocks.Length)
                For b = 0 To Blocks.Length - 1
                    StoreDies(b)
                Next
            Else
                StoreDies(Block)
            End If
            t.Commit()
        End Using
    End Sub

    Private Sub StoreDies(ByVal b As Integer)
        Exec("DELETE FROM Dies WHERE MapNumber=? AND Block=?", objTester.WaferMapNumber, b)
        With Blocks(b)
            For r = 0 To .About.Rows - 1
                For c = 0 To .About.Columns - 1
                    Exec("INSERT INTO Dies VALUES (?,?,?,?,?,?)", objTester.WaferMapNumber, b, r, c, Not .DieON(New Point(r, c)), .TestOutcome(New Point(r, c)))
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Block -1 reads everything and rebuilds the blocks from the structures; otherwise only that
    ''' block's dies are read again. Dies with no stored row stay enabled and untested.
    ''' </summary>
    Public Sub RestoreParameters(ByVal Block As Short)
        If Block = -1 Then
            With Exec("SELECT * FROM Wafer").Rows(0)
                OperatorDescription = .Item("OperatorDescription")
                WaferSNModule = .Item("WaferSNModule")
                WaferDiameter = .Item("WaferDiameter")
                ProductionOrder = .Item("ProductionOrder")
                RefDieXOffs = .Item("RefDieXOffs")
                RefDieYOffs = .Item("RefDieYOffs")
                mLoadMap = .Item("LoadMapFromFile")
                lnRefDieXLoc = .Item("lnRefDieXLoc")
                lnRefDieYLoc = .Item("lnRefDieYLoc")
                lnRefDieXOffs = .Item("lnRefDieXOffs")
                lnRefDieYOffs = .Item("lnRefDieYOffs")
                lnRefDieAngle = .Item("lnRefDieAngle")
                lnRefDieName = .Item("lnRefDieName")
            End With
            WSList.Clear()
            For Each row As DataRow In Exec("SELECT * FROM Structures ORDER BY rowid").Rows
                Dim ws As New clsBlockInfo
                For Each f In GetType(clsBlockInfo).GetFields()
                    f.SetValue(ws, Convert.ChangeType(row(f.Name), f.FieldType))
                Next
                WSList.Add(ws)
            Next
            MapCrossRefXAR.Clear()
            For Each row As DataRow In Exec("SELECT * FROM Maps ORDER BY MapNumber").Rows
                MapCrossRefXAR.Add(New clsWaferMapItem With {.MapNumber = row("MapNumber"), .MapName = row("MapName")})
            Next
            MapFileList = New List(Of MapFList)
            For Each row As DataRow In Exec("SELECT * FROM MapFile ORDER BY rowid").Rows
                MapFileList.Add(New MapFList With {.Id = row("Id"), .XLoc = row("XLoc"), .YLoc = row("YLoc")})
            Next
            BuildWaferMap()
            For b = 0 To Blocks.Length - 1
                RestoreDies(b)
            Next
        Else
            RestoreDies(Block)
        End If
    End Sub

    Private Sub RestoreDies(ByVal b As Integer)
        With Blocks(b)
            .ResetDieMap()
            For Each row As DataRow In Exec("SELECT * FROM Dies WHERE MapNumber=? AND Block=? AND DieRow<? AND DieCol<?",
                                            objTester.WaferMapNumber, b, .About.Rows, .About.Columns).Rows
                Dim p As New Point(row("DieRow"), row("DieCol"))
                .DieON(p) = row("DieSkip") = 0
                .TestOutcome(p) = row("TestOutcome")
            Next
        End With
    End Sub

    ''' <summary>
    ''' Runs the user's "SET list WHERE condition" text on the die rows of the block in the current
    ''' map, e.g. "DieSkip=1, TestOutcome=0 WHERE DieCol=4". DieRow and DieCol count from 0.
    ''' </summary>
    Public Sub SQLUpdate(ByVal SQLText As String, ByVal Block As Short)
        Dim w As Integer = SQLText.IndexOf("WHERE", StringComparison.OrdinalIgnoreCase)
        Dim cond As String = ""
        If w >= 0 Then
            cond = " AND (" & SQLText.Substring(w + 5) & ")"
            SQLText = SQLText.Substring(0, w)
        End If
        Exec("UPDATE Dies SET " & SQLText & " WHERE MapNumber=? AND Block=?" & cond, objTester.WaferMapNumber, Block)
    End Sub

    ''' <summary>
    ''' Drops the map from the list and its dies from the setup file.
    ''' </summary>
    Public Sub DeleteWholeMap(ByVal MapName As String)
        Dim m As clsWaferMapItem = MapCrossRefXAR.Find(Function(x) x.MapName = MapName)
        If m Is Nothing Then Exit Sub
        MapCrossRefXAR.Remove(m)
        Exec("DELETE FROM Dies WHERE MapNumber=?", m.MapNumber)
        Exec("DELETE FROM Maps WHERE MapNumber=?", m.MapNumber)
    End Sub
#End Region
End Class
