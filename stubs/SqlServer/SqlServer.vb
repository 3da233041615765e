' Stand-in for Microsoft SQL Server, which can't be had here. It listens on localhost:1433, speaks
' as much TDS 7.4 as Mono's SqlClient needs, and answers "Select * from [<view>]" and
' "Select * From <table> where <filter>" from the DataSet in SqlServer.xml beside it.
Public Module SqlServer
    Dim Data As New DataSet
    ''' <summary>
    ''' Only these two query shapes are understood; SQL Server would parse any T-SQL, while here
    ''' every other text gets error 208, "Invalid object name".
    ''' </summary>
    Dim Query As New Regex("^\s*select \* from (?:\[((?:[^\]]|\]\])*)\]|(\w+))\s*(?:where (.*))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    Sub Main()
        Serve(Listen())
    End Sub

    Function Listen() As TcpListener
        Data.ReadXml(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.xml"))
        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Return listener
    End Function

    Sub Serve(listener As TcpListener)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Talk(client.GetStream()))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Sub Talk(stream As NetworkStream)
        Using stream
            Do
                Dim type As Byte
                Dim request As Byte() = Receive(stream, type)
                If request Is Nothing Then Exit Sub
                Dim answer As New IO.MemoryStream
                Dim w As New IO.BinaryWriter(answer)
                Select Case type
                    Case &H12 ' PRELOGIN: VERSION, ENCRYPTION 2 (not supported), INSTOPT, THREADID (empty), MARS
                        w.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF, 14, 0, 0, 0, 0, 0, 2, 0, 0})
                    ' Any login is accepted without checking the user name or password, unlike SQL
                    ' Server.
                    Case &H10 ' LOGIN7
                        Dim name As Byte() = Text.Encoding.Unicode.GetBytes("SqlServer")
                        w.Write(CByte(&HAD))
                        w.Write(CShort(10 + name.Length))
                        w.Write(New Byte() {1, &H74, 0, 0, 4, name.Length \ 2})
                        w.Write(name)
                        w.Write(New Byte() {14, 0, 0, 0})
                        Done(w, 0, 0)
                    Case &H1 ' SQL batch: the text follows ALL_HEADERS
                        Dim skip As Integer = BitConverter.ToInt32(request, 0)
                        Batch(w, Text.Encoding.Unicode.GetString(request, skip, request.Length - skip))
                    ' Other packet types, such as RPC requests or attention, get no answer in this
                    ' stub, whereas SQL Server answers them.
                    Case Else
                        Continue Do
                End Select
                Send(stream, answer.ToArray())
            Loop
        End Using
    End Sub

    Sub Batch(w As IO.BinaryWriter, sql As String)
        Dim m As Match = Query.Match(sql)
        Dim name As String = m.Groups(1).Value.Replace("]]", "]") & m.Groups(2).Value
        If Not m.Success OrElse Not Data.Tables.Contains(name) Then
            Dim message As Byte() = Text.Encoding.Unicode.GetBytes("Invalid object name '" & name & "'.")
            w.Write(CByte(&HAA))
            w.Write(CShort(14 + message.Length))
            w.Write(208)
            w.Write(New Byte() {1, 16})
            w.Write(CShort(message.Length \ 2))
            w.Write(message)
            w.Write(New Byte() {0, 0, 1, 0, 0, 0})
            Done(w, 2, 0)
            Exit Sub
        End If

        Dim table As DataTable = Data.Tables(name)
        ' The text after where goes to DataTable.Select, so it follows DataColumn expression
        ' syntax rather than T-SQL.
        Dim rows As DataRow() = table.Select(m.Groups(3).Value)
        w.Write(CByte(&H81))
        w.Write(CShort(table.Columns.Count))
        For Each column As DataColumn In table.Columns
            w.Write(0)
            w.Write(CShort(1))
            Select Case Type.GetTypeCode(column.DataType)
                Case TypeCode.Int32 : w.Write(New Byte() {&H26, 4})
                Case TypeCode.String : w.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
                Case Else : w.Write(New Byte() {&HA5, &HFF, &HFF})
            End Select
            w.Write(CByte(column.ColumnName.Length))
            w.Write(Text.Encoding.Unicode.GetBytes(column.ColumnName))
        Next

        For Each row As DataRow In rows
            w.Write(CByte(&HD1))
            For Each column As DataColumn In table.Columns
                Dim value As Object = row(column)
                Select Case Type.GetTypeCode(column.DataType)
                    Case TypeCode.Int32
                        If IsDBNull(value) Then
                            w.Write(CByte(0))
                        Else
                            w.Write(CByte(4))
                            w.Write(CInt(value))
                        End If
                    Case TypeCode.String
                        If IsDBNull(value) Then
                            w.Write(CUShort(&HFFFF))
                        Else
                            w.Write(CUShort(value.Length * 2))
                            w.Write(Text.Encoding.Unicode.GetBytes(value))
                        End If
                    Case Else ' varbinary(max) as PLP: total length, one chunk, terminator
                        If IsDBNull(value) Then
                            w.Write(-1L)
                        Else
                            w.Write(CLng(value.Length))
                            w.Write(value.Length)
                            w.Write(value)
                            w.Write(0)
                        End If
                End Select
            Next
        Next
        Done(w, &H10, rows.Length)
    End Sub

    Sub Done(w As IO.BinaryWriter, status As Short, count As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(CShort(&HC1))
        w.Write(count)
    End Sub

    Function Receive(stream As IO.Stream, ByRef type As Byte) As Byte()
        Dim message As New IO.MemoryStream
        Dim header(7) As Byte
        Do
            If Not Fill(stream, header) Then Return Nothing
            type = header(0)
            Dim payload(header(2) * 256 + header(3) - 9) As Byte
            If Not Fill(stream, payload) Then Return Nothing
            message.Write(payload, 0, payload.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Function Fill(stream As IO.Stream, buffer As Byte()) As Boolean
        Dim done As Integer = 0
        Do While done < buffer.Length
            Dim n As Integer = stream.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        Loop
        Return True
    End Function

    ' Answers go out as packets of type 4 of at most 4096 bytes; status 1 marks the last.
    Sub Send(stream As IO.Stream, message As Byte())
        Dim offset As Integer = 0
        Dim id As Integer = 1
        Do
            Dim size As Integer = Math.Min(4088, message.Length - offset)
            Dim last As Boolean = offset + size = message.Length
            stream.Write(New Byte() {4, If(last, 1, 0), (size + 8) \ 256, (size + 8) Mod 256, 0, 0, id Mod 256, 0}, 0, 8)
            stream.Write(message, offset, size)
            offset += size
            id += 1
        Loop Until offset = message.Length
    End Sub
End Module
