Namespace Global.XLSLib
    Public Class clsXLSLib
        ' Writes the table as one worksheet: a header row of column names, then one row per data row.
        Public Sub Write_Excel(filename As String, table As DataTable)
            Using workbook As New ClosedXML.Excel.XLWorkbook
                workbook.Worksheets.Add(table)
                workbook.SaveAs(filename)
            End Using
        End Sub
    End Class
End Namespace
