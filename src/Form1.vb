' Exports the rows of a database view chosen in the form to CSV, Excel and XML files, and for one
' view also saves each row's stored document to disk. Form1_Load fills the view list from a text
' file. Button1_Click calls Export_Data, which loads the view into dsDaten through Get_Tabledata
' and then passes its first table to the three writers. When the view is "GRC_Export_5_Dokumente",
' each row is then handed to Get_Dokument. The progress bar and status label are updated between
' steps, with DoEvents so the form repaints during the work.
Imports XLSLib

Public Class Form1
    ''' <summary>
    ''' Shared by every method here: Get_Tabledata fills it, Export_Data writes it out, and
    ''' Button1_Click reads Tables(0) for the document loop.
    ''' </summary>
    Public dsDaten As New Data.DataSet

    Dim Connectionstring As String = My.Settings.DBConn
    ''' <summary>
    ''' Replaced with a new adapter on each Get_Tabledata call.
    ''' </summary>
    Public dadaten As System.Data.SqlClient.SqlDataAdapter

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' views.txt must sit in the startup folder. Input splits on commas as well as line breaks,
        ' so each field becomes one list entry.
        FileOpen(1, Application.StartupPath & "\views.txt", OpenMode.Input)
        Dim strView As String

        Do While Not EOF(1) 'bis Ende Datei
            Input(1, strView)
            ComboBox1.Items.Add(strView)
        Loop
        FileClose(1)

        ' Export_Data appends the view name straight to this text, so it needs a trailing path
        ' separator for the files to land inside the folder.
        TextBox1.Text = My.Settings.Data_Export_Path

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Export_Data()
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
            Exit Sub
        End Try


        ToolStripStatusLabel1.Text = "Dokument-Export"
        ' Minimum was set to 1 by Export_Data. With 3 rows, Maximum becomes 4 and the loop raises
        ' Value from 1 to 4.
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Maximum = dsDaten.Tables(0).Rows.Count + 1
        Application.DoEvents()
        Dim NotSaved As Integer = 0
        If ComboBox1.Text = "GRC_Export_5_Dokumente" Then
            For Each dr As DataRow In dsDaten.Tables(0).Rows
                ' Get_Dokument returns "" on any failure, which is what counts a row as not saved.
                If Get_Dokument(dr.Item(0), dr.Item("Filename")) = "" Then NotSaved += 1
                ToolStripProgressBar1.Value += 1
                Application.DoEvents()
            Next
        End If
        ' Brings the bar to full even when the view is not the document view and the loop never
        ' runs.
        ToolStripProgressBar1.Value = dsDaten.Tables(0).Rows.Count + 1
        ToolStripStatusLabel1.Text = If(NotSaved = 0, "Done", NotSaved & " document(s) not saved")
    End Sub

    Sub Export_Data()
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 100
        ToolStripProgressBar1.Value = 25
        dsDaten.Tables.Clear()
        ToolStripProgressBar1.Value = 25
        ToolStripStatusLabel1.Text = "Get Data"
        Application.DoEvents()

        ' Closing brackets are doubled so the name stays one bracketed identifier. For example,
        ' "a]b" becomes "[a]]b]". Passing SQL makes Get_Tabledata use it instead of building its
        ' own query.
        Get_Tabledata(ComboBox1.Text, , "Select * from [" & ComboBox1.Text.Replace("]", "]]") & "]")
        If ComboBox1.Text = "Export_Dokument" Then
            ' Drops the DocImage column before all three files are written. Columns.Remove throws
            ' if that column is absent.
            dsDaten.Tables(0).Columns.Remove("DocImage")
        End If
        ToolStripProgressBar1.Value = 50
        ToolStripStatusLabel1.Text = "Export CSV"
        Application.DoEvents()

        DataTable2CSV(dsDaten.Tables(0), TextBox1.Text & ComboBox1.Text & ".csv", ";")
        ToolStripProgressBar1.Value = 75
        ToolStripStatusLabel1.Text = "Export Excel"

        Application.DoEvents()
        DatatableToExcel(dsDaten.Tables(0), TextBox1.Text & ComboBox1.Text & ".xlsx")
        ToolStripProgressBar1.Value = 100
        ToolStripStatusLabel1.Text = "Export XML"

        Application.DoEvents()
        DatatableToXml(dsDaten, TextBox1.Text & ComboBox1.Text & ".xml")
        ToolStripProgressBar1.Value = 100
        ToolStripStatusLabel1.Text = "Done"

        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Errors are passed on to the caller; dsDaten then holds whatever was filled before the failure.
    ''' </summary>
    Sub Get_Tabledata(tablename As String, Optional wherestatement As String = "", Optional SQL As String = "", Optional args As String = "", Optional SP As Boolean = False, Optional SP_Params As DataTable = Nothing)
        Try
            ' Both clears are needed: Fill adds a table named after tablename, so earlier tables
            ' are removed first.
            dsDaten.Clear()
            dsDaten.Tables.Clear()
            dadaten = New SqlClient.SqlDataAdapter(SQL, Connectionstring)
            If SP Then
                Dim SP_cmd As New SqlClient.SqlCommand
                Dim SP_Connection As New SqlClient.SqlConnection
                SP_Connection.ConnectionString = Connectionstring
                SP_cmd.CommandType = CommandType.StoredProcedure
                SP_cmd.CommandText = tablename


                For Each drParam As DataRow In SP_Params.Rows
                    SP_cmd.Parameters.Add(drParam.Item("Paramname"), SqlDbType.VarChar)
                    SP_cmd.Parameters(SP_cmd.Parameters.Count - 1).Value = drParam.Item("Paramvalue")
                Next
                SP_cmd.Connection = SP_Connection
                Try
                    dadaten.SelectCommand = SP_cmd
                    ' If filling from the procedure fails, it is run once as a non-query. Control
                    ' then falls through to the SQL or table query below.
                    dadaten.Fill(dsDaten, tablename)
                    Exit Sub
                Catch ex As Exception
                    SP_Connection.Open()
                    SP_cmd.ExecuteNonQuery()
                    SP_Connection.Close()
                End Try
            End If
            If SQL <> "" Then


                ' Every "&ARGS&" marker is replaced. When args is left at its default, the markers
                ' are removed.
                SQL = SQL.Replace("&ARGS&", args)
                dadaten = New SqlClient.SqlDataAdapter(SQL, Connectionstring)
            Else
                dadaten = New SqlClient.SqlDataAdapter("select * from [" & tablename & "] " & wherestatement, Connectionstring)
            End If
            dadaten.Fill(dsDaten, tablename)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Sub DatatableToXml(ByRef ds As DataSet, filename As String)
        ' Writes every table in the dataset. After Export_Data that is the single loaded table.
        ds.WriteXml(filename)
    End Sub

    Public Sub DataTable2CSV(table As DataTable, filename As String, sepChar As String)

        ' Encoding.UTF8 writes a byte order mark at the start of the file. The header line is
        ' written without quoting.
        Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(filename, False, System.Text.Encoding.UTF8, 1024)

            Dim sep As String = ""
            Dim builder As New System.Text.StringBuilder
            For Each col As DataColumn In table.Columns
                builder.Append(sep).Append(col.ColumnName)
                sep = sepChar
            Next
            writer.WriteLine(builder.ToString())

            ' The separator's characters, quote, CR and LF are the characters that force quoting.
            ' For example, with ";" the value a"b;c is written as "a""b;c".
            Dim quoteChars As Char() = (sepChar & """" & vbCr & vbLf).ToCharArray
            Dim dr As DataRow
            For Each dr In table.Rows
                sep = ""
                builder = New System.Text.StringBuilder

                Dim col As DataColumn
                For Each col In table.Columns
                    ' DBNull values append as empty fields. A value holding the separator, a quote or a
                    ' line break is put in quotes, with its quotes doubled.
                    Dim value As String = dr(col.ColumnName).ToString
                    If value.IndexOfAny(quoteChars) >= 0 Then value = """" & value.Replace("""", """""") & """"
                    builder.Append(sep).Append(value)
                    sep = sepChar
                Next
                writer.WriteLine(builder.ToString())

            Next

        End Using

    End Sub


    Public Shared Function DatatableToExcel(ByVal aDataTable As DataTable, aOutputFilename As String) As Boolean

        Dim exp As New clsXLSLib
        exp.Write_Excel(aOutputFilename, aDataTable)
        Exit Function
    End Function
    Public Function Get_Dokument(DokumentNr As Integer, Dateiname As String) As String
        ' The folder comes from the saved setting, not from TextBox1.
        Dim Filename As String = My.Settings.Data_Export_Path & "\Dokumente\" & DokumentNr.ToString & "_"
        Dim objConnection As New SqlClient.SqlConnection
        ' Str puts a leading space before a non-negative number, which SQL Server tolerates in the
        ' comparison.
        Dim adp_PDF As New SqlClient.SqlDataAdapter("Select * From Dokument where DokumentNr=" & Str(DokumentNr), objConnection)
        Dim builder As New SqlClient.SqlCommandBuilder(adp_PDF)
        Dim dspdf As New DataSet


        Try
            objConnection.ConnectionString = My.Settings.DBConn

            objConnection.Open()
            adp_PDF.Fill(dspdf, "Dokument")
            ' A missing row throws here, and that case returns "".
            Dim aRow As DataRow = dspdf.Tables(0).Rows(0)
            ' The content is taken from column 16 and the name suffix from column 6. For example,
            ' number 42 with "a.pdf" gives <path>\Dokumente\42_a.pdf.
            Dim arrBytes As Byte() = aRow.Item(16)
            Filename = Filename + aRow.Item(6)

            ' FileMode.Create overwrites an existing file. A missing Dokumente folder throws,
            ' which returns "".
            Dim FrmFile As New System.IO.FileStream(Filename, IO.FileMode.Create, System.IO.FileAccess.Write)
            FrmFile.Write(arrBytes, 0, arrBytes.Length)
            FrmFile.Close()
            FrmFile = Nothing
        Catch ex As Exception
            Return ""
        Finally
            ' Runs on both the success path and the failure path.
            objConnection.Close()
            objConnection = Nothing

        End Try

        builder = Nothing
        dspdf = Nothing
        adp_PDF = Nothing

        Return Filename
    End Function


End Class
