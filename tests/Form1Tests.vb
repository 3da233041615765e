' Each test runs Form1 as the program does: fill View and Export-Pfad, then click Export, against the
' SQL Server stand-in from stubs/, which the run starts once.
Public Class Form1Tests
    Shared ReadOnly Folder As String = IO.Path.GetTempPath() & "PririVio.Tests/"

    Shared Sub New()
        Dim listener = SqlServer.Listen()
        Dim server As New Threading.Thread(Sub() SqlServer.Serve(listener))
        server.IsBackground = True
        server.Start()
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        IO.Directory.CreateDirectory(Folder & "Dokumente")
        ' Form1 reads views.txt beside the running program, which here is the test host.
        IO.File.Copy("views.txt", IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "views.txt"), True)
        PririVio.My.MySettings.Default("Data_Export_Path") = Folder
    End Sub

    Function Export(view As String) As Form1
        Dim form As New Form1
        form.Show()
        form.ComboBox1.Text = view
        form.TextBox1.Text = Folder
        form.Button1.PerformClick()
        Return form
    End Function

    <Fact>
    Sub Start_ListsTheViewsAndTheExportPath()
        Using form As New Form1
            form.Show()
            Assert.Equal({"GRC_Export_5_Dokumente", "Export_Dokument"}, form.ComboBox1.Items.Cast(Of String)())
            Assert.Equal(Folder, form.TextBox1.Text)
        End Using
    End Sub

    <Fact>
    Sub Export_WritesCsvXlsxAndXmlWithoutDocImage()
        Using form = Export("Export_Dokument")
            Assert.Equal("Done", form.ToolStripStatusLabel1.Text)
            Dim csv As Byte() = IO.File.ReadAllBytes(Folder & "Export_Dokument.csv")
            Assert.Equal({&HEF, &HBB, &HBF}, csv.Take(3).Select(Function(b) CInt(b)))
            Assert.Equal({"DokumentNr;Titel;Dateiname", "1;Richtlinie;richtlinie.txt", "2;""Risiken; """"Q4"""""";risiken.csv"},
                         Text.Encoding.UTF8.GetString(csv, 3, csv.Length - 3).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
            Using book As New ClosedXML.Excel.XLWorkbook(Folder & "Export_Dokument.xlsx")
                Dim sheet = book.Worksheet(1)
                Assert.Equal(3, sheet.LastColumnUsed().ColumnNumber())
                Assert.Equal("Dateiname", sheet.Cell(1, 3).GetString())
                Assert.Equal(2, sheet.Cell(3, 1).GetValue(Of Integer)())
                Assert.Equal("risiken.csv", sheet.Cell(3, 3).GetString())
            End Using
            Dim xml As New DataSet
            xml.ReadXml(Folder & "Export_Dokument.xml")
            Assert.Equal("Risiken; ""Q4""", xml.Tables("Export_Dokument").Rows(1)("Titel"))
            Assert.DoesNotContain("DocImage", IO.File.ReadAllText(Folder & "Export_Dokument.xml"))
        End Using
    End Sub

    <Fact>
    Sub Export_ShowsWhyTheViewCannotBeRead()
        Using form = Export("Keine_View")
            ' Under Mono the exception's message repeats the server's text, so only its start is compared.
            Assert.StartsWith("Invalid object name 'Keine_View'.", form.ToolStripStatusLabel1.Text)
        End Using
    End Sub

    <Fact>
    Sub Export_SavesTheDocumentsOfTheListedRows()
        ' A longer file from an earlier export is replaced; row 3 lists a document that Dokument lacks.
        IO.File.WriteAllText(Folder & "Dokumente/2_risiken.csv", New String("X"c, 200))
        Using form = Export("GRC_Export_5_Dokumente")
            Assert.Equal("1 document(s) not saved", form.ToolStripStatusLabel1.Text)
            Assert.Equal("Risiko;Stufe" & vbLf & "Ausfall;hoch" & vbLf, IO.File.ReadAllText(Folder & "Dokumente/2_risiken.csv"))
            Assert.Equal({"1_richtlinie.txt", "2_risiken.csv"}, IO.Directory.GetFiles(Folder & "Dokumente").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
        End Using
    End Sub
End Class
