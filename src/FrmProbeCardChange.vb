''' <summary>
''' Shows the prober's probe card alignment result when the form loads and again on each Read click:
''' ReadAlignResult fetches the raw reply, parses it into objProber.PCardAlignRslt and lists each
''' field with its value, while failures go to ExceptionHandler under this form's module id.
''' </summary>
Friend Class FrmProbeCardChange
    Inherits System.Windows.Forms.Form

    Private Const ErrModId As String = "FrmProbeCardChange: "

    Private Sub FrmProbeCardChange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ReadAlignResult()
    End Sub

    Private Sub CmdRead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRead.Click
        ReadAlignResult()
    End Sub

    ''' <summary>
    ''' Reads the probe card alignment result into objProber.PCardAlignRslt and lists its fields.
    ''' </summary>
    Sub ReadAlignResult()
        Dim strResult As String = ""
        Try
            ' The list is cleared before the read, so an empty reply or an error leaves it empty
            ' instead of showing the previous result.
            LstResult.Items.Clear()
            objProber.GetProbeCardAllignResult(strResult)
            ' An empty reply is the only sign that the prober did not answer.
            If strResult = "" Then
                LblStatus.Text = "No probe card alignment result from the prober"
                Exit Sub
            End If
            objProber.GetProbeCardAllignInfo(strResult, objProber.PCardAlignRslt)
            ' Reflection lists every public field of the result structure, so a field added there
            ' appears here with no change to this loop.
            For Each fld As System.Reflection.FieldInfo In GetType(ClsDRAVOFENProberUF300.ProbeCardAlignResult).GetFields
                LstResult.Items.Add(fld.Name & ":  " & fld.GetValue(objProber.PCardAlignRslt))
            Next
            LblStatus.Text = "Probe card alignment result read"
        Catch ex As Exception
            ExceptionHandler("ReadAlignResult", ex, ErrModId)
        End Try
    End Sub

End Class
