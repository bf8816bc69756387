''' <summary>
''' Copy (Ctrl+C) and paste (Ctrl+V) of a grid's selected cells through the clipboard, as
''' tab-separated lines.
''' </summary>
Public Class clsGridCopyPaste
    Const ErrModId As String = "clsGridCopyPaste: "
    Private WithEvents Grid As DataGridView

    Public Sub New(ByVal grd As DataGridView)
        Grid = grd
    End Sub

    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Grid.KeyDown
        Try
            If e.Control And e.KeyCode = Keys.C Then
                CopyCells()
                e.Handled = True
            ElseIf e.Control And e.KeyCode = Keys.V Then
                PasteCells()
                e.Handled = True
            End If
        Catch ex As Exception
            ExceptionHandler("Grid_KeyDown", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the rectangle around the selected cells; cells inside it that are not selected are
    ''' copied empty.
    ''' </summary>
    Private Sub CopyCells()
        Dim top, left, bottom, right As Integer
        Dim txt As New System.Text.StringBuilder
        If Grid.SelectedCells.Count = 0 Then Exit Sub
        top = Integer.MaxValue : left = Integer.MaxValue : bottom = -1 : right = -1
        For Each cell As DataGridViewCell In Grid.SelectedCells
            top = Math.Min(top, cell.RowIndex)
            left = Math.Min(left, cell.ColumnIndex)
            bottom = Math.Max(bottom, cell.RowIndex)
            right = Math.Max(right, cell.ColumnIndex)
        Next
        For r As Integer = top To bottom
            For c As Integer = left To right
                If c > left Then txt.Append(vbTab)
                If Grid(c, r).Selected Then txt.Append(CStr(Grid(c, r).Value))
            Next
            txt.Append(vbCrLf)
        Next
        Clipboard.SetText(txt.ToString)
    End Sub

    ''' <summary>
    ''' Pastes the clipboard's lines from the top-left selected cell down and its tab-separated
    ''' values to the right. Empty values, and cells outside the grid, hidden or read-only, are
    ''' skipped.
    ''' </summary>
    Private Sub PasteCells()
        Dim top, left As Integer
        Dim lines() As String
        Dim vals() As String
        If Grid.SelectedCells.Count = 0 Or Not Clipboard.ContainsText Then Exit Sub
        top = Integer.MaxValue : left = Integer.MaxValue
        For Each cell As DataGridViewCell In Grid.SelectedCells
            top = Math.Min(top, cell.RowIndex)
            left = Math.Min(left, cell.ColumnIndex)
        Next
        lines = Split(Clipboard.GetText.Replace(vbCrLf, vbLf).TrimEnd(vbLf), vbLf)
        For r As Integer = 0 To lines.Length - 1
            If top + r >= Grid.RowCount Then Exit For
            vals = Split(lines(r), vbTab)
            For c As Integer = 0 To vals.Length - 1
                If left + c >= Grid.ColumnCount Then Exit For
                With Grid(left + c, top + r)
                    If vals(c) <> "" And .Visible And Not .ReadOnly Then
                        .Value = Convert.ChangeType(vals(c), If(.ValueType, GetType(String)))
                    End If
                End With
            Next
        Next
        ' Marks the current cell edited and clean again, so the grid's owner stores the pasted
        ' values as it does after an edit by hand.
        Grid.NotifyCurrentCellDirty(True)
        Grid.NotifyCurrentCellDirty(False)
    End Sub
End Class
