' Stand-in for the ISIServdotNet utility library (ADOUtils, INI2XML), which cannot be had here. A settings file is a
' DataSet: one table a section, one column an item, the value in the table's first row.
Imports System.Globalization
Imports System.IO

Namespace ISIServdotNet

    Public Class ADOUtils

        ''' <summary>Returns the item typed as defaultValue (a number under a numeric default as the Double stored); a missing item gives defaultValue, and is added when createMissing.</summary>
        Public Shared Function GetXMLItem(ByVal ds As DataSet, ByVal table As String, ByVal item As String, ByVal defaultValue As Object, ByVal createMissing As Boolean) As Object
            Dim t As DataTable = ds.Tables(table)
            If t IsNot Nothing AndAlso t.Columns.Contains(item) AndAlso t.Rows.Count > 0 AndAlso Not IsDBNull(t.Rows(0)(item)) Then
                Dim text As String = Convert.ToString(t.Rows(0)(item), CultureInfo.InvariantCulture)
                Dim number As Double
                Dim isNumber As Boolean = Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number)
                If TypeOf defaultValue Is Boolean AndAlso isNumber Then
                    Return number <> 0
                End If
                ' A number under a numeric default comes back as stored, so the caller's field takes it
                ' whatever the default's type: 12.5 stays 12.5, and 123861 fits an Integer field under a Short default.
                If Not TypeOf defaultValue Is String AndAlso isNumber Then
                    Return number
                End If
                Return Convert.ChangeType(text, defaultValue.GetType(), CultureInfo.InvariantCulture)
            End If
            If createMissing Then SetXMLitem(ds, table, item, defaultValue, Nothing)
            Return defaultValue
        End Function

        ''' <summary>Writes the item as text, adding its table, column and row when missing.</summary>
        Public Shared Sub SetXMLitem(ByVal ds As DataSet, ByVal table As String, ByVal item As String, ByVal value As Object, ByVal description As Object)
            Dim t As DataTable = ds.Tables(table)
            If t Is Nothing Then t = ds.Tables.Add(table)
            If Not t.Columns.Contains(item) Then t.Columns.Add(item, GetType(String))
            If t.Rows.Count = 0 Then t.Rows.Add(t.NewRow())
            t.Rows(0)(item) = Convert.ToString(value, CultureInfo.InvariantCulture)
        End Sub

    End Class

    Public Class INI2XML

        ''' <summary>Writes the sections and keys of an .ini file as the XML of a settings DataSet.</summary>
        Public Shared Sub Convert(ByVal iniPath As String, ByVal xmlPath As String)
            Dim ds As New DataSet(Path.GetFileNameWithoutExtension(xmlPath))
            Dim section As String = ""
            For Each line As String In File.ReadAllLines(iniPath)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = line.Substring(1, line.Length - 2).Trim()
                ElseIf line.Contains("=") AndAlso section <> "" AndAlso Not line.StartsWith(";") Then
                    Dim pos As Integer = line.IndexOf("="c)
                    ADOUtils.SetXMLitem(ds, section, line.Substring(0, pos).Trim(), line.Substring(pos + 1).Trim(), Nothing)
                End If
            Next
            ds.WriteXml(xmlPath)
        End Sub

    End Class

End Namespace
