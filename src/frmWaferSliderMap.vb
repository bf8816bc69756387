' Lets the user view and edit the die map of one wafer block at a time, in a grid bound to the
' DataTable DieMapXAR. A tree of wafer structures decides which blocks appear in cmbBlockList, and
' CrossRefAr turns a list position into a block index. Selecting a block stores the block shown
' before it (PrevIndex), reloads the table from the new block, and sets the grid's headers and
' visible columns. cmbTestOutcome switches between editing which dies are on (Boolean cells, index
' 0) and editing test outcome codes (text cells, code = index - 1). Grid edits, clears, selects
' and pastes go back to the block through CopyToBlock and are read again through CopyToDieMapXAR,
' which walk the table in the same pitch-dependent order so each cell maps to one die.
Option Explicit On
Imports Quasi97
Friend Class frmWaferSliderMap
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix passed to ExceptionHandler with each handler's name.
    ''' </summary>
    Const ErrModId As String = "frmWaferSliderMap: "
    ''' <summary>
    ''' Column 0 ("R") holds the user row label. Columns 1.. are named C0, C1 ... and hold one value
    ''' per die, so table column i matches grid column i. The value columns are Boolean in on/off
    ''' mode and String in outcome mode.
    ''' </summary>
    Dim DieMapXAR As New DataTable
    ''' <summary>
    ''' CpyMapIndex is the block index remembered by Copy Map. PrevIndex is the block now shown; it
    ''' starts at 0 and is the block stored when the selection moves away.
    ''' </summary>
    Dim CpyMapIndex, PrevIndex As Short
    ''' <summary>
    ''' Maps a cmbBlockList position to an index into objWaferDesc.Blocks. SubFilterBlocks sizes it
    ''' to the block count.
    ''' </summary>
    Dim CrossRefAr() As Short
    ''' <summary>
    ''' Stays False until Load has built the grid, so selection events raised during setup do
    ''' nothing.
    ''' </summary>
    Dim formLoaded As Boolean = False
    ''' <summary>
    ''' Built over grdDieMap in Load.
    ''' </summary>
    Dim EnhGrid As clsGridCopyPaste

    ''' <summary>
    ''' Rebuilds cmbBlockList with only the blocks whose structure node is checked in tvWFBlocks,
    ''' and keeps the previous block selected if it is still listed. Example: block 5 was selected
    ''' and the new list holds blocks 2, 5 and 7, so CrossRefAr starts {2,5,7} and PreSelect is 1.
    ''' </summary>
    Private Sub SubFilterBlocks()
        Dim Blockindex As Short
        Dim RealName As String
        Dim prevblockXref, PreSelect As Short
        With objWaferDesc
            If cmbBlockList.SelectedIndex >= 0 Then
                ' Read before the ReDim below, which clears every entry to 0.
                prevblockXref = CrossRefAr(cmbBlockList.SelectedIndex)
            End If
            ReDim CrossRefAr(objWaferDesc.Blocks.Length - 1)
            PreSelect = 0
            cmbBlockList.Items.Clear()
            For Blockindex = 0 To objWaferDesc.Blocks.Length - 1
                RealName = .Blocks(Blockindex).About.StrName
                ' The node key is the structure name (see RefreshTVNodes), so the lookup goes by
                ' the block's structure name.
                Dim Node As TreeNode = LookupNodeRec(tvWFBlocks.Nodes, RealName)
                If Node IsNot Nothing AndAlso Node.Checked Then
                    cmbBlockList.Items.Add(objWaferDesc.GetUsrBlockFromReal(.Blocks(Blockindex).BlockName))
                    CrossRefAr(cmbBlockList.Items.Count - 1) = Blockindex
                    If Blockindex = prevblockXref Then
                        PreSelect = CShort(cmbBlockList.Items.Count - 1)
                    End If
                End If
            Next
            ' With an empty list, 0 < 0 fails and nothing is selected. Otherwise Items.Clear has
            ' reset the selection, so this assignment raises SelectedIndexChanged and reloads the
            ' map. If the old block is gone, position 0 is chosen.
            If PreSelect < cmbBlockList.Items.Count Then cmbBlockList.SelectedIndex = PreSelect
        End With

    End Sub
    
    ''' <summary>
    ''' Moves and sizes the shpRefBlock marker over shpWafer so it shows the given die of the block.
    ''' The wafer diameter is multiplied by 1000 to get the same units as the pitches, so scale is
    ''' pixels per pitch unit. Example: a width of 300 px and a diameter of 150 give 0.002; a
    ''' ColPitch of 5000 gives 10 px, which is then raised to 25.
    ''' </summary>
    Private Sub ShowWafPos(ByRef blkNum As Short, ByRef BlockRow As Short, ByRef blockCol As Short)
        Dim scale As Single = shpWafer.Width() / (objWaferDesc.WaferDiameter * 1000)
        With objWaferDesc.Blocks(blkNum)
            shpRefBlock.Width = CInt(Math.Abs(.About.ColPitch * scale))
            shpRefBlock.Height = CInt(Math.Abs(.About.RowPitch * scale))
            ' A floor of 25 px keeps the marker visible for small pitches.
            If shpRefBlock.Width < 25 Then shpRefBlock.Width = 25
            If shpRefBlock.Height < 25 Then shpRefBlock.Height = 25
            Dim BlockXY As PointF
            ' BlockXY is handed to DieXYPosition and read back as the die's offset from the wafer
            ' centre. Point.X carries the row and Point.Y the column.
            .DieXYPosition(New Point(BlockRow, blockCol), BlockXY)
            ' The offset is negated before it is placed relative to the centre of shpWafer.
            BlockXY.X = -1.0F * BlockXY.X
            BlockXY.Y = -1.0F * BlockXY.Y
            ' With a negative pitch the block extends the other way, so the top-left corner moves
            ' back by one pitch.
            If .About.ColPitch < 0.0F Then BlockXY.X += .About.ColPitch
            If .About.RowPitch < 0.0F Then BlockXY.Y += .About.RowPitch
            shpRefBlock.Top = CInt(shpWafer.Top + shpWafer.Height / 2 + BlockXY.Y * scale)
            shpRefBlock.Left = CInt(shpWafer.Left + shpWafer.Width / 2 + BlockXY.X * scale)
        End With
    End Sub

	''' <summary>
	''' Main refresh when the chosen block changes. It stores the old block, loads the new one into
	''' DieMapXAR, labels and shows its columns, and hides the rest. The form's other code calls it
	''' directly after changes (reset, column rebuild, Load).
	''' </summary>
	Private Sub cmbBlockList_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBlockList.SelectedIndexChanged
		Dim iCol, screenCol As Short
        Dim Srow As String = ""
        Dim Scol As String = ""
        Try
            If formLoaded = False Then Exit Sub
            If Me.cmbBlockList.SelectedIndex < 0 Then Exit Sub
            'store current block 
            If PrevIndex >= 0 Then objWaferDesc.StoreParameters(PrevIndex)
            grdDieMap.Text = "Die Map for " & cmbBlockList.Text
            PrevIndex = CrossRefAr(cmbBlockList.SelectedIndex)
            ' Places the marker on die (0,0) until a cell is chosen.
            ShowWafPos(PrevIndex, 0, 0)
            chkBlockEnabled.Checked = objWaferDesc.Blocks(PrevIndex).Enabled
            ' Write the block to the array
            CopyToDieMapXAR(PrevIndex)
            ' Unbound first: setting the same DataSource again does not bind columns added since.
            grdDieMap.DataSource = Nothing
            grdDieMap.DataSource = DieMapXAR
            With objWaferDesc.Blocks(PrevIndex)
                Dim colPtr As Short
                ' With a negative ColPitch, CopyToDieMapXAR puts real column 0 in the last table
                ' column, so headers are made from the last real column down. Example: 4 columns
                ' give headers for real columns 3, 2, 1, 0.
                If (.About.ColPitch < 0.0!) Then
                    colPtr = CShort(.About.Columns - 1)
                Else
                    colPtr = 0
                End If
                For iCol = 1 To .About.Columns
                    ' Only the column name is used from this call. Row and column are both given
                    ' colPtr.
                    objWaferDesc.GetUserFromRealSTR(Srow, Scol, New Point(colPtr, colPtr), .BlockName)
                    ' Grid column 0 is the row label, so value column iCol holds the block's
                    ' (iCol-1)th screen column.
                    grdDieMap.Columns(iCol).Visible = True
                    grdDieMap.Columns(iCol).HeaderText = Scol
                    If (.About.ColPitch < 0.0!) Then
                        colPtr = CShort(colPtr - 1)
                    Else
                        colPtr = CShort(colPtr + 1)
                    End If
                Next
                ' The grid has one value column per MaxNumberofHeadsperRow; those past this
                ' block's width are hidden.
                iCol = CShort(.About.Columns + 1)
                For screenCol = iCol To CShort(grdDieMap.Columns.Count - 1)
                    grdDieMap.Columns(screenCol).Visible = False
                Next screenCol
            End With
            ' The tooltip shows the full block name when the combo is too narrow for it.
            ToolTip1.SetToolTip(cmbBlockList, CStr(cmbBlockList.Items.Item(cmbBlockList.SelectedIndex)))
            RefreshTotalSelected()
        Catch ex As Exception
            ExceptionHandler("cmbBlockList_Click", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Resizes the table to to1+1 rows and to2+1 columns and keeps the cells that remain. Rows and
    ''' columns are dropped from the end; added rows are empty (DBNull). Callers pass Rows-1 and
    ''' Columns, so a 3x4 block gives 3 rows and the columns R, C0 to C3.
    ''' </summary>
    Public Sub xReDim(ByRef table As DataTable, ByVal to1 As Short, ByVal to2 As Short)
        Dim mytype As Type
        ' Added columns are Boolean only at index 0 (on/off mode); any other index, -1 included,
        ' gives String.
        If cmbTestOutcome.SelectedIndex = 0 Then
            mytype = GetType(Boolean)
        Else
            mytype = GetType(String)
        End If
        grdDieMap.SuspendLayout()
        While table.Rows.Count > to1 + 1
            table.Rows.RemoveAt(to1 + 1)
        End While
        While table.Rows.Count < to1 + 1
            table.Rows.Add()
        End While
        While table.Columns.Count > to2 + 1
            table.Columns.RemoveAt(to2 + 1)
        End While
        While table.Columns.Count < to2 + 1
            ' The & operator binds after the subtraction, so the fifth column (Count = 4) is named
            ' C3. This matches the DataPropertyName of grid columns.
            table.Columns.Add("C" & table.Columns.Count - 1, mytype)
        End While
        grdDieMap.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Fills DieMapXAR from a block. A negative RowPitch fills table rows from the bottom, and a
    ''' negative ColPitch fills columns from the right, so the grid matches the wafer orientation.
    ''' Example: 3 rows with a negative RowPitch put real rows 0, 1, 2 in table rows 2, 1, 0.
    ''' </summary>
    Private Sub CopyToDieMapXAR(ByRef Index As Short)
        Dim CurIndex, dc, coloffset, tableRow, rowOffset, Testout, ARColindex As Short
        Dim strRow As String = ""
        With objWaferDesc.Blocks(Index)
            xReDim(DieMapXAR, CShort(.About.Rows - 1), CShort(.About.Columns - 1 + 1))
            If (.About.RowPitch < 0.0F) Then
                rowOffset = -1S
            Else
                rowOffset = 1S
            End If
            If (.About.ColPitch < 0.0F) Then
                coloffset = -1S
            Else
                coloffset = 1S
            End If
            ' -1 in on/off mode; otherwise only its sign is used here, to choose outcomes over
            ' on/off flags.
            Testout = CShort(cmbTestOutcome.SelectedIndex - 1)
            If rowOffset > 0 Then
                tableRow = 0
            Else
                tableRow = CShort(.About.Rows - 1)
            End If
            For CurIndex = 0 To .About.Rows - 1
                ' Only strRow, the user name of real row CurIndex, is used; it becomes the row
                ' label in column 0.
                objWaferDesc.GetUserFromRealSTR(strRow, "0", New Point(CurIndex, CurIndex), .BlockName)
                DieMapXAR.Rows(tableRow)(0) = strRow
                If coloffset > 0 Then
                    ARColindex = 1S
                Else
                    ' Columns - 1 + 1 is the last value column, since column 0 is the label.
                    ARColindex = CShort(.About.Columns - 1S + 1)
                End If
                For dc = 0 To CShort(.About.Columns - 1)
                    Dim theDieIndex = New Point(CurIndex, dc)
                    If Testout < 0 Then
                        DieMapXAR.Rows(tableRow)(ARColindex) = .DieON(theDieIndex)
                    Else
                        ' Dies that are off show an empty cell in outcome mode, so only dies that
                        ' are on carry an outcome.
                        If .DieON(theDieIndex) = True Then
                            DieMapXAR.Rows(tableRow)(ARColindex) = .TestOutcome(theDieIndex)
                        Else
                            DieMapXAR.Rows(tableRow)(ARColindex) = ""
                        End If
                    End If
                    ARColindex = ARColindex + coloffset
                Next dc
                tableRow = tableRow + rowOffset
            Next CurIndex
        End With
    End Sub
    ''' <summary>
    ''' The reverse of CopyToDieMapXAR: it walks the table in the same order and writes each cell
    ''' back to its die. xReDim first fits the table to this block, so a map pasted from another
    ''' block is cut or padded to this block's rows and columns.
    ''' </summary>
    Private Sub CopyToBlock(ByRef Index As Short)
        Dim CurIndex, dc, tableRow, rowOffset, Testout, ARColindex As Short
        With objWaferDesc.Blocks(Index)
            xReDim(DieMapXAR, CShort(.About.Rows - 1), CShort(.About.Columns - 1 + 1))
            If (.About.RowPitch < 0.0F) Then
                rowOffset = -1S
            Else
                rowOffset = 1S
            End If
            Dim ColOffset As Short
            If (.About.ColPitch < 0.0F) Then
                ColOffset = -1S
            Else
                ColOffset = 1S
            End If
            Testout = CShort(cmbTestOutcome.SelectedIndex - 1)
            If rowOffset > 0 Then
                tableRow = 0
            Else
                tableRow = CShort(.About.Rows - 1)
            End If
            For CurIndex = 0 To .About.Rows - 1
                If ColOffset > 0 Then
                    ARColindex = 1S
                Else
                    ARColindex = CShort(.About.Columns - 1 + 1)
                End If
                For dc = 0 To CShort(.About.Columns - 1)
                    Dim theDieIndex = New Point(CurIndex, dc)
                    If IsDBNull(DieMapXAR.Rows(tableRow)(ARColindex)) Then
                        ' A cell that xReDim added (a map pasted from a smaller block) leaves the die as it is.
                    ElseIf Testout < 0 Then
                        .DieON(theDieIndex) = CBool(DieMapXAR.Rows(tableRow)(ARColindex))
                    ' In outcome mode only dies that are on take a value; the cell text is
                    ' converted to a Short code.
                    ElseIf .DieON(theDieIndex) Then
                        .TestOutcome(theDieIndex) = CShort(DieMapXAR.Rows(tableRow)(ARColindex))
                    End If
                    ARColindex = ARColindex + ColOffset
                Next dc
                tableRow = tableRow + rowOffset
            Next CurIndex
        End With
        ' Keeps the ON/TestOut label in step after every write-back.
        RefreshTotalSelected()
    End Sub

	''' <summary>
	''' Switching between on/off and outcome mode changes the value column type. DataTable columns
	''' cannot change type here, so every value column is dropped and C0 is added again with the new
	''' type. addcolumns then rebuilds the grid columns, and its refresh lets xReDim add the other
	''' columns with the same type.
	''' </summary>
	Private Sub cmbTestOutcome_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTestOutcome.SelectedIndexChanged
		Dim mytype As Type
        Dim newValue As Type
		Try
            mytype = DieMapXAR.Columns(1).DataType
            If cmbTestOutcome.SelectedIndex <= 0 Then
                newValue = GetType(Boolean)
            Else
                newValue = GetType(String)
            End If
            If newValue <> mytype Then
                While DieMapXAR.Columns.Count > 1
                    DieMapXAR.Columns.RemoveAt(1)
                End While
                DieMapXAR.Columns.Add("C0", newValue)
                addcolumns()
            End If
			' Reloads even when the type is unchanged, because moving between two outcome codes
			' changes which values are shown.
			If Me.cmbBlockList.SelectedIndex >= 0 Then CopyToDieMapXAR(CrossRefAr(cmbBlockList.SelectedIndex))
		Catch ex As Exception
			ExceptionHandler("cmbTestOutcome_click", ex, ErrModId)
		End Try
	End Sub

    Private Sub cmdApplyToAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApplyToAll.Click
        Try
            ' Passes the current block and whether outcome mode is on. The table is reloaded
            ' afterwards so the grid shows the block as it is after the call.
            objWaferDesc.ApplySelToAllBlocks(CrossRefAr(cmbBlockList.SelectedIndex), cmbTestOutcome.SelectedIndex > 0)
            CopyToDieMapXAR(CrossRefAr(cmbBlockList.SelectedIndex))
        Catch ex As Exception
            ExceptionHandler("cmdApplyToAll_Click", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the child block that sits at the current cell of the shown block. The cell's row label
    ''' and column header are turned into the real row and column, and a block is searched whose
    ''' ParentBlock is this block and whose BlockPt equals that position.
    ''' </summary>
    Private Sub cmdChild_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChild.Click
        Dim Blockindex, BlockNum As Short
        Dim CurBlkRow, CurBlkCol As Short
        Dim strRow As String
        Dim strCol As String
        With objWaferDesc
            BlockNum = PrevIndex
            CurBlkRow = CShort(grdDieMap.CurrentCell.RowIndex)
            CurBlkCol = CShort(grdDieMap.CurrentCell.ColumnIndex)
            strRow = DieMapXAR.Rows(CurBlkRow)(0).ToString
            strCol = grdDieMap.Columns(CurBlkCol).HeaderText
            ' CurBlkRow and CurBlkCol hold grid indexes before this call and are read as the real
            ' row and column after it.
            objWaferDesc.GetRealFromUserSTR(strRow, strCol, CurBlkRow, CurBlkCol, .Blocks(BlockNum).BlockName)
            For Blockindex = 0 To CShort(.Blocks.Length - 1)
                If .Blocks(Blockindex).ParentBlock Is .Blocks(BlockNum) AndAlso .Blocks(Blockindex).BlockPt.X = CurBlkRow And .Blocks(Blockindex).BlockPt.Y = CurBlkCol Then Exit For
            Next Blockindex
            ' When no child matches, the loop ends with Blockindex = Blocks.Length and nothing
            ' happens.
            If Blockindex < .Blocks.Length Then
                BlockNum = Blockindex
                For Blockindex = 0 To CShort(.Blocks.Length - 1)
                    If CrossRefAr(Blockindex) = BlockNum Then
                        ' Selecting the entry runs the selection handler, which stores this block
                        ' and loads the child.
                        cmbBlockList.SelectedIndex = Blockindex
                        Exit Sub
                    End If
                Next Blockindex
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets every die of the shown block in one step: all off in on/off mode, or outcome code 2 in
    ''' outcome mode (the code cmbTestOutcome index 3 selects), whether or not the die is on.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        Try
            Dim row, col As Short
            With objWaferDesc.Blocks(CrossRefAr(cmbBlockList.SelectedIndex))
                For row = 0 To CShort(.About.Rows - 1)
                    For col = 0 To CShort(.About.Columns - 1)
                        Dim theDieIndex = New Point(row, col)
                        If cmbTestOutcome.SelectedIndex <= 0 Then
                            .DieON(theDieIndex) = False
                        Else
                            .TestOutcome(theDieIndex) = 2
                        End If
                    Next col
                Next row
            End With
            CopyToDieMapXAR(CrossRefAr(cmbBlockList.SelectedIndex))
            RefreshTotalSelected()
        Catch ex As Exception
            ExceptionHandler("cmdClear_Click", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Remembers the source block for Paste Map. The label text shows its name and, once set,
    ''' allows pasting.
    ''' </summary>
    Private Sub cmdCopyMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopyMap.Click
        lblCopyMap.Text = cmbBlockList.Text
        CpyMapIndex = CrossRefAr(cmbBlockList.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Selects the parent of the shown block and puts the current cell on the parent die where this
    ''' block sits.
    ''' </summary>
    Private Sub cmdGotoParent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGotoParent.Click
        Dim Blockindex, Blockindex2, BlockNum, ParentNum As Short
        Dim strRow As String = ""
        Dim strCol As String = ""
        With objWaferDesc
            BlockNum = PrevIndex
            For Blockindex = 0 To CShort(.Blocks.Length - 1)
                If .Blocks(Blockindex) Is .Blocks(BlockNum).ParentBlock Then Exit For
            Next Blockindex
            Dim parentCell As Point
            If Blockindex < .Blocks.Length Then
                ParentNum = Blockindex
                ' Only the listed entries of CrossRefAr are set, so a parent that is not listed is
                ' not found.
                For Blockindex = 0 To CShort(cmbBlockList.Items.Count - 1)
                    If CrossRefAr(Blockindex) = ParentNum Then
                        ' The child's BlockPt is named in the parent's user row and column names
                        ' before the selection changes.
                        objWaferDesc.GetUserFromRealSTR(strRow, strCol, .Blocks(BlockNum).BlockPt, .Blocks(CrossRefAr(Blockindex)).BlockName)
                        ' The parent is selected before the scan below, so DieMapXAR and the
                        ' headers already hold the parent's labels.
                        cmbBlockList.SelectedIndex = Blockindex
                        For Blockindex2 = 0 To CShort(DieMapXAR.Rows.Count - 1)
                            If DieMapXAR.Rows(Blockindex2)(0).ToString = strRow Then
                                parentCell.X = Blockindex2
                            End If
                        Next Blockindex2
                        For Blockindex2 = 1 To CShort(grdDieMap.Columns.Count - 1)
                            If grdDieMap.Columns(Blockindex2).HeaderText = strCol Then
                                parentCell.Y = Blockindex2
                            End If
                        Next Blockindex2
                        ' If a label is not found, that coordinate stays 0. Setting CurrentCell
                        ' raises CurrentCellChanged, which moves the wafer marker.
                        grdDieMap.CurrentCell = grdDieMap.Rows(parentCell.X).Cells(parentCell.Y)
                        Exit Sub
                    End If
                Next Blockindex
            End If
        End With
    End Sub

	''' <summary>
	''' Loads the source block into the table, writes the table into the shown block, then reloads
	''' from the shown block so the grid shows what it now holds. Example: a 2x3 source pasted onto
	''' a 3x3 block leaves the third row as DBNull, so that row of dies is kept.
	''' </summary>
	Private Sub cmdPasteMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPasteMap.Click
		If lblCopyMap.Text <> "" Then
			CopyToDieMapXAR(CpyMapIndex)
			CopyToBlock(CrossRefAr(cmbBlockList.SelectedIndex))
			CopyToDieMapXAR(CrossRefAr(cmbBlockList.SelectedIndex))
		End If
	End Sub

    Private Sub cmdResetMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetMap.Click
        If gUserMSGBox("This will set test outcomes to UNTESTED on enabled dies in the entire wafer map. Do you wish to continue?", MsgBoxStyle.YesNo, "SolbeZa") = MsgBoxResult.Yes Then
            objWaferDesc.ResetTestoutcomes()
            ' Runs the selection handler again to reload the grid and the counts after the reset.
            cmbBlockList_ClickEvent(cmbBlockList, New System.EventArgs())
        End If
    End Sub
   
    ''' <summary>
    ''' The counterpart of cmdClear: every die on in on/off mode, or outcome code 0 (cmbTestOutcome
    ''' index 1) in outcome mode.
    ''' </summary>
    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click
        Try
            Dim row, col, testout As Short
            With objWaferDesc.Blocks(CrossRefAr(cmbBlockList.SelectedIndex))
                testout = CShort(cmbTestOutcome.SelectedIndex)
                For row = 0 To CShort(.About.Rows - 1)
                    For col = 0 To CShort(.About.Columns - 1)
                        Dim theDieIndex = New Point(row, col)
                        If testout <= 0 Then
                            .DieON(theDieIndex) = True
                        Else
                            .TestOutcome(theDieIndex) = 0
                        End If
                    Next col
                Next row
            End With
            CopyToDieMapXAR(CrossRefAr(cmbBlockList.SelectedIndex))
            RefreshTotalSelected()
        Catch ex As Exception
            ExceptionHandler("cmdSelectAll_Click", ex, ErrModId)
        End Try
    End Sub

    Private Sub cmdSQLSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSQLSelect.Click
        Try
            ' The shown block is stored before the SQL text runs against it and restored after.
            ' The table is then reloaded so the grid shows the result.
            objWaferDesc.StoreParameters(PrevIndex)
            objWaferDesc.SQLUpdate(txtSQLSelect.Text, PrevIndex)
            objWaferDesc.RestoreParameters(PrevIndex)
            CopyToDieMapXAR(PrevIndex)
        Catch ex As Exception
            ExceptionHandler("cmdSQLSelect_Click", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the structure tree, with each node keyed by its name and checked, so every block is
    ''' listed at first. Passes repeat because a child may come before its parent: for the order [B
    ''' (parent A), A], pass 1 adds A and pass 2 adds B.
    ''' </summary>
    Private Sub RefreshTVNodes()
        Dim StrucIndex As Short
        Dim NodeFound As TreeNode
        Dim wfStructure As clsBlockInfo
        Dim addedstr As New List(Of String)
        Try
            tvWFBlocks.Nodes.Clear()
            Do 'until every structure has been added
                For StrucIndex = 0 To CShort(objWaferDesc.NumberOfStructures - 1)
                    wfStructure = objWaferDesc.GetWaferStructure(StrucIndex, "")
                    ' Structures already added are skipped, so later passes add only the ones
                    ' still missing.
                    If addedstr.Contains(wfStructure.StrName) = False Then
                        If wfStructure.ParentStructure = "" Then
                            NodeFound = tvWFBlocks.Nodes.Add(wfStructure.StrName, wfStructure.StrName)
                            NodeFound.Checked = True
                            addedstr.Add(wfStructure.StrName)
                        ElseIf addedstr.Contains(wfStructure.ParentStructure) Then
                            NodeFound = LookupNodeRec(tvWFBlocks.Nodes, wfStructure.ParentStructure)
                            NodeFound.Nodes.Add(wfStructure.StrName, wfStructure.StrName).Checked = True
                            addedstr.Add(wfStructure.StrName)
                        End If
                    End If
                Next StrucIndex
            Loop Until addedstr.Count = objWaferDesc.NumberOfStructures
        Catch ex As Exception
            ExceptionHandler("RefreshTVNodes", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the table and grid, lists the blocks and then shows the first one. The order matters:
    ''' formLoaded becomes True only after the selection is set, so the handler runs once, at the
    ''' end, on a complete grid.
    ''' </summary>
    Private Sub frmWaferSliderMap_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            DoubleBufferedDGV(grdDieMap, True)
            ' Grid columns are not made from the table. Each value column binds by
            ' DataPropertyName C0, C1 ... to the table column of the same position.
            grdDieMap.AutoGenerateColumns = False
            DieMapXAR.Columns.Add("R", GetType(String))
            DieMapXAR.Columns.Add("C0", GetType(Boolean))
            EnhGrid = New clsGridCopyPaste(grdDieMap)
            Dim i As Short
            RefreshTVNodes()
            grdDieMap.DataSource = DieMapXAR
            For i = 0 To CShort(objWaferDesc.MaxNumberofHeadsperRow - 1)
                Dim NewCol As DataGridViewColumn
                If i > 0 Then
                    NewCol = New DataGridViewCheckBoxColumn(False)
                    With NewCol
                        .HeaderText = i.ToString
                        .Width = 25
                        .DataPropertyName = "C" & i.ToString
                    End With
                    grdDieMap.Columns.Add(NewCol)
                Else
                    ' Column 1 is taken from the grid as it stands; only columns for 1 and above
                    ' are made here.
                    NewCol = grdDieMap.Columns.Item(1 + i)
                End If
                NewCol.Visible = True
            Next i
            ' All value columns start hidden; the selection handler shows as many as the chosen
            ' block has.
            For Each obj As DataGridViewColumn In grdDieMap.Columns
                obj.Visible = False
            Next
            grdDieMap.Columns.Item(0).Visible = True
            SubFilterBlocks()
            If cmbBlockList.Items.Count > 0 Then cmbBlockList.SelectedIndex = 0
            ' Index 0 is on/off mode, whose Boolean type already matches C0, so the mode handler
            ' does not rebuild the columns.
            cmbTestOutcome.SelectedIndex = 0
            formLoaded = True
            cmbBlockList_ClickEvent(cmbBlockList, New System.EventArgs())
        Catch ex As Exception
            ExceptionHandler("Form_Load", ex, ErrModId)
        End Try
    End Sub

    Private Sub frmWaferSliderMap_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Stores the block still shown so its last edits are kept when the form closes.
        If Me.cmbBlockList.SelectedIndex >= 0 Then
            Try
                objWaferDesc.StoreParameters(CrossRefAr(cmbBlockList.SelectedIndex))
            Catch ex As Exception
                ExceptionHandler("Closing", ex, ErrModId)
            End Try
        End If
    End Sub
	''' <summary>
	''' Counts the dies that are on in the shown block and, among them, those whose outcome equals
	''' the selected code. In on/off mode -1 is raised to 0, so outcome 0 is counted. Example: index
	''' 2 counts outcome 1.
	''' </summary>
	Private Sub RefreshTotalSelected()
		Dim row, col, TestOutcode As Short
		Dim onCount, matchCount As Short
		TestOutcode = CShort(cmbTestOutcome.SelectedIndex - 1)
		If TestOutcode < 0 Then TestOutcode = 0
		With objWaferDesc.Blocks(PrevIndex)
			For row = 0 To CShort(.About.Rows - 1)
				For col = 0 To CShort(.About.Columns - 1)
                    Dim theDieIndex = New Point(row, col)
					If .DieON(theDieIndex) Then
						onCount = CShort(onCount + 1)
						If .TestOutcome(theDieIndex) = TestOutcode Then
							matchCount = CShort(matchCount + 1)
						End If
					End If
				Next col
			Next row
		End With
		lblDiesTotal.Text = "ON: " & CStr(onCount) & "  TestOut:" & CStr(matchCount)
	End Sub

    ''' <summary>
    ''' At least one root node must stay checked. Only top-level nodes are tested; child nodes
    ''' filter their own blocks in SubFilterBlocks.
    ''' </summary>
    Private Sub tvWFBlocks_AfterCheck(ByVal eventSender As Object, ByVal eventArgs As TreeViewEventArgs) Handles tvWFBlocks.AfterCheck
        Dim Node As TreeNode = eventArgs.Node
        Dim rootIndex As Short
        For rootIndex = 0 To CShort(tvWFBlocks.Nodes.Count - 1)
            If tvWFBlocks.Nodes(rootIndex).Checked Then Exit For
        Next
        If rootIndex >= tvWFBlocks.Nodes.Count Then
            gUserMSGBox("You must have at least one block type selected", MsgBoxStyle.OkOnly, "SolbeZa")
            ' Checking the node again raises AfterCheck again, and that pass refilters the list.
            Node.Checked = True
        Else
            SubFilterBlocks()
        End If
    End Sub

    ''' <summary>
    ''' In outcome mode, value cells whose text equals the selected code turn lime. Example: index 2
    ''' highlights cells showing "1"; empty cells of dies that are off never match.
    ''' </summary>
    Private Sub grdDieMap_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdDieMap.CellFormatting
        If cmbTestOutcome.SelectedIndex > 0 And e.ColumnIndex > 0 Then
            Try
                With e.CellStyle
                    .BackColor = CType(IIf(e.Value = (cmbTestOutcome.SelectedIndex - 1).ToString, Color.Lime, SystemColors.Window), Color)
                End With
            Catch ex As Exception
                ExceptionHandler("grdDieMap_CellFormatting", ex, ErrModId)
            End Try
        End If
    End Sub

    Private Sub grdDieMap_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDieMap.CurrentCellDirtyStateChanged, grdDieMap.CellValueChanged
        ' Checkbox edits are committed at once so the value reaches DieMapXAR and the block
        ' without leaving the cell. Where no CurrentCellDirtyStateChanged is raised (Mono), the
        ' work is done on CellValueChanged, when the grid commits the value.
        If grdDieMap.CurrentCell IsNot Nothing AndAlso TypeOf grdDieMap.CurrentCell Is DataGridViewCheckBoxCell And (grdDieMap.IsCurrentCellDirty = True Or TypeOf e Is DataGridViewCellEventArgs) Then
            ' The checkbox value is committed to DieMapXAR before it is read, copied along the row
            ' or column, and written back.
            If grdDieMap.IsCurrentCellDirty Then grdDieMap.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Try
                Dim r, c, curcolIndex, currowIndex As Short
                Dim curchked As Boolean
                curcolIndex = CShort(grdDieMap.CurrentCell.ColumnIndex)
                currowIndex = CShort(grdDieMap.CurrentCell.RowIndex)
                c = curcolIndex
                r = currowIndex
                ' Only checkbox cells reach here, so this is on/off mode and the value is Boolean.
                curchked = CBool(grdDieMap.CurrentCell.Value)
                With objWaferDesc.Blocks(CrossRefAr(cmbBlockList.SelectedIndex))
                    If chkRowSel.Checked = True Then
                        For c = 0 To CShort(.About.Columns - 1)
                            ' Row select covers the block's value columns 1 to Columns, not the
                            ' hidden ones past its width.
                            DieMapXAR.Rows(currowIndex)(1 + c) = curchked
                        Next
                    End If
                    If chkColSel.Checked = True Then
                        For r = 0 To CShort(.About.Rows - 1)
                            ' The grid column index is also the table column index, since both
                            ' have the label at position 0.
                            DieMapXAR.Rows(r)(curcolIndex) = curchked
                        Next
                    End If
                End With
                ' The whole table is written back, so row and column fills reach the block in one
                ' call.
                CopyToBlock(CrossRefAr(cmbBlockList.SelectedIndex))
                ' Other cells changed only in the table, so the grid is redrawn to show them.
                If chkColSel.Checked = True Or chkRowSel.Checked = True Then grdDieMap.Invalidate()
            Catch ex As Exception
                ExceptionHandler("grdDieMap_AfterColUpdate", ex, ErrModId)
            End Try
        End If
    End Sub

    Private Sub grdDieMap_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDieMap.CurrentCellChanged
        If grdDieMap.CurrentCell Is Nothing Then Exit Sub
        Dim row = CShort(grdDieMap.CurrentCell.RowIndex)
        Dim col = CShort(grdDieMap.CurrentCell.ColumnIndex)
        Dim realRow, realCol As Short
        ' The row label and column header are user names, turned into the real row and column.
        ' Column 0 is the label and is skipped.
        If col > 0 And row >= 0 Then
            ' realRow and realCol are filled by this call and used to move the wafer marker.
            objWaferDesc.GetRealFromUserSTR(DieMapXAR.Rows(row)(0).ToString, grdDieMap.Columns(col).HeaderText, realRow, realCol, objWaferDesc.Blocks(PrevIndex).BlockName)
            ShowWafPos(PrevIndex, realRow, realCol)
        End If
    End Sub

    ''' <summary>
    ''' Replaces every grid value column with one for the current mode: checkboxes for on/off, text
    ''' boxes for outcomes. There is one column per MaxNumberofHeadsperRow, bound to C0, C1 ... by
    ''' position.
    ''' </summary>
    Private Sub addcolumns()
        Dim UsrCol As DataGridViewColumn
        Dim cols As Integer = objWaferDesc.MaxNumberofHeadsperRow
        Dim index As Integer
        grdDieMap.SuspendLayout()
        While grdDieMap.Columns.Count > 1
            grdDieMap.Columns.RemoveAt(1)
        End While
        For index = 0 To cols - 1
            If cmbTestOutcome.SelectedIndex < 1 Then
                UsrCol = New DataGridViewCheckBoxColumn(False)
            Else
                UsrCol = New DataGridViewTextBoxColumn
            End If
            With UsrCol
                ' Placeholder header; the selection handler below sets the user column names.
                .HeaderText = index.ToString
                .Width = 25
                .DataPropertyName = "C" & index.ToString
            End With
            grdDieMap.Columns.Add(UsrCol)
            UsrCol.Visible = True
        Next
        ' Sets the headers and visibility and reloads the table for the new columns. Its arguments
        ' are not used, and before formLoaded is set it exits at once.
        cmbBlockList_ClickEvent(Nothing, Nothing)
        grdDieMap.ResumeLayout()
    End Sub

End Class
