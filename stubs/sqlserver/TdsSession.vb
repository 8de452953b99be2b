' Stands in for Microsoft SQL Server (a TDS listener over SQLite) for 003's tests and runs:
' one client connection speaking TDS 7.4, its statements run on SQLite.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Public Class TdsSession

    ' VERSION 16.0.2000, ENCRYPTION not supported, INSTOPT, THREADID, MARS off.
    Private Shared ReadOnly PreloginReply As Byte() = {0, 0, &H1A, 0, 6, 1, 0, &H20, 0, 1, 2, 0, &H21, 0, 1, 3, 0, &H22, 0, 0, 4, 0, &H22, 0, 1, &HFF,
                                                       &H10, 0, 7, &HD0, 0, 0, 2, 0, 0}
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly BaseDate As New DateTime(1900, 1, 1)
    Private Shared ReadOnly DateFormats As String() = {"yyyyMMdd HH:mm:ss.FFF", "yyyyMMdd HH:mm", "yyyyMMdd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
                                                       "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyy-MM-dd"}

    ' Declared SQLite column type (without size) to the type SqlClient gets; anything else is text.
    Private Shared ReadOnly DeclaredTypes As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase) From {
        {"INT", GetType(Integer)}, {"INTEGER", GetType(Integer)}, {"SMALLINT", GetType(Integer)}, {"TINYINT", GetType(Integer)},
        {"BIGINT", GetType(Long)}, {"REAL", GetType(Single)}, {"FLOAT", GetType(Double)}, {"BIT", GetType(Boolean)},
        {"DATETIME", GetType(DateTime)}, {"SMALLDATETIME", GetType(DateTime)}}

    Private ReadOnly m_client As TcpClient
    Private ReadOnly m_stream As NetworkStream
    Private ReadOnly m_db As SqliteConnection
    Private ReadOnly m_out As New MemoryStream
    Private ReadOnly m_w As BinaryWriter
    Private ReadOnly m_options As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Private m_packetSize As Integer = 4096

    Public Sub New(ByVal client As TcpClient, ByVal connect As String)
        m_client = client
        m_stream = client.GetStream()
        m_db = Open(connect)
        m_w = New BinaryWriter(m_out, Encoding.Unicode)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim status As Byte = 0
                Dim message As Byte() = ReadMessage(status)
                ' Bit 0x08: the client's pool reuses the connection; only the SET options reset.
                If (status And 8) <> 0 Then m_options.Clear()
                Select Case message(0)
                    Case &H12
                        m_w.Write(PreloginReply)
                    Case &H10
                        Login(message)
                    Case &H1
                        Dim headers As Integer = BitConverter.ToInt32(message, 1)
                        Execute(Encoding.Unicode.GetString(message, 1 + headers, message.Length - 1 - headers), Nothing, False)
                    Case &H3
                        Rpc(New BinaryReader(New MemoryStream(message, 1, message.Length - 1)))
                    Case &H6
                        ' Requests run to completion before the next message is read, so an
                        ' attention cancels nothing and only gets its acknowledging DONE.
                        Done(&HFD, &H20, 0, 0)
                    Case Else
                        ' Bulk load (type 7) and transaction manager (type 0x0E) requests end here
                        ' with an error, where SQL Server carries them out.
                        WriteError("Request type " & message(0) & " is not supported.")
                        Done(&HFD, 2, 0, 0)
                End Select
                Send()
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            m_db.Dispose()
            m_client.Close()
        End Try
    End Sub

    ' One message: packet type in byte 0, then the joined packet bodies.
    Private Function ReadMessage(ByRef status As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            m_stream.ReadExactly(header)
            If body.Length = 0 Then body.WriteByte(header(0))
            status = status Or header(1)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            m_stream.ReadExactly(data)
            body.Write(data)
        Loop Until (header(1) And 1) <> 0
        Return body.ToArray()
    End Function

    Private Sub Send()
        Dim data As Byte() = m_out.ToArray()
        m_out.SetLength(0)
        Dim position As Integer = 0
        Dim id As Integer = 1
        Do
            Dim length As Integer = Math.Min(m_packetSize - 8, data.Length - position)
            Dim last As Boolean = position + length = data.Length
            m_stream.Write(New Byte() {4, CByte(If(last, 1, 0)), CByte((length + 8) >> 8), CByte((length + 8) And &HFF), 0, 0, CByte(id And &HFF), 0})
            m_stream.Write(data, position, length)
            position += length
            id += 1
        Loop Until position = data.Length
    End Sub

    Private Sub Login(ByVal message As Byte())
        ' Offsets are counted from the LOGIN7 record, which starts at byte 1 here.
        Dim requested As Integer = BitConverter.ToInt32(message, 9)
        Dim database As String = Encoding.Unicode.GetString(message, 1 + BitConverter.ToUInt16(message, 69), 2 * BitConverter.ToUInt16(message, 71))
        ' Any login succeeds here: the user name and password go unread, and the requested
        ' database is reported as current without checking that it exists, where SQL Server checks
        ' both.
        Token(&HE3, Sub()
                        m_w.Write(CByte(1))
                        BVarChar(If(database = "", "master", database))
                        BVarChar("master")
                    End Sub)
        Token(&HE3, Sub()
                        m_w.Write(New Byte() {7, 5})
                        m_w.Write(Collation)
                        m_w.Write(CByte(0))
                    End Sub)
        Token(&HAD, Sub()
                        m_w.Write(New Byte() {1, &H74, 0, 0, 4})
                        BVarChar("SQLite TDS listener")
                        m_w.Write(New Byte() {16, 0, 7, &HD0})
                    End Sub)
        Token(&HE3, Sub()
                        m_w.Write(CByte(4))
                        BVarChar(requested.ToString())
                        BVarChar(m_packetSize.ToString())
                    End Sub)
        Done(&HFD, 0, 0, 0)
        ' The client's requested packet size is taken as it is, where SQL Server keeps it between
        ' 512 and 32767 bytes.
        m_packetSize = requested
    End Sub

    ' Only sp_executesql: the statement, the declarations, then the named parameters.
    Private Sub Rpc(ByVal rd As BinaryReader)
        rd.ReadBytes(rd.ReadInt32() - 4)
        Dim nameLength As Integer = rd.ReadUInt16()
        Dim procedure As String = If(nameLength = &HFFFF, "#" & rd.ReadUInt16(), Encoding.Unicode.GetString(rd.ReadBytes(2 * nameLength)))
        rd.ReadUInt16()
        Dim params As New List(Of KeyValuePair(Of String, Object))
        Try
            Do While rd.BaseStream.Position < rd.BaseStream.Length
                Dim name As String = Encoding.Unicode.GetString(rd.ReadBytes(2 * rd.ReadByte()))
                ' The status byte, with its by-reference (output) flag, is skipped, so output
                ' parameters never come back in RETURNVALUE tokens as they would from SQL Server.
                rd.ReadByte()
                params.Add(New KeyValuePair(Of String, Object)(name, ReadValue(rd)))
            Loop
            If procedure <> "#10" Then Throw New InvalidOperationException("Could not find stored procedure '" & procedure & "'.")
        Catch ex As Exception
            WriteError(ex.Message)
            Done(&HFE, 2, &HE0, 0)
            Return
        End Try
        Execute(CStr(params(0).Value), params.GetRange(2, params.Count - 2), True)
    End Sub

    Private Shared Function ReadValue(ByVal rd As BinaryReader) As Object
        Dim type As Byte = rd.ReadByte()
        Dim bytes As Byte()
        Select Case type
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                rd.ReadByte()
                bytes = rd.ReadBytes(rd.ReadByte())
                If bytes.Length = 0 Then Return DBNull.Value
                If type = &H68 Then Return bytes(0) <> 0
                If type = &H6D Then Return If(bytes.Length = 4, Double.Parse(BitConverter.ToSingle(bytes).ToString("R", Invariant), Invariant), BitConverter.ToDouble(bytes))
                If type = &H6F Then Return BaseDate.AddDays(BitConverter.ToInt32(bytes)).AddMilliseconds(BitConverter.ToUInt32(bytes, 4) / 0.3)
                Return If(bytes.Length = 8, BitConverter.ToInt64(bytes), If(bytes.Length = 4, BitConverter.ToInt32(bytes), If(bytes.Length = 2, BitConverter.ToInt16(bytes), CInt(bytes(0)))))
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                Dim max As Integer = rd.ReadUInt16()
                rd.ReadBytes(5)
                If max = &HFFFF Then
                    If rd.ReadInt64() = -1 Then Return DBNull.Value
                    Dim plp As New MemoryStream
                    Dim chunk As Integer = rd.ReadInt32()
                    Do While chunk > 0
                        plp.Write(rd.ReadBytes(chunk))
                        chunk = rd.ReadInt32()
                    Loop
                    bytes = plp.ToArray()
                Else
                    Dim length As Integer = rd.ReadUInt16()
                    If length = &HFFFF Then Return DBNull.Value
                    bytes = rd.ReadBytes(length)
                End If
            Case &H63 ' NTEXT
                rd.ReadInt32()
                rd.ReadBytes(5)
                Dim length As Integer = rd.ReadInt32()
                If length = -1 Then Return DBNull.Value
                bytes = rd.ReadBytes(length)
            Case Else
                ' Decimal, binary, GUID, varchar and the newer date and time parameter types all
                ' fail here, though SQL Server accepts them.
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not supported.")
        End Select
        Return Encoding.Unicode.GetString(bytes)
    End Function

    ' Runs each statement of a batch (or of sp_executesql when inProc); the first error ends it.
    Private Sub Execute(ByVal sql As String, ByVal params As List(Of KeyValuePair(Of String, Object)), ByVal inProc As Boolean)
        Dim doneToken As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
        Dim start As Long = 0
        Dim status As Integer = 0
        Try
            For Each statement As String In Translator.Statements(sql)
                Dim setOption As Match = Translator.SetOption.Match(statement)
                If setOption.Success Then
                    ' Only FMTONLY and NO_BROWSETABLE change later replies; with NOCOUNT ON, for
                    ' one, DONE still carries row counts, which SQL Server leaves out.
                    m_options(setOption.Groups(1).Value) = setOption.Groups(2).Value.Trim().Equals("ON", StringComparison.OrdinalIgnoreCase)
                    Continue For
                End If
                start = m_out.Length
                Using cmd As SqliteCommand = m_db.CreateCommand()
                    cmd.CommandText = statement
                    If params IsNot Nothing Then
                        For Each p As KeyValuePair(Of String, Object) In params
                            cmd.Parameters.AddWithValue(p.Key, p.Value)
                        Next
                    End If
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        If r.FieldCount > 0 Then
                            Done(doneToken, &H11, &HC1, WriteResult(r))
                        ElseIf Regex.IsMatch(statement, "^(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase) Then
                            ' Updates and deletes also report command 0xC3, the insert code, where
                            ' SQL Server sends 0xC5 for UPDATE and 0xC4 for DELETE.
                            Done(doneToken, &H11, &HC3, r.RecordsAffected)
                        Else
                            Done(doneToken, 1, 0, 0)
                        End If
                    End Using
                End Using
            Next
        Catch ex As Exception
            ' SQL Server would go on with the rest of the batch after many statement errors, such
            ' as a constraint violation, unless XACT_ABORT is on.
            m_out.SetLength(start)
            m_out.Position = start
            WriteError(ex.Message)
            status = 2
        End Try
        If inProc Then
            m_w.Write(CByte(&H79))
            m_w.Write(0)
            Done(&HFE, status, &HE0, 0)
        Else
            Done(&HFD, status, 0, 0)
        End If
    End Sub

    ' COLMETADATA, with SET FMTONLY ON nothing more, else the rows; TABNAME and COLINFO for
    ' SET NO_BROWSETABLE ON. Returns the number of rows.
    Private Function WriteResult(ByVal r As SqliteDataReader) As Integer
        Dim schema As DataTable = r.GetSchemaTable()
        Dim count As Integer = r.FieldCount
        Dim rows As New List(Of Object())
        Do While Not m_options.GetValueOrDefault("FMTONLY") AndAlso r.Read()
            Dim row(count - 1) As Object
            r.GetValues(row)
            rows.Add(row)
        Loop
        Dim types(count - 1) As Type
        Dim plp(count - 1) As Boolean
        For i As Integer = 0 To count - 1
            Dim column As Integer = i
            If schema.Rows(i)("BaseColumnName") Is DBNull.Value Then
                ' An expression: typed from its values.
                Dim values As List(Of Object) = rows.Select(Function(row) row(column)).Where(Function(v) v IsNot DBNull.Value).ToList()
                If values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is Long) Then
                    types(i) = If(values.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), GetType(Integer), GetType(Long))
                ElseIf values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
                    types(i) = GetType(Double)
                Else
                    types(i) = GetType(String)
                End If
            ElseIf Not DeclaredTypes.TryGetValue(CStr(schema.Rows(i)("DataTypeName")), types(i)) Then
                types(i) = GetType(String)
            End If
            For Each row As Object() In rows
                row(i) = ToType(row(i), types(i))
                If TypeOf row(i) Is String AndAlso CStr(row(i)).Length > 4000 Then plp(i) = True
            Next
        Next

        m_w.Write(CByte(&H81))
        m_w.Write(CUShort(count))
        For i As Integer = 0 To count - 1
            m_w.Write(0)
            ' Every column is flagged nullable, NOT NULL ones included, where SQL Server reports
            ' each column's declared nullability.
            m_w.Write(CUShort(If(True.Equals(schema.Rows(i)("IsAutoIncrement")), &H19, &H9)))
            Select Case types(i)
                Case GetType(Integer) : m_w.Write(New Byte() {&H26, 4})
                Case GetType(Long) : m_w.Write(New Byte() {&H26, 8})
                Case GetType(Single) : m_w.Write(New Byte() {&H6D, 4})
                Case GetType(Double) : m_w.Write(New Byte() {&H6D, 8})
                Case GetType(Boolean) : m_w.Write(New Byte() {&H68, 1})
                Case GetType(DateTime) : m_w.Write(New Byte() {&H6F, 8})
                Case Else
                    m_w.Write(CByte(&HE7))
                    ' Every text column is described as nvarchar (4000 characters, or max when a
                    ' value is longer) whatever its declared type and length, where SQL Server
                    ' reports the declared ones.
                    m_w.Write(CUShort(If(plp(i), &HFFFF, 8000)))
                    m_w.Write(Collation)
            End Select
            BVarChar(r.GetName(i))
        Next

        If m_options.GetValueOrDefault("NO_BROWSETABLE") Then
            Dim tables As List(Of String) = schema.Rows.Cast(Of DataRow)().Select(Function(s) TryCast(s("BaseTableName"), String)).Where(Function(t) t IsNot Nothing).Distinct().ToList()
            Token(&HA4, Sub()
                            For Each table As String In tables
                                m_w.Write(CByte(1))
                                USVarChar(table)
                            Next
                        End Sub)
            Token(&HA5, Sub()
                            For i As Integer = 0 To count - 1
                                Dim s As DataRow = schema.Rows(i)
                                Dim baseName As String = TryCast(s("BaseColumnName"), String)
                                Dim renamed As Boolean = baseName IsNot Nothing AndAlso Not baseName.Equals(r.GetName(i), StringComparison.OrdinalIgnoreCase)
                                m_w.Write(CByte(i + 1))
                                m_w.Write(CByte(tables.IndexOf(TryCast(s("BaseTableName"), String)) + 1))
                                m_w.Write(CByte(If(baseName Is Nothing, 4, 0) Or If(True.Equals(s("IsKey")), 8, 0) Or If(renamed, &H20, 0)))
                                If renamed Then BVarChar(baseName)
                            Next
                        End Sub)
        End If

        For Each row As Object() In rows
            m_w.Write(CByte(&HD1))
            For i As Integer = 0 To count - 1
                WriteValue(row(i), types(i), plp(i))
            Next
        Next
        Return rows.Count
    End Function

    ' A stored value as the column's type, converting as SQL Server would; throws when it can't.
    ' Empty text is 0 in a number or bit column.
    Private Shared Function ToType(ByVal value As Object, ByVal type As Type) As Object
        If value Is DBNull.Value Then Return value
        If TypeOf value Is String AndAlso CStr(value).Trim() = "" AndAlso type IsNot GetType(String) AndAlso type IsNot GetType(DateTime) Then value = 0
        Select Case type
            Case GetType(DateTime)
                Return ParseDate(Convert.ToString(value, Invariant))
            Case GetType(Boolean)
                Dim b As Boolean
                If TypeOf value Is String AndAlso Boolean.TryParse(CStr(value).Trim(), b) Then Return b
                Return Convert.ToDouble(value, Invariant) <> 0
            Case GetType(String)
                Return Convert.ToString(value, Invariant)
        End Select
        Return Convert.ChangeType(value, type, Invariant)
    End Function

    ' Text as SQL Server (us_english) reads it into a datetime: yyyyMMdd, ISO or m/d/y forms.
    Private Shared Function ParseDate(ByVal s As String) As DateTime
        Dim d As DateTime
        If DateTime.TryParseExact(s.Trim(), DateFormats, Invariant, DateTimeStyles.None, d) Then Return d
        Return DateTime.Parse(s, CultureInfo.GetCultureInfo("en-US"))
    End Function

    ' Opens the database with the collation its DATETIME columns are declared with: values
    ' compare as datetimes (to 1/300 s), or as text when they are no dates.
    Public Shared Function Open(ByVal connect As String) As SqliteConnection
        Dim db As New SqliteConnection(connect)
        db.Open()
        db.CreateCollation("SQLDATETIME", Function(a As String, b As String)
                                              Try
                                                  Return Math.Round(ParseDate(a).Ticks / 33333.333333333336).CompareTo(Math.Round(ParseDate(b).Ticks / 33333.333333333336))
                                              Catch ex As FormatException
                                                  Return String.CompareOrdinal(a, b)
                                              End Try
                                          End Function)
        ' The CHECK of number, bit and date columns: a value their type can't read is refused with
        ' SQL Server's conversion error.
        db.CreateFunction(Of Object, String, Boolean)("converts", Function(value As Object, declared As String)
                                                                     Try
                                                                         ToType(value, DeclaredTypes(declared))
                                                                         Return True
                                                                     Catch ex As Exception
                                                                         Throw New InvalidCastException("Conversion failed when converting the nvarchar value '" & Convert.ToString(value, Invariant) & "' to data type " & declared.ToLower() & ".")
                                                                     End Try
                                                                 End Function, True)
        Return db
    End Function

    Private Sub WriteValue(ByVal value As Object, ByVal type As Type, ByVal plp As Boolean)
        If value Is DBNull.Value Then
            If type IsNot GetType(String) Then
                m_w.Write(CByte(0))
            ElseIf plp Then
                m_w.Write(-1L)
            Else
                m_w.Write(&HFFFFUS)
            End If
            Return
        End If
        Select Case type
            Case GetType(Integer) : m_w.Write(CByte(4)) : m_w.Write(CInt(value))
            Case GetType(Long) : m_w.Write(CByte(8)) : m_w.Write(CLng(value))
            Case GetType(Single) : m_w.Write(CByte(4)) : m_w.Write(CSng(value))
            Case GetType(Double) : m_w.Write(CByte(8)) : m_w.Write(CDbl(value))
            Case GetType(Boolean) : m_w.Write(CByte(1)) : m_w.Write(CBool(value))
            Case GetType(DateTime)
                Dim d As DateTime = CDate(value)
                Dim days As Integer = (d.Date - BaseDate).Days
                Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                If ticks >= 25920000 Then
                    days += 1
                    ticks = 0
                End If
                m_w.Write(CByte(8))
                m_w.Write(days)
                m_w.Write(CUInt(ticks))
            Case Else
                Dim bytes As Byte() = Encoding.Unicode.GetBytes(CStr(value))
                If plp Then
                    m_w.Write(CLng(bytes.Length))
                    If bytes.Length > 0 Then m_w.Write(bytes.Length)
                    m_w.Write(bytes)
                    m_w.Write(0)
                Else
                    m_w.Write(CUShort(bytes.Length))
                    m_w.Write(bytes)
                End If
        End Select
    End Sub

    Private Sub WriteError(ByVal message As String)
        Token(&HAA, Sub()
                        ' Every error carries number 50000, state 1 and class 16, where SQL Server
                        ' sends each error's own number, state and severity.
                        m_w.Write(50000)
                        m_w.Write(New Byte() {1, 16})
                        USVarChar(message)
                        BVarChar("sqlserver")
                        BVarChar("")
                        m_w.Write(1)
                    End Sub)
    End Sub

    ' A token whose u16 length follows its type byte.
    Private Sub Token(ByVal type As Byte, ByVal body As Action)
        m_w.Write(type)
        Dim at As Long = m_out.Position
        m_w.Write(0US)
        body()
        Dim after As Long = m_out.Position
        m_out.Position = at
        m_w.Write(CUShort(after - at - 2))
        m_out.Position = after
    End Sub

    Private Sub Done(ByVal token As Byte, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        m_w.Write(token)
        m_w.Write(CUShort(status))
        m_w.Write(CUShort(command))
        m_w.Write(count)
    End Sub

    Private Sub BVarChar(ByVal s As String)
        m_w.Write(CByte(s.Length))
        m_w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub USVarChar(ByVal s As String)
        m_w.Write(CUShort(s.Length))
        m_w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

End Class
