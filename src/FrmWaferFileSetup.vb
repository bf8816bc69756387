' Loads a text die-map file, lets the operator choose a reference die and measure its offset at
' the prober, then builds the wafer map from the loaded dies. LoadDieFile fills the list box and
' the public strdata list, and sets RefDieName, RefXDieLoc and RefYDieLoc from the file's REFDIE
' block. BtnChangeRefDie_Click can replace those reference values from a selected list entry.
' BtnBuildMap_Click hands the reference values and strdata to objWaferDesc to build and save the
' map. With Option Strict Off, text is converted to Single implicitly when it is assigned to the
' numeric fields.
Option Strict Off
Option Explicit On

Imports System.Drawing.Bitmap
Imports ISI.Utilities.WinControls

Public Class FrmWaferFileSetup

    'DieMap File
    Dim DieFile As String
    Dim WaferFile As String
    Dim TestFile As String
    Public RefXDieLoc As Single = 0.0#
    Public RefYDieLoc As Single = 0.0#
    Public RefDieName As String = ""
    ''' <summary>
    ''' Holds only the entries whose XLoc is numeric, while the list box shows every parsed line, so
    ''' the two can differ by non-numeric rows.
    ''' </summary>
    Public strdata As List(Of clsWaferDesc.MapFList) = New List(Of clsWaferDesc.MapFList)
    Private Sub BtnLoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoadFile.Click
        Dim DieMapFile As New OpenFileDialog

        DieMapFile.RestoreDirectory = False

        DieMapFile.RestoreDirectory = False
        DieMapFile.Title = "Open"
        DieMapFile.Filter = "Wafer Type Files (*txt)|*.txt"
        Call DieMapFile.ShowDialog()
        ' A cancelled dialog leaves FileName empty, so nothing is reloaded and the earlier data
        ' stays.
        If Len(DieMapFile.FileName) = 0 Then Exit Sub
        DieFile = DieMapFile.FileName
        LoadDieFile(DieFile)
        DieMapFile = Nothing
    End Sub

    Sub LoadDieFile(ByVal StrFileName As String)
        Dim indieData As String = Nothing
        Dim s As System.IO.StreamReader
        Dim readingDies As Boolean = False
        Dim diedatastr() As String = Nothing
        Dim dieEntry As clsWaferDesc.MapFList
        Dim RadialDist As Single = 0.0
        Dim RadialAngle As Single = 0.0
        Dim RotationAngle As Single = 0.0

        s = System.IO.File.OpenText(StrFileName)
        LstBxDieData.Items.Clear()
        ' Both are cleared so that loading a second file replaces the dies instead of appending to
        ' them.
        strdata.Clear()
        Try
            While s.EndOfStream = False
                indieData = s.ReadLine
                ' The three lines after REFDIE are read as "label:name", "label:X" and "label:Y",
                ' taking the text after the first colon of each line.
                If indieData.Contains("REFDIE") = True Then
                    diedatastr = Split(s.ReadLine, ":")
                    GrpBxDie2.Text = "Reference Die : " & diedatastr(1).ToString
                    RefDieName = diedatastr(1).ToString
                    diedatastr = Split(s.ReadLine, ":")
                    TxtBxRefDieXLoc.Text = diedatastr(1).ToString
                    RefXDieLoc = diedatastr(1).ToString
                    diedatastr = Split(s.ReadLine, ":")
                    TxtBxRefDieYLoc.Text = diedatastr(1).ToString
                    RefYDieLoc = diedatastr(1).ToString
                End If
                ' The DIESTOTEST line itself is skipped. Every later line, to the end of the file, is
                ' read as "Id,X,Y" (blank lines are passed over).
                If indieData.Contains("DIESTOTEST") = True Then
                    readingDies = True
                    indieData = s.ReadLine
                End If
                If readingDies = True And indieData <> "" Then
                    diedatastr = Split(indieData, ",")
                    dieEntry = New clsWaferDesc.MapFList
                    dieEntry.Id = diedatastr(0).ToString
                    dieEntry.XLoc = diedatastr(1).ToString
                    dieEntry.YLoc = diedatastr(2).ToString

                    ' A die at the origin stays there, and has no angle to rotate.
                    If CSng(TxtBxRotateXY.Text) <> 0 And IsNumeric(dieEntry.XLoc) AndAlso (dieEntry.XLoc <> 0 Or dieEntry.YLoc <> 0) Then

                        RotationAngle = (TxtBxRotateXY.Text * Math.PI) / 180

                        RadialDist = Math.Sqrt(dieEntry.XLoc ^ 2 + dieEntry.YLoc ^ 2)
                        ' Atan only returns angles between -π/2 and π/2, so the quadrant is fixed
                        ' below. For example, X=-3 and Y=4 gives -0.927, plus π gives 2.214 rad;
                        ' adding 90° gives 3.785 rad, and with radius 5 the die moves to (-4,-3).
                        RadialAngle = Math.Atan(dieEntry.YLoc / dieEntry.XLoc)
                        If CSng(dieEntry.XLoc) < 0 Then
                            RadialAngle = RadialAngle + Math.PI
                        ElseIf CSng(dieEntry.YLoc) < 0 Then
                            ' Adding 2π for the fourth quadrant only keeps the angle positive; cos
                            ' and sin are unchanged by it.
                            RadialAngle = RadialAngle + (2 * Math.PI)
                        End If
                        RadialAngle = RadialAngle + RotationAngle
                        dieEntry.XLoc = (RadialDist * Math.Cos(RadialAngle)).ToString
                        dieEntry.YLoc = (RadialDist * Math.Sin(RadialAngle)).ToString
                    End If

                    ' Rows that still have a non-numeric X are shown in the list box but are left
                    ' out of the map list.
                    If IsNumeric(dieEntry.XLoc) Then
                        strdata.Add(dieEntry)
                    End If
                    LstBxDieData.Items.Add(dieEntry.Id & "," & dieEntry.XLoc & "," & dieEntry.YLoc)
                End If
            End While
        Finally
            ' A line that does not parse still closes the file.
            s.Close()
        End Try
        s = Nothing

    End Sub

    Private Sub BtnGetDieOffsets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetDieOffsets.Click
        Dim ProbCoord() As String
        Dim XCoord, Ycoord As Single
        Dim WPosX, WPosY As Single

        Try
            Call IBWrite("R" & objProber.EOString)
            ' The reply is stripped of "R" and the terminator and then split at "X". The first
            ' character of the part before it is dropped, and both values are divided by 10. For
            ' example, "Y1234X567" gives Y=123.4 and X=56.7.
            ProbCoord = Split(ProcessStringStripLeftnRight(IBRead(-1, False), "R", objProber.EOString), "X")
            Ycoord = CSng(Mid(ProbCoord(0), 2, Len(ProbCoord(0)) - 1)) / 10
            XCoord = CSng(ProbCoord(1)) / 10
            ' The expected position of the reference die is the wafer centre minus its stored
            ' offsets, and the offset shown is the measured position minus that.
            WPosX = objProber.WCenter.X - objWaferDesc.RefDieXOffs
            WPosY = objProber.WCenter.Y - objWaferDesc.RefDieYOffs
            TxtBxRefDieXoffset.Text = (XCoord - WPosX).ToString
            TxtBxRefDieYoffset.Text = (Ycoord - WPosY).ToString

            objWaferDesc.Blocks(0).About.ColRefOffset = XCoord - WPosX
            objWaferDesc.Blocks(0).About.RowRefOffset = Ycoord - WPosY
        Catch ex As Exception
            ExceptionHandler("BtnGetDieOffsets_Click", ex, "FrmWaferFileSetup: ")
        End Try
    End Sub

    Private Sub BtnChangeRefDie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeRefDie.Click
        Dim dieline() As String
        ' Entry 0 is the "NAME,XLOC,YLOC" header row, which is no die.
        If LstBxDieData.SelectedIndex > 0 AndAlso LstBxDieData.SelectedItem.ToString <> "" Then
            dieline = Split(LstBxDieData.SelectedItem.ToString, ",")
            GrpBxDie2.Text = "Reference Die : " & dieline(0).ToString
            RefDieName = dieline(0).ToString
            TxtBxRefDieXLoc.Text = dieline(1).ToString
            TxtBxRefDieYLoc.Text = dieline(2).ToString
            RefXDieLoc = dieline(1).ToString
            RefYDieLoc = dieline(2).ToString
            ' Subtracting one matches the list-box index to the strdata index when the header is
            ' the only non-numeric row in the list.
            objWaferDesc.Blocks(0).About.RowRef = CShort(LstBxDieData.SelectedIndex) - 1
        End If
    End Sub

    Private Sub BtnBuildMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBuildMap.Click
        Dim i As Single

        ' Map-file mode places the dies at their file positions, relative to the reference die.
        objWaferDesc.LoadMapFromFile = True
        objWaferDesc.lnRefDieXLoc = RefXDieLoc
        objWaferDesc.lnRefDieYLoc = RefYDieLoc
        objWaferDesc.lnRefDieName = RefDieName
        ' The loop runs from 0 through NumberOfStructures inclusive and removes each existing
        ' structure before the file list replaces them.
        For i = 0 To objWaferDesc.NumberOfStructures
            objWaferDesc.RemoveWFStructure(CShort(i), "")
        Next
        objWaferDesc.MapFileList = strdata
        objWaferDesc.Blocks(0).About.ParentStructure = ""
        objWaferDesc.Blocks(0).About.Columns = 1
        ' Block 0 becomes a single column, with one row for each die in strdata.
        objWaferDesc.Blocks(0).About.Rows = CShort(strdata.Count)
        objWaferDesc.UpdateWGridsHS()
        objWaferDesc.BuildWaferMap()
        ' The parameters are stored, then the setup database is closed, reopened by SetupName and
        ' read back, so the form continues from what was just saved.
        objWaferDesc.StoreParameters(-1)
        objWaferDesc.CloseDbase()
        objWaferDesc.SetDBase(objWaferDesc.SetupName)
        objWaferDesc.RestoreParameters(-1)

    End Sub

    Private Sub FrmWaferFileSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
