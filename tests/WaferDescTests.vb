Imports System.IO
Imports System.Reflection

''' <summary>
''' Wafer setups made as the program makes them: File > New copies the template, Describe Wafer
''' adds structures and builds, the die map edits blocks, Save/Save As/Open go through the file.
''' </summary>
<TestFixture>
Public Class WaferDescTests
    ''' <summary>
    ''' Each test gets its own folder under the temp path, named with the GUID in N format. TearDown
    ''' deletes it with everything in it.
    ''' </summary>
    Private TempDir As String

    <SetUp>
    Public Sub Setup()
        TempDir = Path.Combine(Path.GetTempPath(), "wdt" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(TempDir)
        ' Map 1 is selected before every test, because several tests switch to map 2.
        ModMain.objTester.WaferMapNumber = 1
        ModMain.QST = New Quasi97.Application With {.MsgBoxAnswer = MsgBoxResult.Ok}
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' The setup database is closed before Directory.Delete removes the folder and the setup
        ' files in it.
        ModMain.objWaferDesc.CloseDbase()
        ModMain.QST = Nothing
        Directory.Delete(TempDir, True)
    End Sub

    ''' <summary>
    ''' File > New (copy of the template), then Describe Wafer: its block becomes root "Bar" (2 x 3,
    ''' prefix R), with child "Sl" (2 x 2, prefix S) added, Build Wafer Setup.
    ''' </summary>
    Private Function NewBuiltSetup(ByVal name As String) As clsWaferDesc
        ' The template is copied from the source tree, four folders up from the test output
        ' folder, so every test starts from the same setup.
        Dim file As String = Path.Combine(TempDir, name)
        FileCopy(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../src/Data/wfsetups.mdt"), file)
        Dim w As New clsWaferDesc
        ModMain.objWaferDesc = w
        w.SetDBase(file)
        w.RestoreParameters(-1)
        ' Structure 0 with an empty name is the template's own block, which is renamed and resized
        ' into the 2 x 3 root.
        Dim root = w.GetWaferStructure(0, "")
        root.StrName = "Bar" : root.Prefix = "R" : root.Rows = 2 : root.Columns = 3
        Dim child = w.AddWFStructure
        child.StrName = "Sl" : child.Prefix = "S" : child.Rows = 2 : child.Columns = 2 : child.ParentStructure = "Bar"
        ' The grids are updated before the map is built. The 2 x 3 root with a 2 x 2 child then
        ' gives one root block plus six child blocks.
        w.UpdateWGridsHS()
        w.BuildWaferMap()
        ' The setup is stored, closed, reopened and restored, so the returned object holds what
        ' was read back from the file rather than what was set in memory.
        w.StoreParameters(-1)
        w.CloseDbase()
        w.SetDBase(w.SetupName)
        w.RestoreParameters(-1)
        Return w
    End Function

    ''' <summary>Die Map as the menu opens it, new for the setup now open.</summary>
    Private Function OpenDieMap() As frmWaferSliderMap
        ' The old form is disposed so GShowForm creates a new Die Map, which loads the setup that
        ' is open now.
        ModMain.gFrmWaferSM.Dispose()
        GShowForm(ModMain.gFrmWaferSM, GetType(frmWaferSliderMap))
        Return ModMain.gFrmWaferSM
    End Function

    ''' <summary>
    ''' Saves and closes the setup, starts the add-in as the host does, and has the host open the
    ''' setup by file in the wafer mode given, which starts the run.
    ''' </summary>
    Private Sub StartMechDriverRun(ByVal w As clsWaferDesc, ByVal waferMode As Short)
        Dim ok As Boolean
        ' Storing and closing first lets the host open the file itself. The ok result is not
        ' checked here; the tests check the run's outcomes instead.
        w.StoreParameters(-1)
        w.CloseDbase()
        Dim file As String = w.SetupName
        StartAddIn().OpenMechDriverSetup(file, waferMode, "", ok)
    End Sub

    <Test>
    Public Sub BuildWaferSetup_GivesOneChildBlockPerParentDie()
        Dim w = NewBuiltSetup("b.mdb")
        ' Seven blocks: block 0 is the Bar, and blocks 1 to 6 are one child per Bar die. Block 6
        ' is the last die, (1, 2). Its real name is 0-based "R(1-2)S", and its user name is
        ' 1-based "R(2-3)S".
        Assert.That(w.Blocks.Length, Iz.EqualTo(7))
        Assert.That(w.Blocks(0).About.Children, Iz.EqualTo(1))
        Assert.That(w.Blocks(6).ParentBlock, Iz.SameAs(w.Blocks(0)))
        Assert.That(w.Blocks(6).BlockPt, Iz.EqualTo(New Point(1, 2)))
        Assert.That(w.Blocks(6).BlockName, Iz.EqualTo("R(1-2)S"))
        Assert.That(w.GetUsrBlockFromReal(w.Blocks(6).BlockName), Iz.EqualTo("R(2-3)S"))
        Dim r, c As Short
        ' User row 2, column 1 converts to the 0-based real point (1, 0).
        w.GetRealFromUserSTR("2", "1", r, c, "R(2-3)S")
        Assert.That(New Point(r, c), Iz.EqualTo(New Point(1, 0)))
        ' Removing the parent takes its child with it.
        w.RemoveWFStructure(0, "Bar")
        Assert.That(w.NumberOfStructures, Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub NewSaveSaveAsReopen_KeepsStructuresMapsAndOutcomes()
        Dim w = NewBuiltSetup("a.mdb")
        ' An outcome and a disabled die in block 3 are stored under map 1 by the Save below.
        w.Blocks(3).TestOutcome(New Point(1, 1)) = 4
        w.Blocks(3).DieON(New Point(0, 1)) = False
        w.ProductionOrder = clsWaferDesc.ProdOrder.ColThenRow
        w.StoreParameters(-1) ' Save
        ' Describe Wafer > add map "Alt": the current flags are stored as map 2, then changed.
        w.MapCrossRefXAR.Add(New clsWaferDesc.clsWaferMapItem With {.MapName = "Alt", .MapNumber = 2})
        ModMain.objTester.WaferMapNumber = 2
        w.StoreParameters(-1)
        w.Blocks(3).DieON(New Point(0, 1)) = True
        w.StoreParameters(-1)
        ' Save As
        Dim copy As String = Path.Combine(TempDir, "copy.mdb")
        ' Save As: the setup is closed, the file copied, and the copy opened, restored and stored,
        ' so the maps and outcomes must travel with the file.
        w.CloseDbase()
        FileCopy(w.SetupName, copy)
        w.SetDBase(copy)
        w.RestoreParameters(-1)
        w.StoreParameters(-1)
        w.CloseDbase()
        ' Open
        Dim w2 As New clsWaferDesc
        ModMain.objWaferDesc = w2
        ModMain.objTester.WaferMapNumber = 1
        w2.SetDBase(copy)
        w2.RestoreParameters(-1)
        Assert.That(w2.NumberOfStructures, Iz.EqualTo(2))
        Assert.That(w2.GetWaferStructure(0, "Sl").ParentStructure, Iz.EqualTo("Bar"))
        Assert.That(w2.ProductionOrder, Iz.EqualTo(clsWaferDesc.ProdOrder.ColThenRow))
        Assert.That(w2.MapCrossRefXAR.ConvertAll(Function(m) m.MapName), Iz.EqualTo({"Map1", "Alt"}))
        Assert.That(w2.Blocks(3).TestOutcome(New Point(1, 1)), Iz.EqualTo(4))
        Assert.That(w2.Blocks(3).DieON(New Point(0, 1)), Iz.False)
        ' Switching to map 2 and restoring must show the same die enabled, as map 2 stored it.
        ModMain.objTester.WaferMapNumber = 2
        w2.RestoreParameters(-1)
        Assert.That(w2.Blocks(3).DieON(New Point(0, 1)), Iz.True)
        ' Deleting a map drops its flags: map 2 dies read back as all enabled.
        w2.Blocks(3).DieON(New Point(0, 0)) = False
        w2.StoreParameters(-1)
        w2.DeleteWholeMap("Alt")
        w2.RestoreParameters(-1)
        Assert.That(w2.Blocks(3).DieON(New Point(0, 0)), Iz.True)
        Assert.That(w2.MapCrossRefXAR.Count, Iz.EqualTo(1))
    End Sub

    <Test>
    Public Sub NewSetup_HasABlockAndThenOpensWithoutAnError()
        ' The test runs inside KeepingSettings, so the settings file the add-in may write is put
        ' back afterwards.
        KeepingSettings(
            Sub()
                StartAddIn()
                ' File > New, as the menu does it; then Open.
                Dim file As String = Path.Combine(TempDir, "new.mdb")
                ModMain.objWaferDesc = New clsWaferDesc
                ' Here the template comes from the data folder that the add-in itself uses, not
                ' from the source tree.
                FileCopy(Path.Combine(DataFolder, "wfsetups.mdt"), file)
                ModMain.objWaferDesc.SetDBase(file)
                ModMain.objWaferDesc.RestoreParameters(-1)
                ' Raising Activated lets the main form pick up the new setup. A fresh copy of the
                ' template has exactly one block, and opening generic.mdb must succeed with no
                ' message.
                Raise(ModMain.gfrmMain, "OnActivated", EventArgs.Empty)
                Assert.That(ModMain.objWaferDesc.Blocks.Length, Iz.EqualTo(1))
                Assert.That(ModMain.gfrmMain.OpenWaferSetup(Path.Combine(DataFolder, "generic.mdb")), Iz.True)
                Raise(ModMain.gfrmMain, "OnActivated", EventArgs.Empty)
                Assert.That(Host.Messages, Iz.Empty)
            End Sub)
    End Sub

    <Test>
    Public Sub OpeningAFileThatIsNoSetup_KeepsTheOpenSetup()
        Dim w = NewBuiltSetup("k.mdb")
        Dim bad As String = Path.Combine(TempDir, "notasetup.mdb")
        ' A plain text file stands in for a setup. Opening it must fail with a "not a database"
        ' message, while the open setup keeps its name and its seven blocks.
        File.WriteAllText(bad, "not a wafer setup")
        Assert.That(ModMain.gfrmMain.OpenWaferSetup(bad), Iz.False)
        Assert.That(Host.Messages, Has.Some.Contains("not a database"))
        Assert.That(w.SetupName, Iz.EqualTo(Path.Combine(TempDir, "k.mdb")))
        w.RestoreParameters(-1)
        Assert.That(w.Blocks.Length, Iz.EqualTo(7))
    End Sub

    <Test>
    Public Sub MapStoredBeforeStructureShrank_StillRestores()
        Dim w = NewBuiltSetup("s.mdb")
        ' Map 2 is stored while Sl has 2 rows. The structure then shrinks to 1 row under map 1,
        ' and restoring map 2 must still work and show the new row count.
        w.MapCrossRefXAR.Add(New clsWaferDesc.clsWaferMapItem With {.MapName = "Alt", .MapNumber = 2})
        ModMain.objTester.WaferMapNumber = 2
        w.StoreParameters(-1)
        ModMain.objTester.WaferMapNumber = 1
        w.GetWaferStructure(0, "Sl").Rows = 1
        w.StoreParameters(-1)
        ModMain.objTester.WaferMapNumber = 2
        w.RestoreParameters(-1)
        Assert.That(w.Blocks(1).About.Rows, Iz.EqualTo(1))
    End Sub

    <Test>
    Public Sub MapFromFile_BuildsOneBlockOfTheFileDies()
        Dim w = NewBuiltSetup("f.mdb")
        ' The loop's end bound is evaluated once, at loop start, and each index is passed with an
        ' empty name. The two file dies then fill block 0, reshaped to 1 column by 2 rows.
        w.LoadMapFromFile = True
        ' Build Map, as frmWaferDescription does it: all structures but block 0's go.
        For i As Single = 0 To w.NumberOfStructures
            w.RemoveWFStructure(CShort(i), "")
        Next
        w.MapFileList = New List(Of clsWaferDesc.MapFList) From {
            New clsWaferDesc.MapFList With {.Id = "D1", .XLoc = "0", .YLoc = "0"},
            New clsWaferDesc.MapFList With {.Id = "D2", .XLoc = "100", .YLoc = "50"}}
        w.Blocks(0).About.ParentStructure = ""
        w.Blocks(0).About.Columns = 1
        w.Blocks(0).About.Rows = 2
        w.UpdateWGridsHS()
        w.BuildWaferMap()
        w.StoreParameters(-1)
        w.CloseDbase()
        w.SetDBase(w.SetupName)
        w.RestoreParameters(-1)
        ' After storing and reopening, the file mode and the single block remain. Die (1, 0), the
        ' second row, carries the second file die's ID "D2".
        Assert.That(w.LoadMapFromFile, Iz.True)
        Assert.That(w.Blocks.Length, Iz.EqualTo(1))
        Assert.That(w.Blocks(0).About.Rows, Iz.EqualTo(2))
        Assert.That(w.GetHeadSN(New Point(1, 0), 0), Iz.EqualTo("D2"))
    End Sub

    <Test>
    Public Sub TotalSelected_CountsEnabledUntestedLeafDies()
        Dim w = NewBuiltSetup("t.mdb")
        ' The count starts from 6 child blocks x 4 dies = 24. Switching off parent die (0, 0)
        ' removes block 1's 4, leaving 20. Block 2's disabled die leaves 19, and block 3's tested
        ' die leaves 18.
        w.Blocks(0).DieON(New Point(0, 0)) = False ' disables child block 1
        w.Blocks(2).DieON(New Point(0, 0)) = False
        w.Blocks(3).TestOutcome(New Point(1, 1)) = 1
        ModMain.gfrmMain.mnuCalcTotalSelected_Click(Nothing, Nothing)
        Assert.That(ModMain.gfrmMain._sbar_Panel1.Text, Iz.EqualTo("18 Selected Total"))
    End Sub

    <Test>
    Public Sub SQLUpdateAndApplyToAll()
        Dim w = NewBuiltSetup("q.mdb")
        ' The same argument 2 goes to StoreParameters, SQLUpdate and RestoreParameters. Afterwards
        ' block 2 shows the update, while block 1's die (0, 0), which the WHERE clause would also
        ' match, stays on.
        w.StoreParameters(2)
        w.SQLUpdate("DieSkip=1, TestOutcome=3 WHERE DieRow=1 OR DieCol=0", 2)
        w.RestoreParameters(2)
        Assert.That(w.Blocks(2).DieON(New Point(0, 0)), Iz.False)
        Assert.That(w.Blocks(2).DieON(New Point(0, 1)), Iz.True)
        Assert.That(w.Blocks(2).TestOutcome(New Point(1, 1)), Iz.EqualTo(3))
        Assert.That(w.Blocks(1).DieON(New Point(0, 0)), Iz.True)
        ' With False, block 2's enables reach the other child blocks, so block 5's die (1, 1), in
        ' row 1, goes off. Its outcome stays 0, and the 2 x 3 parent block 0 is unchanged. With
        ' True, the outcome 3 is copied too.
        w.ApplySelToAllBlocks(2, False)
        Assert.That(w.Blocks(5).DieON(New Point(1, 1)), Iz.False)
        Assert.That(w.Blocks(5).TestOutcome(New Point(1, 1)), Iz.EqualTo(0))
        Assert.That(w.Blocks(0).DieON(New Point(1, 1)), Iz.True)
        w.ApplySelToAllBlocks(2, True)
        Assert.That(w.Blocks(5).TestOutcome(New Point(1, 1)), Iz.EqualTo(3))
    End Sub

    <Test>
    Public Sub DieMap_ShowsTheEnablesOfTheBlock()
        Dim w = NewBuiltSetup("e.mdb")
        w.Blocks(0).DieON(New Point(1, 2)) = False
        ' Every die is expected on except (1, 2), the one switched off above.
        With OpenDieMap().grdDieMap
            ' Grid column 1 + c is die column c.
            For r As Integer = 0 To 1
                For c As Integer = 0 To 2
                    Assert.That(.Item(1 + c, r).Value, Iz.EqualTo(r <> 1 Or c <> 2), "die " & r & "," & c)
                Next
            Next
        End With
    End Sub

    <Test>
    Public Sub DieMap_ACellTickedByHandReachesTheBlock()
        Dim w = NewBuiltSetup("h.mdb")
        With OpenDieMap().grdDieMap
            ' Cell (2, 1) is die (1, 1). The edit starts, the content click toggles it, and moving
            ' the current cell away commits the edit, which must switch off only that die.
            .CurrentCell = .Item(2, 1)
            .BeginEdit(False)
            Raise(ModMain.gFrmWaferSM.grdDieMap, "OnCellContentClick", New DataGridViewCellEventArgs(2, 1))
            .CurrentCell = .Item(1, 0)
        End With
        Assert.That(w.Blocks(0).DieON(New Point(1, 1)), Iz.False)
        Assert.That(w.Blocks(0).DieON(New Point(0, 0)), Iz.True)
    End Sub

    <Test>
    Public Sub DieMap_GoChildOpensTheChildUnderTheCurrentCell_GoParentOnlyAListedParent()
        Dim w = NewBuiltSetup("g.mdb")
        ' A second root structure, Mark, is added and the map rebuilt. Cell (2, 1) is Bar die (1,
        ' 1), whose child block has the user name "R(2-2)S".
        With w.AddWFStructure
            .StrName = "Mark" : .Prefix = "M" : .Rows = 1 : .Columns = 1
        End With
        w.UpdateWGridsHS()
        w.BuildWaferMap()
        With OpenDieMap()
            .grdDieMap.CurrentCell = .grdDieMap(2, 1)
            Click(.cmdChild)
            Assert.That(.cmbBlockList.Text, Iz.EqualTo("R(2-2)S"))
            ' Block type "Bar" (block 0) is taken off the list; the child stays shown.
            .tvWFBlocks.Nodes("Bar").Checked = False
            Click(.cmdGotoParent)
            Assert.That(.cmbBlockList.Text, Iz.EqualTo("R(2-2)S"))
        End With
    End Sub

    <Test>
    Public Sub DieMap_PasteOfASmallerBlocksMap_LeavesTheDiesItLacks()
        Dim w = NewBuiltSetup("c2.mdb")
        ' Block 1 is 2 x 2 and block 0 is 2 x 3. The paste must carry block 1's disabled die (0,
        ' 0), and leave column 2, which block 1 lacks, enabled.
        w.Blocks(1).DieON(New Point(0, 0)) = False
        With OpenDieMap()
            .cmbBlockList.SelectedIndex = 1
            Click(.cmdCopyMap)
            .cmbBlockList.SelectedIndex = 0
            Click(.cmdPasteMap)
        End With
        Assert.That(w.Blocks(0).DieON(New Point(0, 0)), Iz.False)
        Assert.That(w.Blocks(0).DieON(New Point(0, 2)), Iz.True)
    End Sub

    <Test>
    Public Sub DieMap_PreviewLandsOnTheCurrentDie()
        Dim w = NewBuiltSetup("v.mdb")
        ' Large pitches make different dies land on different preview positions. The preview shape
        ' is a non-public property, so it is read through reflection.
        With w.GetWaferStructure(0, "Bar")
            .ColPitch = 20000 : .RowPitch = 20000
        End With
        With OpenDieMap()
            Dim shp As Object = GetType(frmWaferSliderMap).GetProperty("shpRefBlock", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ModMain.gFrmWaferSM)
            ' Loading the block shows its die (0, 0), the cell of user row 1, column 1.
            Dim die00 As New Point(shp.Left, shp.Top)
            .grdDieMap.CurrentCell = .grdDieMap(2, 1)
            Assert.That(New Point(shp.Left, shp.Top), Iz.Not.EqualTo(die00))
            .grdDieMap.CurrentCell = .grdDieMap(1, 0)
            Assert.That(New Point(shp.Left, shp.Top), Iz.EqualTo(die00))
        End With
    End Sub

    <Test>
    Public Sub WaferSetupBuildMap_PlacesTheFileDiesAroundTheChosenRefDie()
        NewBuiltSetup("w.mdb")
        Dim dies As String = Path.Combine(TempDir, "dies.txt")
        ' The selected list index 2 is D2, since index 0 is the header. Die (3, 0) is D4 relative
        ' to D2: X = -(7000 - 3000) = -4000 and Y = 9000 - 2500 = 6500.
        File.WriteAllLines(dies, {"REFDIE", "Name:D1", "X:1000", "Y:2000", "DIESTOTEST", "NAME,XLOC,YLOC", "D1,1000,2000", "D2,3000,2500", "D3,5000,4000", "D4,7000,9000"})
        GShowForm(ModMain.gFrmWaferSetup, GetType(FrmWaferFileSetup))
        With ModMain.gFrmWaferSetup
            .LoadDieFile(dies)
            ' Clicking Change Ref Die with the header row selected must not change the reference
            ' die; D2 is chosen next.
            .LstBxDieData.SelectedIndex = 0 ' the header row, which is no die
            Click(.BtnChangeRefDie)
            .LstBxDieData.SelectedIndex = 2
            Click(.BtnChangeRefDie)
            Click(.BtnBuildMap)
        End With
        Dim pt As PointF
        ModMain.objWaferDesc.Blocks(0).DieXYPosition(New Point(3, 0), pt)
        Assert.That(pt, Iz.EqualTo(New PointF(-(7000 - 3000), 9000 - 2500)))
        Assert.That(ModMain.objWaferDesc.lnRefDieName, Iz.EqualTo("D2"))
        ' A die at the origin stays there when the file is rotated.
        File.WriteAllLines(dies, {"DIESTOTEST", "NAME,XLOC,YLOC", "D0,0,0", "D1,1000,0"})
        With ModMain.gFrmWaferSetup
            ' The file is reloaded with a 90 rotation, and its die at 0, 0 must still read "0",
            ' "0". The rotation is then reset for later use of the form.
            .TxtBxRotateXY.Text = "90"
            .LoadDieFile(dies)
            Assert.That({ .strdata(0).XLoc, .strdata(0).YLoc}, Iz.EqualTo({"0", "0"}))
            .TxtBxRotateXY.Text = "0"
        End With
    End Sub

    <Test>
    Public Sub DieFileWithADieAtTheOriginAndATrailingBlankLine_LoadsEveryDie()
        NewBuiltSetup("d.mdb")
        Dim dies As String = Path.Combine(TempDir, "dies.txt")
        ' The trailing empty line must not count as a die, so two dies load. The rotated reference
        ' die at the origin shows X "0", and choosing the header row must again be harmless.
        File.WriteAllLines(dies, {"REFDIE", "Name:D0", "X:0", "Y:0", "DIESTOTEST", "NAME,XLOC,YLOC", "D0,0,0", "D1,1000,0", ""})
        GShowForm(ModMain.gFrmWaferDescr, GetType(frmWaferDescription))
        With ModMain.gFrmWaferDescr
            .TxtBxRotateXY.Text = "90"
            .LoadDieFile(dies)
            Assert.That(.strdata.Count, Iz.EqualTo(2))
            Assert.That({ .strdata(0).XLoc, .strdata(0).YLoc, .TxtBxRefDieXLoc.Text}, Iz.EqualTo({"0", "0", "0"}))
            .LstBxDieData.SelectedIndex = 0 ' the header row, which is no die
            Click(.BtnChangeRefDie)
        End With
    End Sub

    <Test>
    Public Sub DescribeWafer_ABlankNumberBoxIsReportedAndChangesNothing()
        Dim w = NewBuiltSetup("bx.mdb")
        GShowForm(ModMain.gFrmWaferDescr, GetType(frmWaferDescription))
        With ModMain.gFrmWaferDescr
            ' Twelve boxes are blanked and left in turn, and each must give exactly one message.
            ' The Bar's 3 columns must stay unchanged.
            For Each box As TextBox In { .txtColor, .txtRefDieXOffs, .txtRefDieYOffs, .txtRefX, .txtRefXPos, .txtRefY, .txtRefYPos, .txtWaferSize, .txtXDies, .txtXPitch, .txtYDies, .txtYPitch}
                box.Text = ""
                Raise(box, "OnLeave", EventArgs.Empty)
            Next
        End With
        Assert.That(ModMain.QST.Messages.Count, Iz.EqualTo(12))
        Assert.That(w.GetWaferStructure(0, "Bar").Columns, Iz.EqualTo(3))
    End Sub

    <Test>
    Public Sub DieOffsetsWithNoProberReply_AreReported()
        NewBuiltSetup("o.mdb")
        GShowForm(ModMain.gFrmWaferDescr, GetType(frmWaferDescription))
        GShowForm(ModMain.gFrmWaferSetup, GetType(FrmWaferFileSetup))
        ' Connecting at 7, where nothing listens, makes both offset buttons fail. Each must report
        ' a message naming BtnGetDieOffsets_Click. Finally reconnects at 5.
        ModMain.objProber.Connect(7)
        Try
            Click(ModMain.gFrmWaferDescr.BtnGetDieOffsets)
            Click(ModMain.gFrmWaferSetup.BtnGetDieOffsets)
        Finally
            ModMain.objProber.Connect(5)
        End Try
        Assert.That(ModMain.QST.Messages.FindAll(Function(m) m.Contains("BtnGetDieOffsets_Click")).Count, Iz.EqualTo(2))
    End Sub

    <Test>
    Public Sub DieMap_AnSQLUpdateThatDoesNotRun_IsReported()
        NewBuiltSetup("sq.mdb")
        With OpenDieMap()
            ' An update naming an unknown column must be reported with a message naming
            ' cmdSQLSelect_Click, not thrown.
            .txtSQLSelect.Text = "NoSuchColumn=1 WHERE DieRow=0"
            Click(.cmdSQLSelect)
        End With
        Assert.That(ModMain.QST.Messages, Has.Some.Contains("cmdSQLSelect_Click"))
    End Sub

    <Test>
    Public Sub MoveToBlockList_KeepsTheChosenBlockWhenTheFormComesBack()
        NewBuiltSetup("l.mdb")
        ' With the current block on a parent, activating fills the list. The index chosen
        ' afterwards must survive the next activation.
        ModMain.objProber.CurrentBlock = 0 ' a parent block, which the list does not hold
        Raise(ModMain.gfrmMain, "OnActivated", EventArgs.Empty)
        ModMain.gfrmMain.cmbMoveToBlock.SelectedIndex = 3
        Raise(ModMain.gfrmMain, "OnActivated", EventArgs.Empty)
        Assert.That(ModMain.gfrmMain.cmbMoveToBlock.SelectedIndex, Iz.EqualTo(3))
    End Sub

    <Test>
    Public Sub MapFileMode_ForwardStepReachesTheLastDieOfTheFile()
        ' Three file dies are built into the map. With list entry 1 chosen, one forward step must
        ' select entry 2.
        StartAddIn().ShowUserMenu()
        NewBuiltSetup("mf.mdb")
        Dim dies As String = Path.Combine(TempDir, "dies.txt")
        File.WriteAllLines(dies, {"DIESTOTEST", "NAME,XLOC,YLOC", "D1,1000,2000", "D2,3000,2500", "D3,5000,4000"})
        GShowForm(ModMain.gFrmWaferSetup, GetType(FrmWaferFileSetup))
        ModMain.gFrmWaferSetup.LoadDieFile(dies)
        Click(ModMain.gFrmWaferSetup.BtnBuildMap)
        ModMain.objProber.CurrentBlock = 0
        Raise(ModMain.gfrmMain, "OnActivated", EventArgs.Empty)
        With ModMain.gfrmMain
            .cmbMoveToBlock.SelectedIndex = 1
            Click(._cmdNextCol_1)
            Assert.That(.cmbMoveToBlock.SelectedIndex, Iz.EqualTo(2))
        End With
    End Sub

    <Test>
    Public Sub MechDriverSetupOfTheWholeWafer_TestsEveryEnabledDieOfEveryBlock()
        Dim w = NewBuiltSetup("r.mdb")
        ' One die of block 3 is disabled before a whole-wafer run, started with wafer mode 1.
        w.Blocks(3).DieON(New Point(1, 0)) = False
        StartMechDriverRun(w, 1)
        ' The restart timer is shortened to 10 ms so WaitForRun sees the rounds follow each other
        ' quickly.
        ModMain.gfrmMain.tmrRestartTest.Interval = 10
        WaitForRun()
        For b As Integer = 1 To 6
            For r As Integer = 0 To 1
                For c As Integer = 0 To 1
                    With ModMain.objWaferDesc.Blocks(b)
                        ' For every die of child blocks 1 to 6, an outcome above 0 must match
                        ' exactly whether the die is enabled, so the disabled die alone stays
                        ' untested.
                        Assert.That(.TestOutcome(New Point(r, c)) > 0, Iz.EqualTo(.DieON(New Point(r, c))), "block " & b & " die " & r & "," & c)
                    End With
                Next
            Next
        Next
        Assert.That(Host.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub CassetteRun_TestsTheNextWaferAndGoesOn()
        Dim w = NewBuiltSetup("c.mdb")
        For c As Integer = 1 To 5
            ' For c = 1 to 5, c \ 3 and c Mod 3 give (0, 1), (0, 2), (1, 0), (1, 1) and (1, 2).
            ' Only parent die (0, 0) stays on, leaving child block 1.
            w.Blocks(0).DieON(New Point(c \ 3, c Mod 3)) = False ' one child block is left
        Next
        StartMechDriverRun(w, 2)
        ' The next wafer takes the prober's load and its fixed 25 s wafer ID delay.
        Dim wafers As New HashSet(Of String) From {ModMain.objProber.waferPartID}
        Dim limit As Date = Now.AddSeconds(60)
        ' The loop collects part IDs until a second wafer has appeared, the run has stopped and a
        ' restart is armed, or 60 seconds pass. The abort then ends the armed restart.
        Do Until (wafers.Count = 2 And Not Host.QuasiParameters.Running And ModMain.gfrmMain.tmrRestartTest.Enabled) Or Now > limit
            System.Windows.Forms.Application.DoEvents()
            wafers.Add(ModMain.objProber.waferPartID)
        Loop
        Dim nextWaferArmed As Boolean = ModMain.gfrmMain.tmrRestartTest.Enabled
        Host.QuasiParameters.AbortTest = True
        WaitForRun()
        Assert.That(wafers.Count, Iz.EqualTo(2))
        Assert.That(nextWaferArmed, Iz.True)
        Assert.That(ModMain.objWaferDesc.Blocks(1).TestOutcome(New Point(1, 1)), Iz.GreaterThan(0))
        Assert.That(Host.Messages, Iz.Empty)
    End Sub

    <Test>
    Public Sub FindNextEnabledSlider_SkipsDisabledTestedAndParentBlocks()
        Dim w = NewBuiltSetup("n.mdb")
        ' Block 1 has (0, 0) off and (0, 1) tested, so the next die is (1, 0) in both orders, and
        ' starting from parent block 0 skips to block 1.
        Dim b, x, y As Short
        w.Blocks(1).DieON(New Point(0, 0)) = False
        w.Blocks(1).TestOutcome(New Point(0, 1)) = 1
        Assert.That(w.FindNextEnabledSlider(b, x, y), Iz.True)
        Assert.That({b, x, y}, Iz.EqualTo({1S, 1S, 0S}))
        w.ProductionOrder = clsWaferDesc.ProdOrder.ColThenRow
        b = 0
        Assert.That(w.FindNextEnabledSlider(b, x, y), Iz.True)
        Assert.That({b, x, y}, Iz.EqualTo({1S, 1S, 0S}))
        ' Block 1 done, block 2 switched off in its parent: the search goes on to block 3.
        w.Blocks(1).TestOutcome(New Point(1, 0)) = 2
        w.Blocks(1).TestOutcome(New Point(1, 1)) = 2
        ' Block 1's remaining dies are marked tested and block 2's parent die is switched off, so
        ' the search must land on block 3, die (0, 0).
        w.Blocks(0).DieON(New Point(0, 1)) = False
        b = 1
        Assert.That(w.FindNextEnabledSlider(b, x, y), Iz.True)
        Assert.That({b, x, y}, Iz.EqualTo({3S, 0S, 0S}))
        ' After the outcomes are reset, a search starting at block 7, past the last block 6, must
        ' find nothing.
        w.ResetTestoutcomes()
        Assert.That(w.Blocks(1).TestOutcome(New Point(1, 0)), Iz.EqualTo(0))
        b = 7
        Assert.That(w.FindNextEnabledSlider(b, x, y), Iz.False)
    End Sub

    <Test>
    Public Sub MechDriverSetup_ListsAndOpensByUserBlockName()
        Dim w = NewBuiltSetup("m.mdb")
        ' Switching off parent die (0, 0) drops child block 1 from the listed names, leaving five
        ' user names.
        w.Blocks(0).DieON(New Point(0, 0)) = False
        w.StoreParameters(-1)
        w.CloseDbase()
        Dim drv As New Driver
        Dim names() As String = Nothing
        drv.GetMechDriverBlockNames(w.SetupName, names)
        Assert.That(names, Iz.EqualTo({"R(1-2)S", "R(1-3)S", "R(2-1)S", "R(2-2)S", "R(2-3)S"}))
        Dim ok As Boolean
        ' Opening "R(2-2)S" means Bar die (1, 1). In row order that is die 1 x 3 + 1 = 4, so it
        ' opens block 5 and records the setup file.
        drv.OpenMechDriverSetup(w.SetupName, 0, "R(2-2)S", ok)
        Assert.That(ok, Iz.True)
        Assert.That(ModMain.objProber.CurrentBlock, Iz.EqualTo(5))
        Assert.That(ModMain.objTester.WaferSetupFile, Iz.EqualTo(w.SetupName))
    End Sub

    <Test>
    Public Sub DieXYPosition_OfChildBlock_SubtractsParentPosition()
        Dim w = NewBuiltSetup("p.mdb")
        With w.GetWaferStructure(0, "Bar")
            .ColRefOffset = 1000 : .RowRefOffset = 2000 : .ColPitch = 500 : .RowPitch = 300
        End With
        With w.GetWaferStructure(0, "Sl")
            .ColRefOffset = 10 : .RowRefOffset = 20 : .ColPitch = 50 : .RowPitch = 30 : .ColRef = 1 : .RowRef = 1
        End With
        ' Both step directions are saved and set to 1 for the position call, then put back, so
        ' other tests keep their values.
        Dim sx = ModMain.ProbeStepXDirection, sy = ModMain.ProbeStepYDirection
        ModMain.ProbeStepXDirection = 1
        ModMain.ProbeStepYDirection = 1
        Dim pt As PointF
        w.Blocks(6).DieXYPosition(New Point(1, 0), pt) ' block at parent die (1, 2)
        ModMain.ProbeStepXDirection = sx
        ModMain.ProbeStepYDirection = sy
        ' X: 10 - 50*1 + 0*50 - (1000 + 2*500); Y: 20 - 30*1 + 1*30 - (2000 + 1*300)
        Assert.That(pt, Iz.EqualTo(New PointF(-2040, -2280)))
    End Sub
End Class
