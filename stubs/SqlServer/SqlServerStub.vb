' SQL Server stand-in: Microsoft SQL Server can't run here. A TDS listener on 127.0.0.1 that hands every
' SQL batch it receives on to SQLite (Mono.Data.Sqlite), with only what System.Data.SqlClient needs:
' pre-login, login, SQL batches with their result sets, row counts and errors.
' Usage: mono SqlServerStub.exe <port> <database file>. A new database file gets src/schema.sql, which
' the build copies beside this program.
Public Module SqlServerStub

    Private m_Db As SqliteConnection

    Public Sub Main(ByVal args() As String)
        Start(CInt(args(0)), args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Opens the database and listens on 127.0.0.1:port; clients are served on background threads.
    ''' </summary>
    Public Sub Start(ByVal intPort As Integer, ByVal strFile As String)
        Dim blnNew As Boolean = Not File.Exists(strFile)
        m_Db = New SqliteConnection("Data Source=" & strFile)
        m_Db.Open()
        If blnNew Then
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")), m_Db)
                cmd.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, intPort)
        listener.Start()
        Dim th As New Threading.Thread(
            Sub()
                Do
                    Dim client As TcpClient = listener.AcceptTcpClient()
                    Dim thClient As New Threading.Thread(Sub() Talk(client))
                    thClient.IsBackground = True
                    thClient.Start()
                Loop
            End Sub)
        th.IsBackground = True
        th.Start()
    End Sub

    Private Sub Talk(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim bytType As Byte
            Try
                Do
                    Dim msg() As Byte = ReadMessage(stream, bytType)
                    If msg Is Nothing Then Exit Do
                    Select Case bytType
                        Case &H12 ' PRELOGIN: VERSION 14.0, ENCRYPTION 0x02 (not supported)
                            Send(stream, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 14, 0, 0, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7: any user and password are taken
                            Send(stream, LoginAck())
                        Case &H1
                            Send(stream, RunBatch(msg))
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The body of one message, joined from its packets up to the one with the EOM status bit.
    ''' </summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef bytType As Byte) As Byte()
        Dim msg As New MemoryStream
        Dim head(7) As Byte
        Do
            If Not ReadAll(stream, head) Then Return Nothing
            bytType = head(0)
            Dim body(head(2) * 256 + head(3) - 9) As Byte
            If Not ReadAll(stream, body) Then Return Nothing
            msg.Write(body, 0, body.Length)
        Loop Until (head(1) And 1) = 1
        Return msg.ToArray()
    End Function

    Private Function ReadAll(ByVal stream As Stream, ByVal buf() As Byte) As Boolean
        Dim intRead As Integer = 0
        While intRead < buf.Length
            Dim n As Integer = stream.Read(buf, intRead, buf.Length - intRead)
            If n = 0 Then Return False
            intRead += n
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends data as a tabular result in packets of at most 4096 bytes.
    ''' </summary>
    Private Sub Send(ByVal stream As Stream, ByVal data() As Byte)
        Dim intPos As Integer = 0
        Dim intPacket As Integer = 1
        Dim blnLast As Boolean
        Do
            Dim n As Integer = Math.Min(4088, data.Length - intPos)
            blnLast = intPos + n = data.Length
            Dim head() As Byte = {4, If(blnLast, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, intPacket And 255, 0}
            stream.Write(head, 0, 8)
            stream.Write(data, intPos, n)
            intPos += n
            intPacket += 1
        Loop Until blnLast
    End Sub

    Private Function LoginAck() As Byte()
        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        Dim strName As String = "SQLite"
        w.Write(CByte(&HAD))
        w.Write(CShort(10 + 2 * strName.Length))
        w.Write(New Byte() {1, &H74, 0, 0, 4}) ' interface SQL, TDS 7.4 (big-endian)
        BVarChar(w, strName)
        w.Write(New Byte() {14, 0, 0, 0})
        WriteDone(w, 0, 0, 0)
        Return ms.ToArray()
    End Function

    ''' <summary>
    ''' Runs the batch on SQLite: each result set, then a DONE with the rows that the statements changed;
    ''' an ERROR token when SQLite refuses it.
    ''' </summary>
    Private Function RunBatch(ByVal msg() As Byte) As Byte()
        Dim intHeaders As Integer = BitConverter.ToInt32(msg, 0)
        Dim strSQL As String = Encoding.Unicode.GetString(msg, intHeaders, msg.Length - intHeaders)
        ' The T-SQL that the project sends and SQLite lacks.
        strSQL = Regex.Replace(strSQL, "\bTOP\s+(\d+)\s+([^;]*)", "$2 LIMIT $1", RegexOptions.IgnoreCase)
        strSQL = Regex.Replace(strSQL, "\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)

        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        SyncLock m_Db
            Try
                Using cmd As New SqliteCommand(strSQL, m_Db), rd As SqliteDataReader = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then WriteResult(w, rd)
                    Loop While rd.NextResult()
                    rd.Close()
                    If rd.RecordsAffected >= 0 Then
                        WriteDone(w, &H10, &HC3, rd.RecordsAffected)
                    Else
                        WriteDone(w, 0, &HC1, 0)
                    End If
                End Using
            Catch ex As SqliteException
                ms.SetLength(0)
                w.Write(CByte(&HAA))
                w.Write(CShort(14 + 2 * ex.Message.Length))
                w.Write(50000)
                w.Write(New Byte() {1, 16}) ' state, class 16
                w.Write(CShort(ex.Message.Length))
                w.Write(Encoding.Unicode.GetBytes(ex.Message))
                w.Write(New Byte() {0, 0}) ' server name, procedure name
                w.Write(1)
                WriteDone(w, 2, 0, 0)
            End Try
        End SyncLock
        Return ms.ToArray()
    End Function

    ''' <summary>
    ''' COLMETADATA, ROWs and DONE for the reader's current result set. A column whose values are all
    ''' integers is sent as INTN 8, all numbers as FLTN 8, anything else (or no value) as NVARCHAR.
    ''' </summary>
    Private Sub WriteResult(ByVal w As BinaryWriter, ByVal rd As SqliteDataReader)
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim values(rd.FieldCount - 1) As Object
            rd.GetValues(values)
            rows.Add(values)
        End While

        Dim kinds(rd.FieldCount - 1) As TypeCode
        w.Write(CByte(&H81))
        w.Write(CShort(rd.FieldCount))
        For i As Integer = 0 To rd.FieldCount - 1
            kinds(i) = ColumnKind(rows, i)
            w.Write(0)              ' user type
            w.Write(CShort(1))      ' nullable
            Select Case kinds(i)
                Case TypeCode.Int64 : w.Write(New Byte() {&H26, 8})
                Case TypeCode.Double : w.Write(New Byte() {&H6D, 8})
                Case Else : w.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34}) ' NVARCHAR(4000), LCID 1033
            End Select
            BVarChar(w, rd.GetName(i))
        Next

        For Each values As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To values.Length - 1
                If values(i) Is DBNull.Value Then
                    If kinds(i) = TypeCode.String Then w.Write(&HFFFFUS) Else w.Write(CByte(0))
                ElseIf kinds(i) = TypeCode.Int64 Then
                    w.Write(CByte(8))
                    w.Write(Convert.ToInt64(values(i)))
                ElseIf kinds(i) = TypeCode.Double Then
                    w.Write(CByte(8))
                    w.Write(Convert.ToDouble(values(i)))
                Else
                    Dim bytes() As Byte = Encoding.Unicode.GetBytes(values(i).ToString())
                    w.Write(CUShort(bytes.Length))
                    w.Write(bytes)
                End If
            Next
        Next
        WriteDone(w, &H11, &HC1, rows.Count) ' DONE_MORE, DONE_COUNT
    End Sub

    Private Function ColumnKind(ByVal rows As List(Of Object()), ByVal i As Integer) As TypeCode
        Dim kind As TypeCode = TypeCode.String
        For Each values As Object() In rows
            Select Case Type.GetTypeCode(values(i).GetType())
                Case TypeCode.DBNull
                Case TypeCode.Boolean, TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                    If kind <> TypeCode.Double Then kind = TypeCode.Int64
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    kind = TypeCode.Double
                Case Else
                    Return TypeCode.String
            End Select
        Next
        Return kind
    End Function

    Private Sub BVarChar(ByVal w As BinaryWriter, ByVal strValue As String)
        w.Write(CByte(strValue.Length))
        w.Write(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal intStatus As Integer, ByVal intCmd As Integer, ByVal lngRows As Long)
        w.Write(CByte(&HFD))
        w.Write(CShort(intStatus))
        w.Write(CShort(intCmd))
        w.Write(lngRows)
    End Sub

End Module
