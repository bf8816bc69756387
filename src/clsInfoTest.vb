''' <summary>
''' Records per-die context for a test: wafer and block identity, real and user row and column,
''' probe position, wafer temperature, and arc angle and radius. Initialize registers each result
''' name on the late-bound Test object, and Execute adds values under those same names once per
''' cycle, read from the shared prober and wafer description.
''' </summary>
Public Class clsInfoTest
    Public ID As String = "Slider Info"

    Public Sub Execute(ByRef Test As Object)
        Dim A As Short
        Dim Pt As PointF
        Dim tmpstring As String = ""
        Dim tmpstrcol As String = ""
        Dim WaferID As String
        Dim realblock As String
        Dim Temp As String

        Try
            WaferID = objProber.waferPartID

            With Test
                For A = 1 To .cycles
                    .colResults.item(1).AddResult("Wafer ID", WaferID, A)
                    ' The block index is padded to four digits, e.g. 7 becomes "0007".
                    .colResults.item(1).AddResult("Real Block", objProber.CurrentBlock.ToString("D4"), A)
                    .colResults.item(1).AddResult("Real Row", objProber.CurDieVector.X, A)
                    .colResults.item(1).AddResult("Real Col", objProber.CurDieVector.Y, A)
                    ' Fills tmpstring and tmpstrcol with the user row and column for the current
                    ' real die vector.
                    objWaferDesc.GetUserFromRealSTR(tmpstring, tmpstrcol, objProber.CurDieVector, objWaferDesc.Blocks(objProber.CurrentBlock).BlockName)

                    realblock = objWaferDesc.GetUsrBlockFromReal(objWaferDesc.Blocks(objProber.CurrentBlock).BlockName)
                    .colResults.item(1).AddResult("User Block", realblock, A)
                    .colResults.item(1).AddResult("User Row", tmpstring, A)
                    .colResults.item(1).AddResult("User Col", tmpstrcol, A)

                    ' The current head from QST.QuasiParameters takes the column's place in
                    ' row-then-column order and the row's place otherwise; positions are then
                    ' rounded to whole units.
                    If objWaferDesc.ProductionOrder = clsWaferDesc.ProdOrder.RowThenCol Then
                        objProber.GetXYPositionInBlock(Pt, New Point(objProber.CurDieVector.X, QST.QuasiParameters.CurrentHead), objProber.CurrentBlock)
                    Else
                        objProber.GetXYPositionInBlock(Pt, New Point(QST.QuasiParameters.CurrentHead, objProber.CurDieVector.Y), objProber.CurrentBlock)
                    End If
                    .colResults.item(1).AddResult("Wafer X Pos", Math.Round(Pt.X, 0), A)
                    .colResults.item(1).AddResult("Wafer Y Pos", Math.Round(Pt.Y, 0), A)
                    'now add the wafer temp
                    Temp = objProber.GetWaferTemp()

                    .colResults.item(1).AddResult("Wafer Temp", Temp, A)

                    ' These report whatever PartAngle and PartRadius the prober holds now;
                    ' DieXYPosition sets them in broken-bar mode, both 0 on a straight bar.
                    .colResults.item(1).AddResult("Angle", objProber.PartAngle, A)
                    .colResults.item(1).AddResult("Radius", objProber.PartRadius, A)
                Next A
            End With
        Catch ex As Exception
            ' An exception ends the loop, so earlier cycles keep their results and later ones get
            ' none.
            ExceptionHandler("Execute", ex, ID)
        End Try
    End Sub

    Public Sub Initialize(ByRef Test As Object)

        Test.RegisterResult("Wafer ID")
        Test.RegisterResult("User Block")
        Test.RegisterResult("User Row")
        Test.RegisterResult("User Col")
        Test.RegisterResult("Wafer X Pos")
        Test.RegisterResult("Wafer Y Pos")
        Test.RegisterResult("Real Block")
        Test.RegisterResult("Real Row")
        Test.RegisterResult("Real Col")
        Test.RegisterResult("Wafer Temp")
        Test.RegisterResult("Angle")
        Test.RegisterResult("Radius")

    End Sub
End Class
