' SQL Server stand-in, not SQL Server: a small TDS 7.4 server, written from the MS-TDS
' specification, that serves one content database to the program's login and its two queries.
' The SQL runs in SQLite (Mono.Data.Sqlite) on an in-memory database filled from a script;
' T-SQL's string + becomes SQLite's ||.
' Start: SqlServer.exe <database> <user> <password> <script> [port, 1433 where none is]
Public Module SqlServer

    Dim sDatabase As String
    Dim sUser As String
    Dim sPassword As String

    ''' <summary>
    ''' The in-memory database, shared by every client connection.
    ''' </summary>
    Dim ocon As SqliteConnection = Nothing

    ''' <summary>
    ''' SQL_Latin1_General_CP1_CI_AS: LCID 0409, case-insensitive flags, sort order 52.
    ''' </summary>
    ReadOnly abCollationLatin1() As Byte = New Byte() {9, 4, &HD0, 0, &H34}

    Public Sub Main(ByVal args() As String)
        sDatabase = args(0)
        sUser = args(1)
        sPassword = args(2)

        ocon = New SqliteConnection("Data Source=:memory:")
        ocon.Open()

        Dim ocmd As SqliteCommand = New SqliteCommand(File.ReadAllText(args(3)), ocon)

        Try
            ocmd.ExecuteNonQuery()
        Finally
            ocmd.Dispose()
        End Try

        Dim olistener As New TcpListener(IPAddress.Loopback, If(args.Length > 4, CInt(args(4)), 1433))
        olistener.Start()

        While True
            Dim oclient As TcpClient = olistener.AcceptTcpClient()
            Dim othread As New Thread(Sub() Serve(oclient))
            othread.IsBackground = True
            othread.Start()
        End While
    End Sub

    ''' <summary>
    ''' Answers one client's messages until it closes the connection.
    ''' </summary>
    Private Sub Serve(ByVal oclient As TcpClient)
        Dim ostream As NetworkStream = oclient.GetStream()
        Dim iPacketSize As Integer = 4096
        Dim bType As Byte

        Try
            Dim abRequest() As Byte = ReadMessage(ostream, bType)

            While IsNothing(abRequest) = False
                Dim abReply() As Byte = Nothing

                Select Case bType
                    Case &H12
                        ' PRELOGIN: VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID and
                        ' MARS, each as token, offset and length, then their data.
                        abReply = New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 4, 4, 0, 38, 0, 1, &HFF,
                                              10, 0, 0, 0, 0, 0, 2, 0, 0, 0, 0, 0, 0}
                    Case &H10
                        iPacketSize = BitConverter.ToInt32(abRequest, 8)
                        abReply = Login(abRequest)
                    Case &H3
                        abReply = Execute(abRequest)
                End Select

                If IsNothing(abReply) = False Then
                    Send(ostream, abReply, iPacketSize)
                End If

                abRequest = ReadMessage(ostream, bType)
            End While
        Catch ex As IOException
        Finally
            oclient.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The data of one message, joined from its packets; Nothing when the client has closed.
    ''' </summary>
    Private Function ReadMessage(ByVal ostream As Stream, ByRef bType As Byte) As Byte()
        Dim omessage As New MemoryStream
        Dim abHeader(7) As Byte

        Do
            If ReadFull(ostream, abHeader) = False Then
                Return Nothing
            End If

            bType = abHeader(0)

            Dim abData(abHeader(2) * 256 + abHeader(3) - 9) As Byte

            If ReadFull(ostream, abData) = False Then
                Return Nothing
            End If

            omessage.Write(abData, 0, abData.Length)
        Loop While (abHeader(1) And 1) = 0

        Return omessage.ToArray()
    End Function

    Private Function ReadFull(ByVal ostream As Stream, ByVal abBuffer() As Byte) As Boolean
        Dim iRead As Integer = 0

        While iRead < abBuffer.Length
            Dim iCount As Integer = ostream.Read(abBuffer, iRead, abBuffer.Length - iRead)

            If iCount = 0 Then
                Return False
            End If

            iRead += iCount
        End While

        Return True
    End Function

    ''' <summary>
    ''' Sends a reply as tabular result packets no longer than the client's packet size.
    ''' </summary>
    Private Sub Send(ByVal ostream As Stream, ByVal abReply() As Byte, ByVal iPacketSize As Integer)
        Dim iOffset As Integer = 0
        Dim iPacketId As Integer = 1

        Do
            Dim iCount As Integer = Math.Min(iPacketSize - 8, abReply.Length - iOffset)
            Dim bStatus As Byte = If(iOffset + iCount = abReply.Length, 1, 0)

            ostream.Write(New Byte() {4, bStatus, (iCount + 8) >> 8, (iCount + 8) And 255, 0, 0, iPacketId And 255, 0}, 0, 8)
            ostream.Write(abReply, iOffset, iCount)

            iOffset += iCount
            iPacketId += 1
        Loop While iOffset < abReply.Length
    End Sub

    ''' <summary>
    ''' Reads LOGIN7 and answers LOGINACK, or an ERROR when the login or database is not the
    ''' one served.
    ''' </summary>
    Private Function Login(ByVal abLogin() As Byte) As Byte()
        ' The password's bytes are XORed with A5 after their halves were swapped.
        For i As Integer = BitConverter.ToUInt16(abLogin, 44) To BitConverter.ToUInt16(abLogin, 44) + 2 * BitConverter.ToUInt16(abLogin, 46) - 1
            Dim b As Integer = abLogin(i) Xor &HA5
            abLogin(i) = ((b << 4) Or (b >> 4)) And 255
        Next

        If LoginText(abLogin, 40) <> sUser Or LoginText(abLogin, 44) <> sPassword Then
            Return Pack(ErrorToken(18456, 14, "Login failed for user '" & LoginText(abLogin, 40) & "'."), Done(2, 0))
        End If

        If LoginText(abLogin, 68) <> sDatabase Then
            Return Pack(ErrorToken(4060, 11, "Cannot open database """ & LoginText(abLogin, 68) & """ requested by the login. The login failed."), Done(2, 0))
        End If

        ' LOGINACK sends the TDS version of LOGIN7 back in the other byte order.
        Dim abLoginAck() As Byte = Pack(CByte(1), abLogin(7), abLogin(6), abLogin(5), abLogin(4), "SqlServer stand-in", New Byte() {10, 0, 0, 0})
        Dim abDatabase() As Byte = Pack(CByte(1), sDatabase, "")
        ' The client sends its NVARCHAR parameters in the collation that the server gives here.
        Dim abCollation() As Byte = Pack(CByte(7), CByte(5), abCollationLatin1, CByte(0))

        Return Pack(CByte(&HAD), CShort(abLoginAck.Length), abLoginAck, CByte(&HE3), CShort(abDatabase.Length), abDatabase,
                    CByte(&HE3), CShort(abCollation.Length), abCollation, Done(0, 0))
    End Function

    ''' <summary>
    ''' The text of one LOGIN7 field, from its offset and length in characters at iAt.
    ''' </summary>
    Private Function LoginText(ByVal abLogin() As Byte, ByVal iAt As Integer) As String
        Return Encoding.Unicode.GetString(abLogin, BitConverter.ToUInt16(abLogin, iAt), 2 * BitConverter.ToUInt16(abLogin, iAt + 2))
    End Function

    ''' <summary>
    ''' Runs an RPC request to sp_executesql: its first NVARCHAR parameter is the statement, the
    ''' second declares the others. Answers the rows, or an ERROR when the statement fails.
    ''' </summary>
    Private Function Execute(ByVal abRequest() As Byte) As Byte()
        ' ALL_HEADERS, then the procedure as its number (FFFF first) or its name, then flags.
        Dim i As Integer = BitConverter.ToInt32(abRequest, 0)

        If BitConverter.ToUInt16(abRequest, i) = &HFFFF Then
            i += 6
        Else
            i += 4 + 2 * BitConverter.ToUInt16(abRequest, i)
        End If

        Dim lsNames As New List(Of String)
        Dim lsValues As New List(Of String)

        While i < abRequest.Length
            lsNames.Add(Encoding.Unicode.GetString(abRequest, i + 1, 2 * abRequest(i)))
            i += 1 + 2 * abRequest(i) + 1

            ' NVARCHAR: its maximum length in bytes, FFFF for max, then a collation.
            Dim iMaxLength As Integer = BitConverter.ToUInt16(abRequest, i + 1)
            i += 8

            If iMaxLength = &HFFFF Then
                ' PLP: total length, then chunks up to one of length 0.
                Dim osb As New StringBuilder
                i += 8

                While BitConverter.ToInt32(abRequest, i) > 0
                    osb.Append(Encoding.Unicode.GetString(abRequest, i + 4, BitConverter.ToInt32(abRequest, i)))
                    i += 4 + BitConverter.ToInt32(abRequest, i)
                End While

                lsValues.Add(osb.ToString)
                i += 4
            Else
                lsValues.Add(Encoding.Unicode.GetString(abRequest, i + 2, BitConverter.ToUInt16(abRequest, i)))
                i += 2 + BitConverter.ToUInt16(abRequest, i)
            End If
        End While

        Dim ocmd As SqliteCommand = Nothing
        Dim odr As SqliteDataReader = Nothing
        Dim oms As New MemoryStream

        SyncLock ocon
            Try
                ocmd = New SqliteCommand(lsValues(0).Replace(" + ", " || "), ocon)

                For p As Integer = 2 To lsNames.Count - 1
                    ocmd.Parameters.AddWithValue(lsNames(p), lsValues(p))
                Next

                odr = ocmd.ExecuteReader()

                ' COLMETADATA: integers as bigint, binary as varbinary(max), all else as
                ' nvarchar(max) in abCollationLatin1.
                Dim abColumns() As Byte = Pack(CByte(&H81), CShort(odr.FieldCount))

                For c As Integer = 0 To odr.FieldCount - 1
                    Dim abType() As Byte = Pack(CByte(&HE7), CShort(-1), abCollationLatin1)

                    If odr.GetFieldType(c) Is GetType(Long) Or odr.GetFieldType(c) Is GetType(Integer) Then
                        abType = New Byte() {&H26, 8}
                    ElseIf odr.GetFieldType(c) Is GetType(Byte()) Then
                        abType = New Byte() {&HA5, &HFF, &HFF}
                    End If

                    abColumns = Pack(abColumns, 0, CShort(1), abType, odr.GetName(c))
                Next

                oms.Write(abColumns, 0, abColumns.Length)

                Dim lRows As Long = 0

                While odr.Read()
                    oms.WriteByte(&HD1)

                    For c As Integer = 0 To odr.FieldCount - 1
                        Dim abValue() As Byte

                        If odr.GetFieldType(c) Is GetType(Long) Or odr.GetFieldType(c) Is GetType(Integer) Then
                            abValue = If(odr.IsDBNull(c), New Byte() {0}, Pack(CByte(8), CLng(odr.GetValue(c))))
                        ElseIf odr.IsDBNull(c) Then
                            abValue = Pack(-1L)
                        Else
                            ' PLP: total length, one chunk, then the terminator.
                            Dim abData() As Byte = If(TypeOf odr.GetValue(c) Is Byte(), odr.GetValue(c), Encoding.Unicode.GetBytes(odr.GetValue(c).ToString))
                            abValue = Pack(CLng(abData.Length), abData.Length, abData, 0)

                            If abData.Length = 0 Then
                                abValue = Pack(0L, 0)
                            End If
                        End If

                        oms.Write(abValue, 0, abValue.Length)
                    Next

                    lRows += 1
                End While

                Dim abDone() As Byte = Done(&H10, lRows)
                oms.Write(abDone, 0, abDone.Length)
            Catch ex As SqliteException
                Return Pack(ErrorToken(102, 16, ex.Message), Done(2, 0))
            Finally
                If IsNothing(odr) = False Then
                    odr.Dispose()
                End If

                If IsNothing(ocmd) = False Then
                    ocmd.Dispose()
                End If
            End Try
        End SyncLock

        Return oms.ToArray()
    End Function

    Private Function ErrorToken(ByVal iNumber As Integer, ByVal bClass As Byte, ByVal sMessage As String) As Byte()
        ' Number, state, class, message (its length is two bytes), server, procedure, line.
        Dim abError() As Byte = Pack(iNumber, CByte(1), bClass, CShort(sMessage.Length), Encoding.Unicode.GetBytes(sMessage), "", "", 1)

        Return Pack(CByte(&HAA), CShort(abError.Length), abError)
    End Function

    Private Function Done(ByVal iStatus As Short, ByVal lRows As Long) As Byte()
        Return Pack(CByte(&HFD), iStatus, CShort(0), lRows)
    End Function

    ''' <summary>
    ''' The parts' bytes in order: a Byte, Short, Integer or Long little-endian, a String as
    ''' B_VARCHAR (its length in characters, then UTF-16), a Byte() as it is.
    ''' </summary>
    Private Function Pack(ByVal ParamArray aoParts() As Object) As Byte()
        Dim oms As New MemoryStream
        Dim ow As New BinaryWriter(oms)

        For Each oPart As Object In aoParts
            If TypeOf oPart Is String Then
                ow.Write(CByte(oPart.Length))
                ow.Write(Encoding.Unicode.GetBytes(oPart))
            Else
                ow.Write(oPart)
            End If
        Next

        Return oms.ToArray()
    End Function
End Module
