' Stand-in for the host's SQL Server database (TDS server for the KinderConnect program's calls); not the real product.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>A SQL Server error, sent back as an ERROR token; the connection stays usable.</summary>
Friend Class SqlFault
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Byte
    Public Sub New(number As Integer, message As String, Optional severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class

''' <summary>One result set: typed columns (Integer, Boolean, Date or String) and rows.</summary>
Friend Class ResultSet
    Public ReadOnly Names As New List(Of String)
    Public ReadOnly Types As New List(Of Type)
    Public ReadOnly Rows As New List(Of Object())
    Public Function Col(name As String, type As Type) As ResultSet
        Names.Add(name)
        Types.Add(type)
        Return Me
    End Function
    Public Sub Row(ParamArray values As Object())
        Rows.Add(values)
    End Sub
End Class

''' <summary>What a procedure or query produced: result sets, and the rows a write affected.</summary>
Friend Class Outcome
    Public ReadOnly Results As New List(Of ResultSet)
    Public Affected As Integer = -1
    Public Command As UShort       ' TDS CurCmd of the write: 195 insert, 196 delete, 197 update
    Public Shared Function Wrote(command As UShort, count As Integer) As Outcome
        Return New Outcome With {.Command = command, .Affected = count}
    End Function
    Public Shared Function Of1(rs As ResultSet) As Outcome
        Dim o As New Outcome()
        o.Results.Add(rs)
        Return o
    End Function
End Class

''' <summary>Builds a tabular-result message (packet type 4) out of TDS tokens.</summary>
Friend Class TokenWriter
    Private ReadOnly _ms As New MemoryStream()
    Private ReadOnly _w As New BinaryWriter(_ms, Encoding.Unicode)
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS
    Private Const SelectCmd As UShort = 193

    Public Function ToArray() As Byte()
        Return _ms.ToArray()
    End Function

    Private Sub BVarChar(s As String)
        _w.Write(CByte(s.Length))
        _w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        _w.Write(CByte(&HE3))
        _w.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length)))
        _w.Write(type)
        BVarChar(newValue)
        BVarChar(oldValue)
    End Sub

    Public Sub EnvChangeBytes(type As Byte, newValue As Byte(), oldValue As Byte())
        _w.Write(CByte(&HE3))
        _w.Write(CUShort(3 + newValue.Length + oldValue.Length))
        _w.Write(type)
        _w.Write(CByte(newValue.Length))
        _w.Write(newValue)
        _w.Write(CByte(oldValue.Length))
        _w.Write(oldValue)
    End Sub

    Public Sub LoginAck()
        Const prog As String = "Microsoft SQL Server"
        _w.Write(CByte(&HAD))
        _w.Write(CUShort(1 + 4 + 1 + 2 * prog.Length + 4))
        _w.Write(CByte(1))                                ' T-SQL interface
        ' The TDS version in the login acknowledgement is always 7.4, whatever the client asked
        ' for. SQL Server answers with the version it agreed with that client.
        _w.Write(New Byte() {&H74, 0, 0, 4})              ' TDS 7.4
        BVarChar(prog)
        ' The server version is always reported as 13.0.2000. SQL Server reports the version of
        ' the build that is actually running.
        _w.Write(New Byte() {13, 0, 7, &HD0})             ' server version 13.0.2000
    End Sub

    Public Sub Done(token As Byte, status As UShort, command As UShort, count As Long)
        _w.Write(token)
        _w.Write(status)
        _w.Write(command)
        _w.Write(count)
    End Sub

    Public Sub ReturnStatus(value As Integer)
        _w.Write(CByte(&H79))
        _w.Write(value)
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Byte, message As String, procName As String)
        ' The error state and the line number are always 1, and the server name never changes. SQL
        ' Server gives the real state and the line of the batch or procedure where the error was
        ' raised.
        Const server As String = "HOSTDB"
        _w.Write(CByte(&HAA))
        _w.Write(CUShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 2 * procName.Length + 4))
        _w.Write(number)
        _w.Write(CByte(1))                                ' state
        _w.Write(severity)
        _w.Write(CUShort(message.Length))
        _w.Write(Encoding.Unicode.GetBytes(message))
        BVarChar(server)
        BVarChar(procName)
        _w.Write(1)                                       ' line number
    End Sub

    ''' <summary>COLMETADATA, the rows, and the DONE/DONEINPROC with the row count.</summary>
    Public Sub Result(rs As ResultSet, doneToken As Byte, doneStatus As UShort)
        Dim isMax(rs.Names.Count - 1) As Boolean
        _w.Write(CByte(&H81))
        _w.Write(CUShort(rs.Names.Count))
        For c As Integer = 0 To rs.Names.Count - 1
            _w.Write(0UI)                                 ' user type
            _w.Write(CUShort(1))                          ' flags: nullable, as the N types must be (no value is ever NULL)
            Dim t As Type = rs.Types(c)
            If t Is GetType(Integer) Then
                _w.Write(New Byte() {&H26, 4})            ' INTN(4)
            ElseIf t Is GetType(Boolean) Then
                _w.Write(New Byte() {&H68, 1})            ' BITN(1)
            ElseIf t Is GetType(Date) Then
                _w.Write(New Byte() {&H6F, 8})            ' DATETIMN(8)
            Else
                Dim col As Integer = c
                isMax(c) = rs.Rows.Any(Function(r) AsText(r(col)).Length > 4000)
                _w.Write(CByte(&HE7))                     ' NVARCHAR(4000) or NVARCHAR(MAX)
                _w.Write(If(isMax(c), UShort.MaxValue, CUShort(8000)))
                _w.Write(Collation)
            End If
            BVarChar(rs.Names(c))
        Next
        For Each row As Object() In rs.Rows
            _w.Write(CByte(&HD1))
            For c As Integer = 0 To rs.Names.Count - 1
                Dim v As Object = row(c)
                Dim t As Type = rs.Types(c)
                If t Is GetType(Integer) Then
                    _w.Write(CByte(4))
                    ' A missing value is sent as a real value here: 0 for Integer, false for
                    ' Boolean, 1900-01-01 for Date and an empty string for text. SQL Server would
                    ' send a zero-length NULL, so a reader of this stub cannot tell a missing
                    ' value from a real zero.
                    _w.Write(If(IsDBNull(v) OrElse v Is Nothing, 0, Convert.ToInt32(v)))
                ElseIf t Is GetType(Boolean) Then
                    _w.Write(CByte(1))
                    _w.Write(CByte(If(IsDBNull(v) OrElse v Is Nothing, 0, If(Convert.ToBoolean(v), 1, 0))))
                ElseIf t Is GetType(Date) Then
                    Dim d As Date = If(IsDBNull(v) OrElse v Is Nothing, #1/1/1900#, CDate(v))
                    _w.Write(CByte(8))
                    _w.Write(CInt((d.Date - #1/1/1900#).TotalDays))
                    _w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                Else
                    Dim bytes As Byte() = Encoding.Unicode.GetBytes(AsText(v))
                    If isMax(c) Then
                        _w.Write(CULng(bytes.Length))
                        If bytes.Length > 0 Then _w.Write(CUInt(bytes.Length)) : _w.Write(bytes)
                        _w.Write(0UI)
                    Else
                        _w.Write(CUShort(bytes.Length))
                        _w.Write(bytes)
                    End If
                End If
            Next
        Next
        Done(doneToken, doneStatus Or 16US, SelectCmd, rs.Rows.Count)   ' 16 = DONE_COUNT
    End Sub

    Private Shared Function AsText(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>One client connection: reads TDS messages and answers them until the client goes away.</summary>
Friend Class Session
    Private Shared _nextSpid As Integer = 51
    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _spid As UShort
    Private _packetSize As Integer = 4096
    Private _txDescriptor As Long
    Private Shared ReadOnly Trace As Boolean = Environment.GetEnvironmentVariable("HOSTDB_TRACE") = "1"

    Private Const DoneMore As UShort = 1, DoneError As UShort = 2, DoneAttn As UShort = &H20
    Private Const TokDone As Byte = &HFD, TokDoneProc As Byte = &HFE, TokDoneInProc As Byte = &HFF

    Public Sub New(client As TcpClient)
        _client = client
        _client.NoDelay = True
        _stream = client.GetStream()
        _spid = CUShort(Threading.Interlocked.Increment(_nextSpid) Mod 30000)
    End Sub

    Public Sub Run()
        Try
            While HandleNextMessage()
            End While
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Finally
            Store.Abandon(Me)      ' an uncommitted transaction is rolled back when the connection goes
            _client.Close()
        End Try
    End Sub

    ' Reads one message (all its packets) and answers it; False when the client has closed.
    Private Function HandleNextMessage() As Boolean
        Dim body As New MemoryStream()
        Dim header(7) As Byte
        Dim type As Integer = -1, status As Byte = 0
        Dim first As Boolean = True
        Do
            If Not ReadExactly(header, 8) Then Return False
            If first Then type = header(0) : status = header(1) : first = False
            Dim length As Integer = (CInt(header(2)) << 8) Or header(3)
            If length < 8 Then Throw New IOException("bad packet length")
            Dim chunk(length - 9) As Byte
            If Not ReadExactly(chunk, chunk.Length) Then Return False
            body.Write(chunk, 0, chunk.Length)
        Loop Until (header(1) And 1) <> 0
        If (header(1) And 2) <> 0 Then Return True         ' the client cancelled this message while sending it
        Dim payload As Byte() = body.ToArray()
        If Trace Then Console.WriteLine("[{0}] request type {1} status {2} {3} bytes: {4}", _spid, type, status, payload.Length, BitConverter.ToString(payload, 0, Math.Min(payload.Length, 400)))
        Dim reply As Byte()
        Try
            reply = Answer(type, status, payload)
        Catch ex As Exception When TypeOf ex IsNot IOException
            Dim tw As New TokenWriter()
            Dim fault = TryCast(ex, SqlFault)
            If fault Is Nothing Then fault = New SqlFault(50000, "HostDatabase could not handle the request: " & ex.Message)
            tw.ErrorToken(fault.Number, fault.Severity, fault.Message, "")
            tw.Done(TokDone, DoneError, 0, 0)
            reply = tw.ToArray()
        End Try
        If Trace Then Console.WriteLine("[{0}] reply {1} bytes: {2}", _spid, reply.Length, BitConverter.ToString(reply, 0, Math.Min(reply.Length, 600)))
        Send(4, reply)
        Return True
    End Function

    Private Function ReadExactly(buffer As Byte(), count As Integer) As Boolean
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = _stream.Read(buffer, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    Private Sub Send(type As Byte, data As Byte())
        Dim max As Integer = _packetSize - 8
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim n As Integer = Math.Min(max, data.Length - offset)
            Dim last As Boolean = offset + n >= data.Length
            Dim packet(n + 7) As Byte
            packet(0) = type
            packet(1) = CByte(If(last, 1, 0))
            packet(2) = CByte((n + 8) >> 8)
            packet(3) = CByte((n + 8) And &HFF)
            packet(4) = CByte(_spid >> 8)
            packet(5) = CByte(_spid And &HFF)
            packet(6) = packetId
            Array.Copy(data, offset, packet, 8, n)
            _stream.Write(packet, 0, packet.Length)
            offset += n
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub

    Private Function Answer(type As Integer, status As Byte, payload As Byte()) As Byte()
        Dim tw As New TokenWriter()
        If (status And 8) <> 0 AndAlso (type = 1 OrElse type = 3 OrElse type = 14) Then
            Store.Abandon(Me)                              ' RESETCONNECTION: back to the state after login
            tw.EnvChangeBytes(18, New Byte() {}, New Byte() {})
        End If
        Select Case type
            Case &H12 : Return PreloginReply()
            Case &H10 : Login(payload, tw)
            Case 1
                Dim r As New BinaryReader(New MemoryStream(payload), Encoding.Unicode)
                SkipAllHeaders(r, payload.Length)
                Dim text As String = Encoding.Unicode.GetString(payload, CInt(r.BaseStream.Position), payload.Length - CInt(r.BaseStream.Position))
                If Trace Then Console.WriteLine("[{0}] batch: {1}", _spid, text)
                Try
                    WriteOutcome(tw, Procedures.Query(Me, text, New Args()), False)
                    tw.Done(TokDone, 0, 0, 0)
                Catch ex As SqlFault
                    tw.ErrorToken(ex.Number, ex.Severity, ex.Message, "")
                    tw.Done(TokDone, DoneError, 0, 0)
                End Try
            Case 3 : Rpc(payload, tw)
            Case 14 : TransactionRequest(payload, tw)
            Case 6 : tw.Done(TokDone, DoneAttn, 0, 0)
            Case Else
                tw.ErrorToken(4002, 16, "The incoming tabular data stream (TDS) protocol stream is incorrect: packet type " & type.ToString() & " is not supported.", "")
                tw.Done(TokDone, DoneError, 0, 0)
        End Select
        Return tw.ToArray()
    End Function

    Private Function PreloginReply() As Byte()
        ' Options: VERSION, ENCRYPTION (NOT_SUP), INSTOPT, THREADID, MARS; then the terminator.
        Dim data As Byte()() = {New Byte() {13, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        ' The ENCRYPTION option is always NOT_SUP, unlike SQL Server, which can negotiate TLS. A
        ' client that insists on encryption therefore gives up on the connection.
        Dim ids As Byte() = {0, 1, 2, 3, 4}
        Dim ms As New MemoryStream()
        Dim offset As Integer = ids.Length * 5 + 1
        For i As Integer = 0 To ids.Length - 1
            ms.WriteByte(ids(i))
            ms.WriteByte(CByte(offset >> 8)) : ms.WriteByte(CByte(offset And &HFF))
            ms.WriteByte(0) : ms.WriteByte(CByte(data(i).Length))
            offset += data(i).Length
        Next
        ms.WriteByte(&HFF)
        For Each d As Byte() In data
            ms.Write(d, 0, d.Length)
        Next
        Return ms.ToArray()
    End Function

    Private Sub Login(p As Byte(), tw As TokenWriter)
        ' Any login is accepted; only the packet size and the database are taken from it.
        Dim requested As Integer = BitConverter.ToInt32(p, 8)
        Dim size As Integer = If(requested >= 512 AndAlso requested <= 32767, requested, 4096)
        Dim dbOffset As Integer = BitConverter.ToUInt16(p, 68), dbChars As Integer = BitConverter.ToUInt16(p, 70)
        Dim database As String = If(dbChars > 0, Encoding.Unicode.GetString(p, dbOffset, dbChars * 2), "master")
        ' Any database name from the login is taken as it is and confirmed to the client. SQL
        ' Server rejects a login that names a database that does not exist or that the login may
        ' not open.
        tw.EnvChange(1, database, "master")
        tw.EnvChangeBytes(7, TokenWriter.Collation, New Byte() {})
        tw.EnvChange(2, "us_english", "")
        tw.LoginAck()
        tw.EnvChange(4, size.ToString(), "4096")
        tw.Done(TokDone, 0, 0, 0)
        _packetSize = size   ' the login answer itself is far below 512 bytes, so one packet either way
    End Sub

    Private Shared Sub SkipAllHeaders(r As BinaryReader, length As Integer)
        If length < 4 Then Return
        Dim total As UInteger = r.ReadUInt32()
        If total >= 4 AndAlso total <= length Then
            r.BaseStream.Position = total
        Else
            r.BaseStream.Position = 0                      ' no ALL_HEADERS (older client)
        End If
    End Sub

    ''' <summary>RPC request: one or more procedure calls (stored procedures by name, sp_executesql).</summary>
    Private Sub Rpc(p As Byte(), tw As TokenWriter)
        Dim r As New BinaryReader(New MemoryStream(p), Encoding.Unicode)
        SkipAllHeaders(r, p.Length)
        Do
            Dim name As String
            Dim nameLength As UShort = r.ReadUInt16()
            If nameLength = &HFFFF Then
                Dim procId As UShort = r.ReadUInt16()
                ' Only procedure id 10 is given a real name. SQL Server also runs the other
                ' well-known ids, such as sp_prepare and sp_execute. Here those become an
                ' sp_procid_ name, which is passed on to Procedures.Execute.
                name = If(procId = 10, "sp_executesql", "sp_procid_" & procId.ToString())
            Else
                name = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2))
            End If
            r.ReadUInt16()                                 ' option flags
            Dim args As New Args()
            Dim positional As New List(Of Object)
            Dim badParameter As SqlFault = Nothing
            While r.BaseStream.Position < p.Length
                Dim b As Byte = p(CInt(r.BaseStream.Position))
                If b = &HFF OrElse b = &HFE OrElse b = &H80 Then Exit While
                Dim paramName As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                Dim flags As Byte = r.ReadByte()
                Dim value As Object
                Try
                    value = ParamReader.ReadValue(r)
                    If (flags And 2) <> 0 Then Continue While  ' default value: as if not supplied
                    If paramName.Length = 0 Then positional.Add(value) Else args.Add(paramName, value)
                Catch ex As SqlFault
                    badParameter = If(badParameter, ex)
                    If ex.Number <> 8143 Then r.BaseStream.Position = p.Length : Exit While
                End Try
            End While
            If Trace Then Console.WriteLine("[{0}] rpc {1} {2}", _spid, name, args)
            Dim more As Boolean = r.BaseStream.Position < p.Length
            Try
                If badParameter IsNot Nothing Then Throw badParameter
                WriteOutcome(tw, CallProcedure(name, args, positional), True)
                ' The return status is always 0, and no values of OUTPUT parameters are sent back.
                ' SQL Server returns the procedure's actual RETURN value and the final values of
                ' its OUTPUT parameters.
                tw.ReturnStatus(0)
                tw.Done(TokDoneProc, If(more, DoneMore, 0US), 224, 0)
            Catch ex As SqlFault
                tw.ErrorToken(ex.Number, ex.Severity, ex.Message, If(ex.Number = 2812, "", CleanName(name)))
                tw.Done(TokDoneProc, DoneError Or If(more, DoneMore, 0US), 224, 0)
            End Try
            If Not more Then Exit Do
            r.ReadByte()                                   ' batch separator
        Loop While r.BaseStream.Position < p.Length
    End Sub

    Private Shared Function CleanName(name As String) As String
        Dim n As String = name.Replace("[", "").Replace("]", "").Trim()
        If n.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then n = n.Substring(4)
        Return n
    End Function

    Private Function CallProcedure(name As String, args As Args, positional As List(Of Object)) As Outcome
        Dim n As String = CleanName(name)
        If String.Equals(n, "sp_reset_connection", StringComparison.OrdinalIgnoreCase) Then
            Store.Abandon(Me)
            Return New Outcome()
        End If
        If String.Equals(n, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' @stmt and @params come first (by position or by name); the rest are the query's parameters.
            Dim stmt As Object = If(positional.Count > 0, positional(0), args.Take("stmt"))
            If positional.Count <= 1 Then args.Take("params")
            If stmt Is Nothing OrElse IsDBNull(stmt) Then Throw New SqlFault(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
            args.Procedure = "sp_executesql"
            If Trace Then Console.WriteLine("[{0}] sp_executesql: {1}", _spid, stmt)
            Return Procedures.Query(Me, CStr(stmt), args)
        End If
        Return Procedures.Execute(Me, n, args)
    End Function

    Private Shared Sub WriteOutcome(tw As TokenWriter, o As Outcome, inProc As Boolean)
        Dim token As Byte = If(inProc, TokDoneInProc, TokDone)
        For Each rs As ResultSet In o.Results
            tw.Result(rs, token, DoneMore)
        Next
        If o.Affected >= 0 Then tw.Done(token, DoneMore Or 16US, o.Command, o.Affected)
    End Sub

    ''' <summary>Transaction manager request: begin, commit, rollback of a local transaction.</summary>
    Private Sub TransactionRequest(p As Byte(), tw As TokenWriter)
        Dim r As New BinaryReader(New MemoryStream(p), Encoding.Unicode)
        SkipAllHeaders(r, p.Length)
        Dim request As UShort = r.ReadUInt16()
        Try
            Select Case request
                Case 5
                    ' The isolation level and the name that a begin request carries are never
                    ' read. SQL Server applies the requested isolation level to the new
                    ' transaction.
                    Begin(tw)
                Case 7, 8
                    r.ReadBytes(r.ReadByte() * 2)          ' transaction name
                    Dim beginAnother As Boolean = r.BaseStream.Position < p.Length AndAlso (r.ReadByte() And 1) <> 0
                    Dim old As Byte() = BitConverter.GetBytes(_txDescriptor)
                    Store.Finish(Me, commit:=(request = 7))
                    tw.EnvChangeBytes(CByte(If(request = 7, 9, 10)), New Byte() {}, old)
                    If beginAnother Then Begin(tw)
                Case Else
                    ' Only begin, commit and rollback are handled. Savepoints and the other
                    ' transaction manager requests that SQL Server accepts end in error 4002 here.
                    Throw New SqlFault(4002, "Transaction manager request " & request.ToString() & " is not supported.")
            End Select
            tw.Done(TokDone, 0, 0, 0)
        Catch ex As SqlFault
            tw.ErrorToken(ex.Number, ex.Severity, ex.Message, "")
            tw.Done(TokDone, DoneError, 0, 0)
        End Try
    End Sub

    Private Sub Begin(tw As TokenWriter)
        Store.BeginTransaction(Me)
        _txDescriptor += 1
        tw.EnvChangeBytes(8, BitConverter.GetBytes(_txDescriptor), New Byte() {})
    End Sub
End Class

''' <summary>Named parameter values of one call, without the leading @, case-insensitive.</summary>
Friend Class Args
    Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public Procedure As String = ""
    Public Sub Add(name As String, value As Object)
        Dim key As String = name.TrimStart("@"c)
        If _values.ContainsKey(key) Then Throw New SqlFault(8143, "Parameter '@" & key & "' was supplied multiple times.")
        _values(key) = value
    End Sub
    Public ReadOnly Property Names As IEnumerable(Of String)
        Get
            Return _values.Keys
        End Get
    End Property
    Public Function Take(name As String) As Object
        Dim v As Object = Nothing
        If _values.TryGetValue(name, v) Then _values.Remove(name)
        Return v
    End Function
    Public Function Has(name As String) As Boolean
        Return _values.ContainsKey(name)
    End Function
    Private Function Value(name As String) As Object
        Dim v As Object = Nothing
        If Not _values.TryGetValue(name, v) Then Throw New SqlFault(201, "Procedure or function '" & Procedure & "' expects parameter '@" & name & "', which was not supplied.")
        Return v
    End Function
    Public Function Int(name As String) As Integer
        Dim v As Object = Value(name)
        If IsDBNull(v) Then Throw New SqlFault(515, "Cannot insert the value NULL into column '" & name & "'; column does not allow nulls.")
        Try
            Return Convert.ToInt32(v, Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Throw New SqlFault(245, "Conversion failed when converting the value '" & v.ToString() & "' of parameter @" & name & " to data type int.")
        End Try
    End Function
    Public Function Str(name As String, Optional absent As String = Nothing) As String
        If absent IsNot Nothing AndAlso Not Has(name) Then Return absent
        Dim v As Object = Value(name)
        If IsDBNull(v) Then Return ""                       ' no column a caller reads may be NULL
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
    Public Function Dat(name As String) As Date
        Dim v As Object = Value(name)
        If IsDBNull(v) Then Throw New SqlFault(515, "Cannot insert the value NULL into column '" & name & "'; column does not allow nulls.")
        If TypeOf v Is DateTimeOffset Then Return DirectCast(v, DateTimeOffset).DateTime
        If TypeOf v Is Date Then Return CDate(v)
        Dim d As Date
        If Date.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Throw New SqlFault(241, "Conversion failed when converting date and/or time from character string.")
    End Function
    Public Overrides Function ToString() As String
        Return String.Join(", ", _values.Select(Function(kv) "@" & kv.Key & "=" & If(kv.Value Is Nothing, "?", kv.Value.ToString()) & " (" & kv.Value.GetType().Name & ")"))
    End Function
End Class

''' <summary>Decodes one RPC parameter value: TYPE_INFO followed by the value.</summary>
Friend Module ParamReader
    Private ReadOnly Ansi As Encoding = GetAnsi()

    Private Function GetAnsi() As Encoding
        Try
            Return Encoding.GetEncoding(1252)
        Catch ex As Exception
            Return Encoding.GetEncoding(28591)
        End Try
    End Function

    Public Function ReadValue(r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H30 : Return r.ReadByte()                 ' tinyint
            Case &H34 : Return r.ReadInt16()                ' smallint
            Case &H38 : Return r.ReadInt32()                ' int
            Case &H7F : Return r.ReadInt64()                ' bigint
            Case &H32 : Return r.ReadByte() <> 0            ' bit
            Case &H3E : Return r.ReadDouble()               ' float
            Case &H3B : Return CDbl(r.ReadSingle())         ' real
            Case &H3D : Return ReadDateTime(r, 8)           ' datetime
            Case &H3A : Return ReadDateTime(r, 4)           ' smalldatetime
            Case &H26, &H68, &H6D, &H6F, &H24               ' INTN, BITN, FLTN, DATETIMN, GUID
                r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Select Case type
                    Case &H26
                        Select Case n
                            Case 1 : Return r.ReadByte()
                            Case 2 : Return r.ReadInt16()
                            Case 4 : Return r.ReadInt32()
                            Case Else : Return r.ReadInt64()
                        End Select
                    Case &H68 : Return r.ReadByte() <> 0
                    Case &H6D : Return If(n = 4, CDbl(r.ReadSingle()), r.ReadDouble())
                    Case &H6F : Return ReadDateTime(r, n)
                    Case Else : Return New Guid(r.ReadBytes(16))
                End Select
            Case &H6A, &H6C                                 ' decimal, numeric
                r.ReadByte() : r.ReadByte()
                Dim scale As Byte = r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim positive As Boolean = r.ReadByte() = 1
                Dim mag(15) As Byte
                Array.Copy(r.ReadBytes(n - 1), mag, n - 1)
                ' The value is read into a .NET Decimal, so any magnitude needing more than 96
                ' bits is rejected with error 8115. SQL Server's decimal allows up to 38 digits,
                ' which need up to 128 bits.
                If BitConverter.ToInt32(mag, 12) <> 0 Then Throw New SqlFault(8115, "Arithmetic overflow error converting numeric parameter.")
                Return New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), Not positive, scale)
            Case &H28                                       ' date
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Return Date.MinValue.AddDays(ReadUInt24(r))
            Case &H2A, &H2B                                 ' datetime2, datetimeoffset
                Dim scale As Integer = r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim timeLength As Integer = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim timeBytes(7) As Byte
                Array.Copy(r.ReadBytes(timeLength), timeBytes, timeLength)
                Dim units As Long = BitConverter.ToInt64(timeBytes, 0)
                Dim ticks As Long = units * CLng(Math.Pow(10, 7 - scale))
                Dim d As Date = Date.MinValue.AddDays(ReadUInt24(r)).AddTicks(ticks)
                If type = &H2B Then
                    Dim offsetMinutes As Short = r.ReadInt16()
                    Return New DateTimeOffset(d.AddMinutes(offsetMinutes), TimeSpan.FromMinutes(offsetMinutes))
                End If
                Return d
            Case &HE7, &HEF, &HA7, &HAF                     ' nvarchar, nchar, varchar, char
                Dim maxLength As UShort = r.ReadUInt16()
                r.ReadBytes(5)                              ' collation
                Dim bytes As Byte() = If(maxLength = &HFFFF, ReadPlp(r), ReadShortBytes(r))
                If bytes Is Nothing Then Return DBNull.Value
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode, Ansi).GetString(bytes)
            Case &HA5, &HAD                                 ' varbinary, binary
                Dim maxLength As UShort = r.ReadUInt16()
                Dim bytes As Byte() = If(maxLength = &HFFFF, ReadPlp(r), ReadShortBytes(r))
                Return If(bytes Is Nothing, CObj(DBNull.Value), bytes)
            Case Else
                ' Parameter types not listed above, such as money, time, xml or table-valued
                ' parameters, end in error 8009. SQL Server accepts them.
                Throw New SqlFault(8009, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect: data type 0x" & type.ToString("X2") & " is not supported here.")
        End Select
    End Function

    Private Function ReadUInt24(r As BinaryReader) As Integer
        Dim b As Byte() = r.ReadBytes(3)
        Return b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
    End Function

    Private Function ReadDateTime(r As BinaryReader, length As Integer) As Date
        If length = 4 Then Return #1/1/1900#.AddDays(r.ReadUInt16()).AddMinutes(r.ReadUInt16())
        Dim days As Integer = r.ReadInt32()
        Dim ticks300 As UInteger = r.ReadUInt32()
        Return #1/1/1900#.AddDays(days).AddMilliseconds(Math.Round(ticks300 * 10.0 / 3.0))
    End Function

    Private Function ReadShortBytes(r As BinaryReader) As Byte()
        Dim n As UShort = r.ReadUInt16()
        If n = &HFFFF Then Return Nothing
        Return r.ReadBytes(n)
    End Function

    Private Function ReadPlp(r As BinaryReader) As Byte()
        Dim total As ULong = r.ReadUInt64()
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n As UInteger = r.ReadUInt32()
            If n = 0 Then Exit Do
            ms.Write(r.ReadBytes(CInt(n)), 0, CInt(n))
        Loop
        Return ms.ToArray()
    End Function
End Module
