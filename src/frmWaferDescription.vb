' Runs the wafer setup editor. The editor keeps a tree of nested die blocks, or a die list read
' from a text file, and writes both through the shared objWaferDesc object. Tree mode edits the
' block held in CurWS; each text box pushes its value into CurWS or objWaferDesc on Enter or on
' Leave. ShowWafPos then redraws the reference block shape over the wafer outline. File mode
' parses a REFDIE/DIESTOTEST file, rotating each point by the angle box, into strdata, which
' BtnBuildMap hands to objWaferDesc as a single one-column block. Both build paths end with
' BuildWaferMap, StoreParameters, reopening the database and RestoreParameters, in that order.
Imports System.IO
Imports NationalInstruments.NI4882
Friend Class frmWaferDescription
#Region " Private Members "
    ''' <summary>
    ''' Prefix passed to ExceptionHandler so reported errors name this form.
    ''' </summary>
    Private Const ErrModId As String = "frmWaferDescription: "
    ''' <summary>
    ''' Block being edited; almost every field handler writes straight into it, so it must be set
    ''' before any edit. RefreshTVNodes resets it to structure 0 and ShowNode moves it to the
    ''' clicked block.
    ''' </summary>
    Private CurWS As clsBlockInfo
    ''' <summary>
    ''' Full path of the die file last picked in BtnLoadMapFromFile.
    ''' </summary>
    Private DieFile As String
    Private WaferFile As String
    Private TestFile As String
    ''' <summary>
    ''' Reference die position as read from the file or list, set before any rotation, while
    ''' lnRefDieXLoc receives the rotated value.
    ''' </summary>
    Public RefXDieLoc As Single = 0
    Public RefYDieLoc As Single = 0
    ''' <summary>
    ''' Dies parsed by LoadDieFile; only rows whose X is numeric are added, and BtnBuildMap assigns
    ''' this list to MapFileList.
    ''' </summary>
    Public strdata As New List(Of clsWaferDesc.MapFList)
#End Region

#Region "Form Event"

    Private Sub cmbProdOrder_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbProdOrder.SelectedIndexChanged

        Try
            ' Writes the chosen index, then reads ProductionOrder back so the combo shows what the
            ' property holds after the set; setting an unchanged SelectedIndex raises no second
            ' event.
            objWaferDesc.ProductionOrder = cmbProdOrder.SelectedIndex
            cmbProdOrder.SelectedIndex = objWaferDesc.ProductionOrder
        Catch ex As Exception
            ExceptionHandler("cmdProdOrder_click", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdAddBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddBlock.Click

        Dim tmpWS As clsBlockInfo

        ' Pauses for 1000 through gTimer before the structure is created.
        gTimer.Wait(1000)
        Try
            tmpWS = objWaferDesc.AddWFStructure
            ' An empty parent name makes the new block a root node in the tree.
            tmpWS.ParentStructure = ""

            objWaferDesc.UpdateWGridsHS()
            RefreshTVNodes()
            ' Setting SelectedNode raises AfterSelect, which calls ShowNode and so loads the new
            ' block into the edit fields.
            tvWFBlocks.SelectedNode = LookupNodeRec(tvWFBlocks.Nodes, tmpWS.StrName)
            tvWFBlocks_NodeClick(tvWFBlocks, New System.Windows.Forms.TreeNodeMouseClickEventArgs(tvWFBlocks.SelectedNode, Windows.Forms.MouseButtons.None, 0, 0, 0))
        Catch ex As Exception
            ExceptionHandler("cmdAddBlock_click", ex, ErrModId)
        End Try
    End Sub
    Private Sub cmdAddChild_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddChild.Click

        Dim tmpWS As clsBlockInfo
        Try
            tmpWS = objWaferDesc.AddWFStructure
            ' CurWS is read here before RefreshTVNodes, which resets CurWS to structure 0; doing
            ' this after the refresh would attach the child to structure 0 instead.
            tmpWS.ParentStructure = CurWS.StrName
            objWaferDesc.UpdateWGridsHS()
            RefreshTVNodes()
            tvWFBlocks.SelectedNode = LookupNodeRec(tvWFBlocks.Nodes, tmpWS.StrName)
            tvWFBlocks_NodeClick(tvWFBlocks, New System.Windows.Forms.TreeNodeMouseClickEventArgs(tvWFBlocks.SelectedNode, Windows.Forms.MouseButtons.None, 0, 0, 0))
        Catch ex As Exception
            ExceptionHandler("cmdAddChild_Click", ex, ErrModId)
        End Try
    End Sub

    Private Sub cmdBuildWaferSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBuildWaferSetup.Click
        'Convert the description oriented parameters to XY locations
        objWaferDesc.BuildWaferMap()
        'Store the Wafer Setup (in text format) and the parameters (for quick retrieval)
        objWaferDesc.StoreParameters(-1)
        'Code to make this permanent
        objWaferDesc.CloseDbase()
        objWaferDesc.SetDBase(objWaferDesc.SetupName)
        'Restore retrieves modified base parameters from the disk
        objWaferDesc.RestoreParameters(-1)
    End Sub

    Private Sub cmdCalculateRefXYPos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalculateRefXYPos.Click
        ' Computes the edited block's reference offset from the prober's current position, made
        ' relative to all its ancestors so ShowWafPos can add them back.
        Dim WPosX, WPosY, RefXDieImgPos, RefYDieImgPos As Single
        Dim tmpWS As clsBlockInfo
        Dim i As Int16

        Dim ParentRefRowOffset As Single
        Dim ParentRefColOffset As Single
        Try
            IBWrite("R" & objProber.EOString) 'Get reference die information
            ' Sends "R" with the prober's end string, strips the "R" and end string from the reply
            ' and splits the rest at "X", leaving a Y part and an X part.
            Dim ProbCoord() As String = Split(ProcessStringStripLeftnRight(IBRead(-1, False), "R", objProber.EOString), "X")

            ' Mid drops the first character of the Y part; for example a reply split into "Y1234"
            ' and "5678" gives Y = 1234 / 10 = 123.4 and X = 567.8.
            RefYDieImgPos = CSng(Mid(ProbCoord(0), 2, Len(ProbCoord(0)) - 1)) / 10
            RefXDieImgPos = CSng(ProbCoord(1)) / 10
            WPosX = objProber.WCenter.X - objWaferDesc.RefDieXOffs
            WPosY = objProber.WCenter.Y - objWaferDesc.RefDieYOffs

            'Loop to Calculate Ref positions for all the Parent structures

            tmpWS = CurWS
            ' Climbs from the edited block to the root, summing each ancestor's own offsets by
            ' matching its name; ancestor order does not matter since only the sums are used.
            While tmpWS.ParentStructure <> "" 'Stop when ever the parent is nothing
                ' Find the block for the structure name
                For i = 0 To objWaferDesc.NumberOfStructures - 1
                    If objWaferDesc.GetWaferStructure(i, "").StrName = tmpWS.ParentStructure Then
                        tmpWS = objWaferDesc.GetWaferStructure(i, "")
                        ParentRefColOffset = ParentRefColOffset + tmpWS.ColRefOffset
                        ParentRefRowOffset = ParentRefRowOffset + tmpWS.RowRefOffset
                        Exit For
                    End If
                Next

            End While
            ' Example: WCenter.X 1000, RefDieXOffs 100, image X 567.8 and ancestor column offsets
            ' 200 give 1000 - 100 - 567.8 - 200 = 132.2.
            CurWS.ColRefOffset = WPosX - RefXDieImgPos - ParentRefColOffset
            CurWS.RowRefOffset = WPosY - RefYDieImgPos - ParentRefRowOffset
            txtRefXPos.Text = CStr(CurWS.ColRefOffset)
            txtRefYPos.Text = CStr(CurWS.RowRefOffset)
            ShowWafPos()
        Catch exc As Exception
            ExceptionHandler("cmdCalculateRefXYPos", exc, ErrModId)
        End Try
    End Sub

    Private Sub cmdRemoveBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveBlock.Click
        Try

            ' Removes the block whose tree key is the selected node's name.
            objWaferDesc.RemoveWFStructure(0, tvWFBlocks.SelectedNode.Name)

            objWaferDesc.UpdateWGridsHS()
            RefreshTVNodes()
            ' Selects the first remaining node; with no nodes left, Nodes(0) throws and the
            ' handler reports it.
            tvWFBlocks.SelectedNode = tvWFBlocks.Nodes(0)
        Catch ex As Exception

            ExceptionHandler("cmdRemoveBlock_Click", ex, ErrModId)
        End Try
    End Sub

    Private Sub cmdRemoveMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveMap.Click

        ' Deletes the map named in the combo text, then reloads the combo list.
        objWaferDesc.DeleteWholeMap(cmbMapNumber.Text)
        RefreshMapCombo(cmbMapNumber)

    End Sub
    Private Sub cmbMapNumber_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMapNumber.SelectedIndexChanged
        Dim ind As Integer
        Dim selectedMapNumber As Int16

        ' Maps the chosen map name to its map number through MapCrossRefXAR.
        ind = objWaferDesc.MapCrossRefXAR.FindIndex(Function(MapInfo As clsWaferDesc.clsWaferMapItem) MapInfo.MapName = cmbMapNumber.Text)

        selectedMapNumber = objWaferDesc.MapCrossRefXAR.Item(ind).MapNumber

        ' Selecting the map already in use does nothing; otherwise the optional store runs while
        ' objTester still holds the old number, and only then is the number switched and the new
        ' map restored.
        If selectedMapNumber <> objTester.WaferMapNumber Then
            If (gUserMSGBox("Do you wish to store the old map first?", MsgBoxStyle.YesNo, "SolbeZa") = MsgBoxResult.Yes) Then
                objWaferDesc.StoreParameters(-1)
            End If
            objTester.WaferMapNumber = selectedMapNumber
            objWaferDesc.RestoreParameters(-1)
        End If
    End Sub
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click, cmdSave2.Click
        ' Stores and immediately restores, so the objects in memory match what was just written.
        objWaferDesc.StoreParameters(-1)
        objWaferDesc.RestoreParameters(-1)
    End Sub
    Private Sub cmdSetRefDieOffs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetRefDieOffs.Click
        Dim RefXMotPos, RefYMotPos As Integer

        objWaferDesc.RefDieXOffs = 0 * RefXMotPos
        objWaferDesc.RefDieYOffs = 0 * RefYMotPos
        txtRefDieXOffs.Text = CStr(objWaferDesc.RefDieXOffs)
        txtRefDieYOffs.Text = CStr(objWaferDesc.RefDieYOffs)

        ' Pending prober service requests are handled before setFeducial is called.
        objProber.HandleUnproccessedSRQs()
        objProber.setFeducial()
    End Sub
    Private Sub frmWaferDescription_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim GrphLoc As New Point


        Try
            ' Lays out the form from objWaferDesc. File mode also lists the stored dies below a
            ' "NAME,XLOC,YLOC" header row.
            Me.Width = 577
            Me.Text = "Wafer Setup - " & objWaferDesc.SetupName
            txtOperatorDesc.Text = objWaferDesc.OperatorDescription
            txtWaferSN.Text = objWaferDesc.WaferSNModule
            txtWaferSize.Text = CStr(objWaferDesc.WaferDiameter)
            ' Setting Checked below may raise CheckedChanged, which writes the same
            ' LoadMapFromFile value back and reapplies the same layout.
            cmbProdOrder.SelectedIndex = objWaferDesc.ProductionOrder
            txtRefDieXOffs.Text = CStr(objWaferDesc.RefDieXOffs)
            txtRefDieYOffs.Text = CStr(objWaferDesc.RefDieYOffs)
            ChkBoxLoadMapFromFile.Checked = objWaferDesc.LoadMapFromFile
            GrphLoc.X = 6
            GrphLoc.Y = 109
            ' Both group boxes share one location; only the one for the current mode is shown.
            If Not objWaferDesc.LoadMapFromFile Then
                GrpBxWaferMap.Visible = True
                GrpBxLoadFromFile.Visible = False
                GrpBxWaferMap.Location = GrphLoc
            Else
                GrpBxWaferMap.Visible = False
                GrpBxLoadFromFile.Visible = True
                GrpBxLoadFromFile.Location = GrphLoc
                If objWaferDesc.MapFileList.Count <> 0 Then
                    GrpBxDie2.Text = "Reference Die : " & objWaferDesc.lnRefDieName
                    TxtBxRefDieXLoc.Text = CStr(objWaferDesc.lnRefDieXLoc)
                    TxtBxRefDieYLoc.Text = CStr(objWaferDesc.lnRefDieYLoc)
                    TxtBxRefDieXoffset.Text = CStr(objWaferDesc.lnRefDieXOffs)
                    TxtBxRefDieYoffset.Text = CStr(objWaferDesc.lnRefDieYOffs)

                    TxtBxRotateXY.Text = CStr(objWaferDesc.lnRefDieAngle)
                    LstBxDieData.Items.Clear()

                    LstBxDieData.Items.Add("NAME,XLOC,YLOC")
                    For i As Single = 0 To objWaferDesc.MapFileList.Count - 1
                        LstBxDieData.Items.Add(objWaferDesc.MapFileList.Item(i).Id & "," & objWaferDesc.MapFileList.Item(i).XLoc & "," & objWaferDesc.MapFileList.Item(i).YLoc)

                    Next
                End If
            End If

            RefreshMapCombo(cmbMapNumber)
            RefreshTVNodes()
            ' An empty tree is reported, not selected; otherwise selecting node 0 shows its fields
            ' through AfterSelect.
            If tvWFBlocks.Nodes.Count = 0 Then
                gUserMSGBox("Your wafer map does not contain any blocks", MsgBoxStyle.OkOnly, "SolbeZa")
            Else
                tvWFBlocks.SelectedNode = tvWFBlocks.Nodes(0)
            End If
        Catch ex As Exception
            ExceptionHandler("Load", ex, ErrModId)
        End Try

    End Sub
    Private Sub cmdAddMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddMap.Click
        Dim NewMapName As String = InputBox("Please Enter the Map Name")

        Dim max As Short
        If NewMapName <> "" Then

            ' Map names must be unique; a duplicate name is refused before any number is taken.
            If objWaferDesc.MapCrossRefXAR.Exists(Function(FMapInfo As clsWaferDesc.clsWaferMapItem)
                                                      Return FMapInfo.MapName = NewMapName
                                                  End Function) Then
                Call gUserMSGBox("The map with this name already exists. Please try again.", MsgBoxStyle.OkOnly, "SolbeZa")
            Else
                Dim NewMapNum As Int16

                max = objWaferDesc.MapCrossRefXAR.Count
                ' Takes the lowest free map number from 1 to 32. For example, with 1, 2 and 4 used
                ' it picks 3. If all 32 are used, the For loop leaves NewMapNum at 33 and no map is
                ' added.
                For NewMapNum = 1 To 32

                    If Not objWaferDesc.MapCrossRefXAR.Exists(Function(FMapInfo As clsWaferDesc.clsWaferMapItem)
                                                                  Return FMapInfo.MapNumber = NewMapNum
                                                              End Function) Then
                        Exit For
                    End If
                Next
                If NewMapNum > 32 Then
                    Call gUserMSGBox("All 32 map numbers are in use. Please remove a map first.", MsgBoxStyle.OkOnly, "SolbeZa")
                    Exit Sub
                End If
                objWaferDesc.MapCrossRefXAR.Add(New clsWaferDesc.clsWaferMapItem() With {.MapName = NewMapName, .MapNumber = NewMapNum})
                ' The new map becomes the current one before StoreParameters, so the store writes
                ' under the new number.
                objTester.WaferMapNumber = NewMapNum
                objWaferDesc.StoreParameters(-1)
                RefreshMapCombo(cmbMapNumber)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the tree in repeated passes because a child can come before its parent in structure
    ''' order. Example: with A (parent B) at index 0 and root B at index 1, pass one adds only B and
    ''' pass two adds A under B.
    ''' </summary>
    Private Sub RefreshTVNodes()
        Dim i As Int16
        Dim tmpWS As clsBlockInfo
        Dim ProcessedChildren As New List(Of String)
        Try
            ' Resets the edited block to structure 0; callers that need the old CurWS must read it
            ' first.
            CurWS = objWaferDesc.GetWaferStructure(0, "")
            tvWFBlocks.Nodes.Clear()
            Do
                For i = 0 To objWaferDesc.NumberOfStructures - 1
                    tmpWS = objWaferDesc.GetWaferStructure(i, "")
                    ' ProcessedChildren keeps each block from being added twice across passes and
                    ' marks which parents are already in the tree.
                    If Not ProcessedChildren.Contains(tmpWS.StrName) Then 'tests that this node hasnt been added already
                        If tmpWS.ParentStructure = "" Then
                            tvWFBlocks.Nodes.Add(tmpWS.StrName, tmpWS.StrName).EnsureVisible()
                            ProcessedChildren.Add(tmpWS.StrName)
                        ElseIf ProcessedChildren.Contains(tmpWS.ParentStructure) Then
                            'THis tests to make sure the parent node has been added allready 
                            LookupNodeRec(tvWFBlocks.Nodes, tmpWS.ParentStructure).Nodes.Add(tmpWS.StrName, tmpWS.StrName)
                            ProcessedChildren.Add(tmpWS.StrName)
                        End If
                    End If
                Next
            Loop Until ProcessedChildren.Count >= objWaferDesc.NumberOfStructures
        Catch ex As Exception
            ExceptionHandler("RefreshTVNodes", ex, ErrModId)
        End Try
    End Sub

#End Region
#Region "Control Events"


    ''' <summary>
    ''' Accepts a tree label edit only if RenameBlock succeeds; otherwise the edit is cancelled and
    ''' the name box is reset to the unchanged name.
    ''' </summary>
    Private Sub tvWFBlocks_AfterLabelEdit(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvWFBlocks.AfterLabelEdit
        Dim Cancel As Boolean = eventArgs.CancelEdit
        If RenameBlock(eventArgs.Label) = False Then
            txtBlockName.Text = CurWS.StrName
            eventArgs.CancelEdit = True
        End If

    End Sub
    Private Sub tvWFBlocks_NodeClick(ByVal eventSender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvWFBlocks.NodeMouseClick

        ' Acts only on a left click on the node that is already selected; selection changes are
        ' handled by AfterSelect.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Node Is tvWFBlocks.SelectedNode Then

            ShowNode(tvWFBlocks.SelectedNode.Name)

        End If
    End Sub

    ''' <summary>
    ''' Enter runs the same commit as leaving the box; every KeyUp handler below follows this
    ''' pattern.
    ''' </summary>
    Private Sub txtBlockName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtBlockName.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtBlockName_Leave(txtBlockName, New System.EventArgs())
        End If

    End Sub
    Private Sub txtBlockName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBlockName.Leave
        RenameBlock(txtBlockName.Text)
        txtBlockName.Text = CurWS.StrName
    End Sub
    ''' <summary>
    ''' Returns False and changes nothing if the name is unchanged, numeric, or already taken
    ''' (lookup by name returns Nothing when free). Otherwise it renames the block and its tree node
    ''' and repoints the children.
    ''' </summary>
    Private Function RenameBlock(ByRef newName As String) As Boolean
        'Name the new name and return true if successfull
        Dim tmpWS As clsBlockInfo
        Dim i As Int16
        Dim OldName As String

        ' The old name is kept so children can be matched after CurWS is renamed.
        OldName = CurWS.StrName
        If CurWS.StrName = newName Then Return False

        If IsNumeric(newName) Then
            Call gUserMSGBox("can not be a number", MsgBoxStyle.OkOnly, "SolbeZa")
            Return False
        End If

        If objWaferDesc.GetWaferStructure(0, newName) Is Nothing Then
            ' The node is looked up by the old name when the With starts, before CurWS.StrName
            ' changes below.
            With LookupNodeRec(tvWFBlocks.Nodes, CurWS.StrName)
                CurWS.StrName = newName
                .Text = CurWS.StrName
                .Name = CurWS.StrName
            End With


            ' Example: renaming "A" to "B" sets ParentStructure "B" on every block whose parent
            ' was "A", so the tree and the offset walks still find the parent.
            For i = 0 To objWaferDesc.NumberOfStructures - 1
                tmpWS = objWaferDesc.GetWaferStructure(i, "")
                If tmpWS.ParentStructure = OldName Then
                    tmpWS.ParentStructure = newName
                End If
            Next i

            Return True
        Else
            Return False ' the block name exist so we cant rename 
        End If
    End Function
    Private Sub txtColor_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtColor.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtColor_Leave(txtColor, New System.EventArgs())
        End If

    End Sub
    Private Sub txtColor_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtColor.Leave
        Try
            ' Parses hexadecimal text, for example "FF00" gives 65280, matching the Hex() text
            ' ShowNode shows; bad text is reported and the colour stays unchanged.
            CurWS.StrColor = Integer.Parse(txtColor.Text, Globalization.NumberStyles.HexNumber)
        Catch ex As Exception
            ExceptionHandler("txtColor_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtComment_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtComment.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtComment_Leave(txtComment, New System.EventArgs())
        End If

    End Sub
    Private Sub txtComment_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.Leave

        ' Stored without checks; any text is accepted.
        CurWS.StrComment = txtComment.Text

    End Sub
    Private Sub txtOperatorDesc_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtOperatorDesc.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtOperatorDesc_Leave(txtOperatorDesc, New System.EventArgs())
        End If

    End Sub
    Private Sub txtOperatorDesc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOperatorDesc.Leave
        Try

            ' Sets the description on the shared setup object rather than on the block.
            objWaferDesc.OperatorDescription = txtOperatorDesc.Text

        Catch ex As Exception

            ExceptionHandler("txtOperatorDesc_LostFocus", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtPrefix_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPrefix.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtPrefix_Leave(txtPrefix, New System.EventArgs())
        End If
    End Sub
    Private Sub txtPrefix_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPrefix.Leave

        ' The prefix belongs to the edited block only.
        CurWS.Prefix = txtPrefix.Text

    End Sub
    Private Sub txtRefDieXOffs_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRefDieXOffs.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtRefDieXOffs_Leave(txtRefDieXOffs, New System.EventArgs())
        End If

    End Sub
    Private Sub txtRefDieXOffs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefDieXOffs.Leave
        Try
            ' CSng throws on non-numeric text; the handler reports it and keeps the old offset.
            objWaferDesc.RefDieXOffs = CSng(txtRefDieXOffs.Text)
        Catch ex As Exception
            ExceptionHandler("txtRefDieXOffs_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtRefDieYOffs_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRefDieYOffs.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtRefDieYOffs_Leave(txtRefDieYOffs, New System.EventArgs())
        End If
    End Sub
    Private Sub txtRefDieYOffs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefDieYOffs.Leave
        Try
            objWaferDesc.RefDieYOffs = CSng(txtRefDieYOffs.Text)
        Catch ex As Exception
            ExceptionHandler("txtRefDieYOffs_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtRefX_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRefX.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtRefX_Leave(txtRefX, New System.EventArgs())
        End If

    End Sub
    Private Sub txtRefX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefX.Leave
        Try
            ' CShort throws on text that is not a whole number in the Short range, for example
            ' "40000"; the value is then left unchanged.
            CurWS.ColRef = CShort(txtRefX.Text)
        Catch ex As Exception
            ExceptionHandler("txtRefX_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtRefXPos_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRefXPos.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtRefXPos_Leave(txtRefXPos, New System.EventArgs())
        End If

    End Sub
    Private Sub txtRefXPos_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefXPos.Leave
        Try
            ' A typed offset bypasses the prober calculation and is redrawn at once.
            CurWS.ColRefOffset = Single.Parse(txtRefXPos.Text)
            ShowWafPos()
        Catch ex As Exception
            ExceptionHandler("txtRefXPos_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtRefY_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRefY.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtRefY_Leave(txtRefY, New System.EventArgs())
        End If
    End Sub
    Private Sub txtRefY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefY.Leave
        Try
            ' Short.Parse rejects decimals such as "2.5", so the row reference keeps its old
            ' value.
            CurWS.RowRef = Short.Parse(txtRefY.Text)
        Catch ex As Exception
            ExceptionHandler("txtRefY_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtRefYPos_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRefYPos.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtRefYPos_Leave(txtRefYPos, New System.EventArgs())
        End If

    End Sub
    Private Sub txtRefYPos_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefYPos.Leave
        Try
            ' Same as the column offset: stored as typed, then redrawn.
            CurWS.RowRefOffset = Single.Parse(txtRefYPos.Text)
            ShowWafPos()
        Catch ex As Exception
            ExceptionHandler("txtRefYPos_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtWaferSize_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtWaferSize.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtWaferSize_Leave(txtWaferSize, New System.EventArgs())
        End If

    End Sub
    Private Sub txtWaferSize_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWaferSize.Leave
        Try
            ' A diameter of 0 makes diaFactor infinite in ShowWafPos; the resulting conversion
            ' error is caught here.
            objWaferDesc.WaferDiameter = CSng(txtWaferSize.Text)
            ShowWafPos()
        Catch ex As Exception
            ExceptionHandler("txtWaferSize_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtWaferSN_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtWaferSN.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtWaferSN_Leave(txtWaferSN, New System.EventArgs())
        End If
    End Sub
    Private Sub txtWaferSN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWaferSN.Leave
        Try

            objWaferDesc.WaferSNModule = txtWaferSN.Text
            ' Reads the serial number back so the box shows whatever value the property kept.
            txtWaferSN.Text = objWaferDesc.WaferSNModule
        Catch ex As Exception

            ExceptionHandler("txtWaferSN_LostFocus", ex, ErrModId)
        End Try
    End Sub

#End Region


#Region " Sub Rountines and Functions "

    ''' <summary>
    ''' Loads the named block into CurWS and all block fields; an unknown key returns early and
    ''' leaves CurWS and the fields as they were.
    ''' </summary>
    Private Sub ShowNode(ByRef nodeKey As String)
        Dim tmpWS As clsBlockInfo

        Try

            tmpWS = objWaferDesc.GetWaferStructure(0, nodeKey)
            If Not tmpWS Is Nothing Then
                CurWS = tmpWS
            Else
                Exit Sub
            End If
            txtBlockName.Text = CurWS.StrName
            lblParent.Text = CurWS.ParentStructure
            txtComment.Text = CurWS.StrComment
            txtPrefix.Text = CurWS.Prefix
            ' Colour is shown in hexadecimal to match the parser in txtColor_Leave.
            txtColor.Text = Hex(CurWS.StrColor)
            txtXDies.Text = CStr(CurWS.Columns)
            txtYDies.Text = CStr(CurWS.Rows)
            txtXPitch.Text = CStr(CurWS.ColPitch)
            txtYPitch.Text = CStr(CurWS.RowPitch)

            txtRefX.Text = CStr(CurWS.ColRef)
            txtRefY.Text = CStr(CurWS.RowRef)
            txtRefXPos.Text = CStr(CurWS.ColRefOffset)
            txtRefYPos.Text = CStr(CurWS.RowRefOffset)
            ShowWafPos()
        Catch ex As Exception

            ExceptionHandler("ShowNode", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Places and sizes the reference block shape over the wafer outline, using the tree shapes or
    ''' the file-mode shapes to match the current mode.
    ''' </summary>
    Private Sub ShowWafPos()
        Dim diaFactor As Single
        Dim tmpWS As clsBlockInfo
        Dim i As Int16
        Dim RefBlock As New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim Wafer As New Microsoft.VisualBasic.PowerPacks.OvalShape
        Dim TmpX0, TmpY0 As Single


        If Not objWaferDesc.LoadMapFromFile Then
            RefBlock = shpRefBlock
            Wafer = shpWafer
        Else
            RefBlock = shpRefBlock2
            Wafer = shpWafer2
        End If
        ' Display pixels per unit of position; for example a 200-pixel wafer shape and a diameter
        ' of 100 give 200 / 100000 = 0.002.
        diaFactor = Wafer.Width / (objWaferDesc.WaferDiameter * 1000)


        ' Pitch scaled by diaFactor sets the shape size, at least 25 pixels each way; with a
        ' factor of 0.002 a 5000 pitch gives 10 and is raised to 25.
        RefBlock.Width = CInt(Math.Abs(CurWS.ColPitch * diaFactor))
        RefBlock.Height = CInt(Math.Abs(CurWS.RowPitch * diaFactor))
        If RefBlock.Width < 25 Then RefBlock.Width = 25
        If RefBlock.Height < 25 Then RefBlock.Height = 25
        If Not objWaferDesc.LoadMapFromFile Then
            TmpX0 = CurWS.ColRefOffset
            TmpY0 = CurWS.RowRefOffset
            tmpWS = CurWS
            ' Adds each ancestor's offset less half its pitch, so nested offsets resolve to a
            ' position measured from the wafer centre.
            While tmpWS.ParentStructure <> "" 'Stop when ever the parent is nothing
                ' Find the block for the structure name
                For i = 0 To objWaferDesc.NumberOfStructures - 1
                    If objWaferDesc.GetWaferStructure(i, "").StrName = tmpWS.ParentStructure Then
                        tmpWS = objWaferDesc.GetWaferStructure(i, "")
                        TmpX0 = TmpX0 + tmpWS.ColRefOffset - tmpWS.ColPitch / 2
                        TmpY0 = TmpY0 + tmpWS.RowRefOffset - tmpWS.RowPitch / 2
                        Exit For
                    End If
                Next
            End While

            ' Moves from the block's centre to its top-left corner. Example: offset 1000, pitch
            ' 400, no parent and factor 0.002 gives 800 * 0.002 = 1.6 pixels right of centre.
            TmpX0 = TmpX0 - Math.Abs(CurWS.ColPitch / 2)
            TmpY0 = TmpY0 - Math.Abs(CurWS.RowPitch / 2)
            RefBlock.Top = CInt(Wafer.Top + Wafer.Height / 2 + (TmpY0 * diaFactor))
            RefBlock.Left = CInt(Wafer.Left + Wafer.Width / 2 + (TmpX0 * diaFactor))
        Else

            ' File mode only reads the selected list row and the offset boxes, and only when a row
            ' is selected.
            If LstBxDieData.Items.Count <> 0 AndAlso LstBxDieData.SelectedItems.Count <> 0 Then
                Dim DieData() As String = Split(LstBxDieData.SelectedItem.ToString, ",")
                TmpX0 = CSng(TxtBxRefDieXoffset.Text)
                TmpY0 = CSng(TxtBxRefDieYoffset.Text)

            End If
        End If
    End Sub
    Private Sub txtXDies_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtXDies.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtXDies_Leave(txtXDies, New System.EventArgs())
        End If
    End Sub
    Private Sub txtXDies_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXDies.Leave
        Try
            ' Columns must be a whole Short; other text is reported and ignored.
            CurWS.Columns = Short.Parse(txtXDies.Text)
        Catch ex As Exception
            ExceptionHandler("txtXDies_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtXPitch_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtXPitch.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode


        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtXPitch_Leave(txtXPitch, New System.EventArgs())
        End If
    End Sub
    Private Sub txtXPitch_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXPitch.Leave
        Try
            ' Pitch changes the drawn block size, so the display is refreshed.
            CurWS.ColPitch = Single.Parse(txtXPitch.Text)
            ShowWafPos()
        Catch ex As Exception
            ExceptionHandler("txtXPitch_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtYDies_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtYDies.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtYDies_Leave(txtYDies, New System.EventArgs())
        End If
    End Sub
    Private Sub txtYDies_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYDies.Leave
        Try
            ' Rows must be a whole Short, like columns.
            CurWS.Rows = Short.Parse(txtYDies.Text)
        Catch ex As Exception
            ExceptionHandler("txtYDies_Leave", ex, ErrModId)
        End Try
    End Sub
    Private Sub txtYPitch_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtYPitch.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            Call txtYPitch_Leave(txtYPitch, New System.EventArgs())
        End If
    End Sub
    Private Sub txtYPitch_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYPitch.Leave
        Try
            CurWS.RowPitch = Single.Parse(txtYPitch.Text)
            ' Writes the parsed value back so the box shows the normalised number.
            txtYPitch.Text = CStr(CurWS.RowPitch)
            ShowWafPos()
        Catch ex As Exception
            ExceptionHandler("txtYPitch_Leave", ex, ErrModId)
        End Try
    End Sub
#End Region

    Private Sub tvWFBlocks_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvWFBlocks.AfterSelect
        ' SelectedNode is Nothing after the tree is cleared, so it is checked before use.
        If tvWFBlocks.SelectedNode IsNot Nothing Then
            ShowNode(tvWFBlocks.SelectedNode.Name)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the layout switch in the Load handler and records the mode so ShowWafPos and the
    ''' build use the matching path.
    ''' </summary>
    Private Sub ChkBoxLoadMapFromFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkBoxLoadMapFromFile.CheckedChanged
        Dim GrphLoc As New Point
        GrphLoc.X = 6
        GrphLoc.Y = 109
        objWaferDesc.LoadMapFromFile = ChkBoxLoadMapFromFile.Checked


        If Not objWaferDesc.LoadMapFromFile Then
            GrpBxWaferMap.Visible = True
            GrpBxLoadFromFile.Visible = False
            GrpBxWaferMap.Location = GrphLoc
        Else
            GrpBxWaferMap.Visible = False
            GrpBxLoadFromFile.Visible = True
            GrpBxLoadFromFile.Location = GrphLoc
        End If

    End Sub

    Private Sub BtnLoadMapFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoadMapFromFile.Click
        Dim [OF] As New System.Windows.Forms.OpenFileDialog()
        [OF].RestoreDirectory = False
        [OF].RestoreDirectory = False
        [OF].Title = "Open"
        [OF].Filter = "Wafer Type Files (*txt)|*.txt"
        [OF].ShowDialog()
        ' Cancelling the dialog leaves FileName empty, so nothing is loaded.
        If Not Len([OF].FileName) = 0 Then
            DieFile = [OF].FileName
            Label2.Text = "Die File Name : " & DieFile
            LoadDieFile(DieFile)
        End If
        [OF] = Nothing
    End Sub
    ''' <summary>
    ''' Reads a die file into strdata and the list box, clearing both first. A REFDIE line is
    ''' followed by three "key:value" lines for name, X and Y, and data rows follow the DIESTOTEST
    ''' line. The angle in TxtBxRotateXY at load time rotates every point, so it must be set before
    ''' loading.
    ''' </summary>
    Public Sub LoadDieFile(ByVal StrFileName As String)
        Dim line As String = Nothing
        Dim objReader As StreamReader
        objReader = File.OpenText(StrFileName)
        Dim dataln As Boolean = False
        Dim arr As Object = Nothing
        Dim dieEntry As clsWaferDesc.MapFList
        Dim CalcDist As Single = 0
        Dim CalcAngle As Single = 0
        Dim RotateAngle As Single = 0

        LstBxDieData.Items.Clear()
        strdata.Clear()

        Try
            While Not objReader.EndOfStream
                line = objReader.ReadLine
                If line.Contains("REFDIE") Then
                    ' Only the text after the first colon is used; for example "NAME:D12" gives
                    ' "D12". A line with no colon throws.
                    arr = Split(objReader.ReadLine, ":")
                    Dim REFNAME As String = arr(1).ToString
                    GrpBxDie2.Text = "Reference Die : " & arr(1).ToString
                    arr = Split(objReader.ReadLine, ":")
                    TxtBxRefDieXLoc.Text = arr(1).ToString
                    RefXDieLoc = CSng(arr(1).ToString)
                    arr = Split(objReader.ReadLine, ":")
                    TxtBxRefDieYLoc.Text = arr(1).ToString
                    RefYDieLoc = CSng(arr(1).ToString)
                    objWaferDesc.lnRefDieXLoc = CSng(TxtBxRefDieXLoc.Text)
                    objWaferDesc.lnRefDieYLoc = CSng(TxtBxRefDieYLoc.Text)
                    objWaferDesc.lnRefDieName = REFNAME
                    '*****************************************************************************************************************
                    'Rotate the reference die XY values
                    ' A reference die at the origin stays there, and has no angle to rotate.
                    If TxtBxRotateXY.Text <> 0 And (RefXDieLoc <> 0 Or RefYDieLoc <> 0) Then
                        RotateAngle = CSng(TxtBxRotateXY.Text) * Math.PI / 180 ' converted to radians

                        ' Converts to polar form; Atan covers only -90 to 90 degrees, so the
                        ' quadrant is fixed below. With X = 0 the division gives an infinity and
                        ' Atan returns plus or minus 90 degrees.
                        CalcDist = Math.Sqrt(TxtBxRefDieXLoc.Text ^ 2 + TxtBxRefDieYLoc.Text ^ 2)    ' Calculated the distance
                        CalcAngle = Math.Atan(TxtBxRefDieYLoc.Text / TxtBxRefDieXLoc.Text)  ' calculated the angle
                        ' Example: (-1, 1) gives Atan(-1) = -45 degrees plus 180 = 135 degrees;
                        ' (1, -1) gives -45 plus 360 = 315 degrees.
                        If TxtBxRefDieXLoc.Text < 0 Then                                             ' If x is negative then you add 180 degrees
                            CalcAngle = CalcAngle + Math.PI
                        ElseIf TxtBxRefDieYLoc.Text < 0 Then
                            CalcAngle = CalcAngle + (2 * Math.PI) '360 degrees in radians
                        End If

                        CalcAngle = CalcAngle + RotateAngle     ' Rotate by inputed angle
                        ' Example: (10, 0) rotated by 90 degrees gives distance 10 and angle 90,
                        ' so X becomes about 0 and Y 10.
                        TxtBxRefDieXLoc.Text = CalcDist * Math.Cos(CalcAngle)
                        TxtBxRefDieYLoc.Text = CalcDist * Math.Sin(CalcAngle)
                        objWaferDesc.lnRefDieXLoc = CSng(TxtBxRefDieXLoc.Text)
                        objWaferDesc.lnRefDieYLoc = CSng(TxtBxRefDieYLoc.Text)
                    End If
                    '*****************************************************************************************************************
                End If

                If line.Contains("DIESTOTEST") Then
                    dataln = True
                    ' The DIESTOTEST marker line is never parsed. The line after it is read here and
                    ' handled as the first data row in this same pass. Every later line must be
                    ' "Id,X,Y" or blank.
                    line = objReader.ReadLine
                End If

                If dataln = True And line <> "" Then
                    ' Data rows are "Id,X,Y"; a row with fewer than three fields throws, ending
                    ' the load with the rows read so far.
                    arr = Split(line, ",")
                    dieEntry = New clsWaferDesc.MapFList()
                    dieEntry.Id = arr(0).ToString
                    dieEntry.XLoc = arr(1).ToString
                    dieEntry.YLoc = arr(2).ToString
                    '*****************************************************************************************************************
                    'Rotate the die XY values
                    ' A die at the origin stays there, and has no angle to rotate.
                    If Not TxtBxRotateXY.Text = 0 And IsNumeric(dieEntry.XLoc) = True AndAlso (dieEntry.XLoc <> 0 Or dieEntry.YLoc <> 0) Then
                        RotateAngle = CSng(TxtBxRotateXY.Text) * Math.PI / 180 ' converted to radians

                        CalcDist = Math.Sqrt(dieEntry.XLoc ^ 2 + dieEntry.YLoc ^ 2)    ' Calculated the distance
                        CalcAngle = Math.Atan(dieEntry.YLoc / dieEntry.XLoc)  ' calculated the angle
                        If dieEntry.XLoc < 0 Then                                             ' If x is negative then you add 180 degrees
                            CalcAngle = CalcAngle + Math.PI
                        ElseIf dieEntry.YLoc < 0 Then
                            CalcAngle = CalcAngle + (2 * Math.PI) '360 degrees in radians
                        End If

                        CalcAngle = CalcAngle + RotateAngle     ' Rotate by inputed angle
                        dieEntry.XLoc = CalcDist * Math.Cos(CalcAngle)
                        dieEntry.YLoc = CalcDist * Math.Sin(CalcAngle)
                    End If
                    '*****************************************************************************************************************
                    If IsNumeric(dieEntry.XLoc) = True Then
                        strdata.Add(dieEntry)
                    End If
                    LstBxDieData.Items.Add(dieEntry.Id & "," & dieEntry.XLoc & "," & dieEntry.YLoc)

                End If

            End While
        Finally
            ' A line that does not parse still closes the file.
            objReader.Close()
        End Try
        objReader = Nothing
    End Sub

    ''' <summary>
    ''' Makes the selected list row the reference die, updating the boxes, the public reference
    ''' fields and objWaferDesc.
    ''' </summary>
    Private Sub BtnChangeRefDie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeRefDie.Click
        If LstBxDieData.Items.Count = 0 Then
            MessageBox.Show("Load a File First", "Error In Setting RefDie", MessageBoxButtons.OK)
        Else
            ' Entry 0 is the "NAME,XLOC,YLOC" header row, which is no die.
            If LstBxDieData.SelectedIndex > 0 AndAlso LstBxDieData.SelectedItem.ToString <> "" Then
                Dim Arr() As String = Split(LstBxDieData.SelectedItem.ToString, ",")
                GrpBxDie2.Text = "Reference Die : " & Arr(0).ToString
                TxtBxRefDieXLoc.Text = Arr(1).ToString
                TxtBxRefDieYLoc.Text = Arr(2).ToString
                RefXDieLoc = CSng(Arr(1).ToString)
                RefYDieLoc = CSng(Arr(2).ToString)
                objWaferDesc.lnRefDieXLoc = CSng(TxtBxRefDieXLoc.Text)
                objWaferDesc.lnRefDieYLoc = CSng(TxtBxRefDieYLoc.Text)
                objWaferDesc.lnRefDieName = Arr(0).ToString
                ' Row reference is the list index less one for the header; for example list index
                ' 5 gives row 4.
                objWaferDesc.Blocks(0).About.RowRef = CShort(LstBxDieData.SelectedIndex - 1)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the prober position the same way as cmdCalculateRefXYPos, but stores image position
    ''' minus prober position, the opposite sign.
    ''' </summary>
    Private Sub BtnGetDieOffsets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetDieOffsets.Click
        Dim WPosX, WPosY, RefXDieImgPos, RefYDieImgPos As Single

        Try
            IBWrite("R" & objProber.EOString) ' Get reference die information 
            Dim ProbCoord() As String = Split(ProcessStringStripLeftnRight(IBRead(-1, False), "R", objProber.EOString), "X")

            RefYDieImgPos = CSng(Mid(ProbCoord(0), 2, Len(ProbCoord(0)) - 1)) / 10
            RefXDieImgPos = CSng(ProbCoord(1)) / 10
            WPosX = objProber.WCenter.X - objWaferDesc.RefDieXOffs  ' Prober Center Position (microns) - reference die offset
            WPosY = objProber.WCenter.Y - objWaferDesc.RefDieYOffs  ' Prober Center Position (microns) - reference die offset

            ' Example: image X 567.8 with WCenter.X 1000 and RefDieXOffs 100 gives 567.8 - 900 =
            ' -332.2.
            TxtBxRefDieXoffset.Text = CStr(RefXDieImgPos - WPosX)
            TxtBxRefDieYoffset.Text = CStr(RefYDieImgPos - WPosY)
            ' The same offset goes to block 0 and to the ln fields so both the build and the saved
            ' setup see it.
            objWaferDesc.Blocks(0).About.ColRefOffset = RefXDieImgPos - WPosX
            objWaferDesc.Blocks(0).About.RowRefOffset = RefYDieImgPos - WPosY
            objWaferDesc.lnRefDieXOffs = RefXDieImgPos - WPosX
            objWaferDesc.lnRefDieYOffs = RefYDieImgPos - WPosY
        Catch ex As Exception
            ExceptionHandler("BtnGetDieOffsets_Click", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the loaded die list into a one-block map and builds and stores it through the same
    ''' sequence as cmdBuildWaferSetup.
    ''' </summary>
    Private Sub BtnBuildMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBuildMap.Click

        Dim i As Single


        For i = 0 To objWaferDesc.NumberOfStructures ' Delete all blocks except the first one - reinitilized for this use
            objWaferDesc.RemoveWFStructure(CShort(i), "")
        Next

        objWaferDesc.MapFileList = strdata ' mapping the input data set to the class data set
        objWaferDesc.Blocks(0).About.ParentStructure = ""  'setting no parent for reference die
        objWaferDesc.Blocks(0).About.Columns = 1           'the column count is set to one for this block -- no columns required
        ' One column with a row per die; for example 50 numeric dies give a 1 by 50 block.
        objWaferDesc.Blocks(0).About.Rows = CShort(strdata.Count) 'setting the rowe count to normal

        ' The grids are updated after block 0 is reshaped and before BuildWaferMap runs.
        objWaferDesc.UpdateWGridsHS()
        'Convert the description oriented parameters to XY locations
        objWaferDesc.BuildWaferMap()
        'Store the Wafer Setup (in text format) and the parameters (for quick retrieval)
        objWaferDesc.StoreParameters(-1)
        'Code to make this permanent
        objWaferDesc.CloseDbase()
        objWaferDesc.SetDBase(objWaferDesc.SetupName)
        'Restore retrieves modified base parameters from the disk
        objWaferDesc.RestoreParameters(-1)
    End Sub

    Private Sub LstBxDieData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstBxDieData.SelectedIndexChanged
        ' Redraws for the newly selected die row.
        ShowWafPos()


    End Sub

    Private Sub TxtBxRefDieXoffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBxRefDieXoffset.Leave
        ' Non-numeric text is ignored, keeping the previous offset without a message.
        If IsNumeric(TxtBxRefDieXoffset.Text) = True Then
            objWaferDesc.lnRefDieXOffs = CSng(TxtBxRefDieXoffset.Text)
        End If
    End Sub

    Private Sub TxtBxRefDieYoffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBxRefDieYoffset.Leave
        If IsNumeric(TxtBxRefDieYoffset.Text) = True Then
            objWaferDesc.lnRefDieYOffs = CSng(TxtBxRefDieYoffset.Text)
        End If
    End Sub

    Private Sub TxtBxRotateXY_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBxRotateXY.Leave
        ' Saves the angle in degrees for later sessions; LoadDieFile reads the box itself, not
        ' this stored value.
        If IsNumeric(TxtBxRotateXY.Text) = True Then
            objWaferDesc.lnRefDieAngle = CSng(TxtBxRotateXY.Text)
        End If
    End Sub
End Class
