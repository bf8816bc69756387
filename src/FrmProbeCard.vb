' Lays out a grid of numbered cells, rows by columns. The apply button checks both counts and
' centres the DataGridView on Shape1 at a fixed size per cell. It then adds or removes grid
' columns to match the column count, and rebuilds and rebinds the form's DataTable. The row box's
' Validating handler keeps its text numeric, so the apply handler can convert it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Threading.Thread

Friend Class FrmProbeCard
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Backing table for the grid, emptied and refilled on each apply; its columns C1..Cn match the
    ''' grid columns' DataPropertyName.
    ''' </summary>
    Dim ProbeLayoutXAR As New DataTable

	Private Sub CmdApplyLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdApplyLayout.Click


		Dim ProbeBody As Integer
        Dim col, row, N As Integer

		Dim GridWidth, GridHeight, GridLeft, GridTop, InterColWidth, InterRowHeight As Single
		Dim LayoutLeft, LayoutTop, PieceToPlaceLeft, PieceToPlaceTop As Single
        Dim Available_Height As Single
        Dim Available_Width As Single
        Dim NewColumn As DataGridViewColumn
        Dim GridColumn As DataGridViewColumn

		' The row count is kept numeric by its Validating handler; the column count is checked here.
		If Not IsNumeric(TxtNumCols.Text) OrElse (CDbl(TxtNumRows.Text) <= 0 Or CDbl(TxtNumCols.Text) <= 0) Then
			gUserMSGBox("Could not set: Col or Rows cannot equal 0", MsgBoxStyle.OkOnly, "SolbeZa")
			Exit Sub
		End If


		GridWidth = grdProbeLayout.Width
		GridHeight = grdProbeLayout.Height

		' Centre of Shape1 in form coordinates, around which the grid's area is centred.
		LayoutLeft = Shape1.Width / 2
		LayoutTop = Shape1.Height / 2
		PieceToPlaceLeft = Shape1.Left + LayoutLeft
		PieceToPlaceTop = Shape1.Top + LayoutTop

		' Fixed size per cell: 350 high, 400 wide. Example: 3 columns and 2 rows put the grid 600
		' left and 350 above the centre, 1260 wide and 740 high.
		Available_Height = 350
        Available_Width = 400
		GridLeft = PieceToPlaceLeft - Available_Width * CSng(TxtNumCols.Text) / 2
		GridTop = PieceToPlaceTop - Available_Height * CSng(TxtNumRows.Text) / 2
		InterColWidth = grdProbeLayout.Width / Available_Width
		InterRowHeight = grdProbeLayout.Height / Available_Height

		grdProbeLayout.Left = GridLeft
        grdProbeLayout.Top = GridTop
        grdProbeLayout.Width = Available_Width * CSng(TxtNumCols.Text) + 60
        grdProbeLayout.Height = Available_Height * CSng(TxtNumRows.Text) + 40

        ' A pass adds one column while the grid has too few, or removes all the surplus at once.
        ' Names come from the current count, so they run C1..Cn in order.
        For col = 0 To CInt(TxtNumCols.Text)
            If grdProbeLayout.Columns.Count < CDbl(TxtNumCols.Text) Then
                NewColumn = New DataGridViewTextBoxColumn
                NewColumn.HeaderText = col.ToString
                ' Grid column n is bound to the table's column "C" & n.
                NewColumn.Name = "C" & (grdProbeLayout.Columns.Count + 1).ToString
                NewColumn.DataPropertyName = NewColumn.Name
                grdProbeLayout.Columns.Add(NewColumn)
            ElseIf grdProbeLayout.Columns.Count > CDbl(TxtNumCols.Text) Then
                While (grdProbeLayout.Columns.Count > CDbl(TxtNumCols.Text))
                    Me.grdProbeLayout.Columns.RemoveAt(grdProbeLayout.Columns.Count - 1)
                End While
            End If
        Next

        For Each GridColumn In grdProbeLayout.Columns

            N = grdProbeLayout.Columns.Count

            GridColumn.Width = Available_Width
            If GridColumn.Index <= CDbl(TxtNumCols.Text) Then
                GridColumn.Visible = True
            Else
                GridColumn.Visible = False
            End If
        Next

        ' The same table is rebuilt on every apply. The grid is unbound first, as setting the same
        ' DataSource again does not rebind it. The grid's own columns show the table's columns of
        ' the same name, so none are generated beside them.
        grdProbeLayout.DataSource = Nothing
        ProbeLayoutXAR.Rows.Clear()
        ProbeLayoutXAR.Columns.Clear()

        ' Numbers run from 0 down each column, then across. With 2 rows and 3 columns, C1 holds
        ' 0,1, C2 holds 2,3 and C3 holds 4,5. Rows are created only while the first column is
        ' filled.
        ProbeBody = 0
        For col = 1 To CInt(TxtNumCols.Text)
            ProbeLayoutXAR.Columns.Add("C" & col.ToString)
            For row = 1 To CInt(TxtNumRows.Text)
                If col = 1 Then
                    ProbeLayoutXAR.Rows.Add()
                End If
                ProbeLayoutXAR.Rows(row - 1)(col - 1) = ProbeBody
                ProbeBody = ProbeBody + 1
            Next row
        Next col
        grdProbeLayout.DataSource = ProbeLayoutXAR
    End Sub

    Private Sub FrmProbeCard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub TxtNumRows_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtNumRows.Validating
        ' Cancelling keeps focus in the box until its text is numeric.
        Dim Cancel As Boolean = eventArgs.Cancel

        If Not IsNumeric(TxtNumRows.Text) Then Cancel = True

        eventArgs.Cancel = Cancel
    End Sub

End Class
