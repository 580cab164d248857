' Stand-in for the editor's SQL Server database server. It listens on 127.0.0.1 at the port of its command line
' and speaks the part of TDS 7.4 that System.Data.SqlClient uses: PRELOGIN (answered without encryption), LOGIN7,
' SQL batches, RPC sp_executesql with its typed parameters, the transaction manager's begin, commit and rollback.
' Every statement runs in SQLite (Mono.Data.Sqlite); what SQLite returns goes back as COLMETADATA and ROW tokens,
' the row counts as DONE, and its errors as ERROR tokens (SqlException on the client).
'   mono SqlServerStandIn.exe <port> <database file> [<schema SQL file, run when the database file is new>]
' SQL Server の方言の訳 (エディタの SQL が要るものだけ): 年から始まる日時の文字列パラメータ (yyyy/MM/dd HH:mm など) は
' datetime 列に入れ、比べられるよう、SQLite に置く日時の文字列 (yyyy-MM-dd HH:mm:ss.fff) にして渡す。
Module basSqlServerStandIn

    Friend pstrConnect As String
    Friend plngTranID As Long

    Sub Main(ByVal vastrArgs() As String)
        Dim blnNew As Boolean = Not File.Exists(vastrArgs(1))
        Dim objListener As TcpListener
        Dim objThread As Threading.Thread

        pstrConnect = "Data Source=" & vastrArgs(1) & ";Version=3"
        Using objDb As New SqliteConnection(pstrConnect)
            objDb.Open()
            ' WAL: 他の接続のトランザクション中も読める
            Using objCmd As New SqliteCommand("PRAGMA journal_mode=WAL", objDb)
                objCmd.ExecuteNonQuery()
            End Using
            If blnNew AndAlso vastrArgs.Length > 2 Then
                Using objCmd As New SqliteCommand(File.ReadAllText(vastrArgs(2)), objDb)
                    objCmd.ExecuteNonQuery()
                End Using
            End If
        End Using

        objListener = New TcpListener(IPAddress.Loopback, CInt(vastrArgs(0)))
        objListener.Start()
        Do
            objThread = New Threading.Thread(AddressOf New clsTdsSession(objListener.AcceptTcpClient()).mRun)
            objThread.IsBackground = True
            objThread.Start()
        Loop
    End Sub

End Module

''' <summary>クライアント接続ひとつ (SQLite の接続ひとつ)</summary>
Friend Class clsTdsSession

    ' 照合順序 Japanese_CI_AS (LCID &H411)
    Private Shared ReadOnly mabytCollation() As Byte = {&H11, &H4, &HD0, 0, 0}

    Private mobjClient As TcpClient
    Private mobjStream As NetworkStream
    Private mobjDb As SqliteConnection
    Private mintPacketSize As Integer = 4096
    ' 開いているトランザクションの記述子 (なければ Nothing)
    Private mabytTran() As Byte

    Public Sub New(ByVal vobjClient As TcpClient)
        mobjClient = vobjClient
        mobjStream = vobjClient.GetStream()
    End Sub

    Public Sub mRun()
        Dim abytMsg() As Byte
        Dim bytType As Byte
        Dim bytStatus As Byte
        Dim intPos As Integer

        mobjDb = New SqliteConnection(pstrConnect)
        Try
            mobjDb.Open()
            mExecNonQuery("PRAGMA busy_timeout=10000")
            Do
                abytMsg = mReadMessage(bytType, bytStatus)
                If abytMsg Is Nothing Then Exit Do
                Try
                    ' プールから再使用された接続のリセット: 開いたままのトランザクションを取り消す
                    If (bytStatus And &H8) <> 0 AndAlso mabytTran IsNot Nothing Then
                        mabytTran = Nothing
                        mExecNonQuery("ROLLBACK")
                    End If
                    ' SQL バッチ、RPC、トランザクション要求は ALL_HEADERS から始まる
                    If bytType = 1 OrElse bytType = 3 OrElse bytType = 14 Then intPos = BitConverter.ToInt32(abytMsg, 0)
                    Select Case bytType
                        Case 18 ' PRELOGIN: VERSION 11.0.2100、ENCRYPTION 2 (暗号化なし)、INSTOPT 0、MARS 0
                            ' PRELOGIN always answers that encryption is not supported. A client
                            ' that demands encryption therefore cannot log in, whereas SQL Server
                            ' can negotiate TLS.
                            mSend(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                              11, 0, 8, &H34, 0, 0, 2, 0, 0})
                        Case 16 ' LOGIN7
                            mSend(mLogin(abytMsg))
                        Case 1 ' SQL バッチ
                            mSend(mExecute(Encoding.Unicode.GetString(abytMsg, intPos, abytMsg.Length - intPos), Nothing))
                        Case 3 ' RPC
                            mSend(mRpc(abytMsg, intPos))
                        Case 14 ' トランザクションマネージャー要求
                            mSend(mTransaction(abytMsg, intPos))
                        Case 6 ' アテンション (取消)
                            ' Each request has already run to completion before the next message
                            ' is read, so an attention message cancels nothing here. It only
                            ' receives a DONE with the attention flag, while SQL Server stops the
                            ' batch still running.
                            mSend(mDone(&H20, 0, 0))
                        Case Else
                            Throw New NotSupportedException("TDS packet type " & bytType & " is not supported")
                    End Select
                Catch ex As Exception When Not TypeOf ex Is IOException
                    ' Every failure goes back with error number 50000, state 1 and class 16,
                    ' carrying the SQLite or .NET message. SqlException.Number is therefore always
                    ' 50000 here, unlike SQL Server, which reports a number per kind of error.
                    mSend(mBytes(mToken(&HAA, mBytes(50000, CByte(1), CByte(16), CUShort(ex.Message.Length), Encoding.Unicode.GetBytes(ex.Message),
                                                      "SqlServerStandIn", "", 1)),
                                 mDone(&H2, 0, 0)))
                End Try
            Loop
        Catch ex As Exception
        Finally
            mobjDb.Close()
            mobjClient.Close()
        End Try
    End Sub

#Region "LOGIN7"
    Private Function mLogin(ByVal vabytMsg() As Byte) As Byte()
        ' ユーザー名とパスワードは見ない。データベース名はそのまま返す (データベースはひとつ)
        Dim strDb As String = Encoding.Unicode.GetString(vabytMsg, BitConverter.ToUInt16(vabytMsg, 68), BitConverter.ToUInt16(vabytMsg, 70) * 2)

        ' The client's requested packet size is taken as is, and the login reply carries no
        ' packet-size ENVCHANGE, though SQL Server sends one.
        mintPacketSize = BitConverter.ToInt32(vabytMsg, 8)
        If strDb = "" Then strDb = "master"
        Return mBytes(mToken(&HE3, mBytes(CByte(1), strDb, "master")),
                      mToken(&HE3, mBytes(CByte(7), CByte(5), mabytCollation, CByte(0))),
                      mToken(&HAD, mBytes(CByte(1), New Byte() {&H74, 0, 0, 4}, "SqlServerStandIn", New Byte() {11, 0, 8, &H34})),
                      mDone(0, 0, 0))
    End Function
#End Region

#Region "文の実行"
    Private Function mExecute(ByVal vstrSql As String, ByVal vobjParams As List(Of SqliteParameter)) As Byte()
        Dim objOut As New MemoryStream
        Dim abytDone() As Byte

        Using objCmd As New SqliteCommand(vstrSql, mobjDb)
            If vobjParams IsNot Nothing Then
                For Each objParam As SqliteParameter In vobjParams
                    objCmd.Parameters.Add(objParam)
                Next
            End If
            Using objDr As SqliteDataReader = objCmd.ExecuteReader()
                Do
                    If objDr.FieldCount > 0 Then mWriteResult(objOut, objDr)
                Loop While objDr.NextResult()
                ' INSERT・UPDATE・DELETE の件数
                If objDr.RecordsAffected >= 0 Then
                    abytDone = mDone(&H10, 0, objDr.RecordsAffected)
                Else
                    abytDone = mDone(0, 0, 0)
                End If
                objOut.Write(abytDone, 0, abytDone.Length)
            End Using
        End Using
        Return objOut.ToArray
    End Function

    ''' <summary>結果セットひとつを COLMETADATA、ROW、DONE で書く</summary>
    Private Sub mWriteResult(ByVal vobjOut As MemoryStream, ByVal vobjDr As SqliteDataReader)
        Dim intCols As Integer = vobjDr.FieldCount
        Dim objRows As New List(Of Object())
        Dim aobjRow() As Object
        Dim atypCol(intCols - 1) As Type
        Dim objW As New BinaryWriter(vobjOut)
        Dim abytData() As Byte
        Dim dtmValue As Date

        For intCol As Integer = 0 To intCols - 1
            atypCol(intCol) = vobjDr.GetFieldType(intCol)
        Next
        Do While vobjDr.Read()
            aobjRow = New Object(intCols - 1) {}
            vobjDr.GetValues(aobjRow)
            objRows.Add(aobjRow)
        Loop

        objW.Write(CByte(&H81))
        objW.Write(CUShort(intCols))
        For intCol As Integer = 0 To intCols - 1
            ' 列の型は宣言された型、宣言のない列は最初の NULL でない値の型 (すべて NULL なら nvarchar)
            If atypCol(intCol) Is GetType(Object) Then
                atypCol(intCol) = GetType(String)
                For Each aobjRow In objRows
                    If Not IsDBNull(aobjRow(intCol)) Then
                        atypCol(intCol) = aobjRow(intCol).GetType()
                        Exit For
                    End If
                Next
            End If
            ' Every column is flagged nullable, while SQL Server clears that flag for NOT NULL
            ' columns.
            objW.Write(0)
            objW.Write(CUShort(1))
            Select Case Type.GetTypeCode(atypCol(intCol))
                ' Byte and Int16 values go out as 4-byte INTN, so the client reads Int32 where SQL
                ' Server sends tinyint and smallint at their own width.
                Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32
                    objW.Write(New Byte() {&H26, 4})
                Case TypeCode.Int64
                    objW.Write(New Byte() {&H26, 8})
                Case TypeCode.Boolean
                    objW.Write(New Byte() {&H68, 1})
                ' Decimal values go out as 8-byte float, so the client reads Double instead of the
                ' Decimal that SQL Server returns for decimal and numeric columns. Digits beyond
                ' double precision are lost.
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    objW.Write(New Byte() {&H6D, 8})
                Case TypeCode.DateTime
                    objW.Write(New Byte() {&H6F, 8})
                ' Every other value type is declared nvarchar(max) with the fixed collation. SQL
                ' Server keeps each column's own type, such as varchar or char.
                Case Else ' nvarchar(max)
                    objW.Write(New Byte() {&HE7, &HFF, &HFF})
                    objW.Write(mabytCollation)
            End Select
            objW.Write(mBytes(vobjDr.GetName(intCol)))
        Next

        For Each aobjRow In objRows
            objW.Write(CByte(&HD1))
            For intCol As Integer = 0 To intCols - 1
                If IsDBNull(aobjRow(intCol)) Then
                    If Type.GetTypeCode(atypCol(intCol)) = TypeCode.String Then
                        objW.Write(-1L)
                    Else
                        objW.Write(CByte(0))
                    End If
                    Continue For
                End If
                Select Case Type.GetTypeCode(atypCol(intCol))
                    Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32
                        objW.Write(CByte(4))
                        objW.Write(CInt(aobjRow(intCol)))
                    Case TypeCode.Int64
                        objW.Write(CByte(8))
                        objW.Write(CLng(aobjRow(intCol)))
                    Case TypeCode.Boolean
                        objW.Write(CByte(1))
                        objW.Write(CByte(If(CBool(aobjRow(intCol)), 1, 0)))
                    Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        objW.Write(CByte(8))
                        objW.Write(CDbl(aobjRow(intCol)))
                    Case TypeCode.DateTime
                        ' 1900/01/01 からの日数と 1/300 秒
                        dtmValue = CDate(aobjRow(intCol))
                        objW.Write(CByte(8))
                        objW.Write((dtmValue.Date - #1/1/1900#).Days)
                        objW.Write(CInt(Math.Round((dtmValue - dtmValue.Date).TotalMilliseconds * 0.3)))
                    Case Else ' PLP: 全体の長さ、チャンク、終端 0
                        abytData = Encoding.Unicode.GetBytes(CStr(aobjRow(intCol)))
                        objW.Write(CLng(abytData.Length))
                        If abytData.Length > 0 Then
                            objW.Write(abytData.Length)
                            objW.Write(abytData)
                        End If
                        objW.Write(0)
                End Select
            Next
        Next
        objW.Write(mDone(&H11, &HC1, objRows.Count))
    End Sub

    Private Sub mExecNonQuery(ByVal vstrSql As String)
        Using objCmd As New SqliteCommand(vstrSql, mobjDb)
            objCmd.ExecuteNonQuery()
        End Using
    End Sub
#End Region

#Region "RPC sp_executesql"
    Private Function mRpc(ByVal vabytMsg() As Byte, ByVal vintPos As Integer) As Byte()
        Dim intPos As Integer = vintPos + 2
        Dim intLen As Integer = BitConverter.ToUInt16(vabytMsg, vintPos)
        Dim strSql As String = Nothing
        Dim strName As String
        Dim objValue As Object
        Dim objParams As New List(Of SqliteParameter)
        Dim intNo As Integer = 0

        ' 手続きは番号 10 か名前 sp_executesql のみ
        If intLen = &HFFFF Then
            ' Only sp_executesql is accepted, by ID 10 or by name, whereas SQL Server runs any
            ' stored procedure.
            If BitConverter.ToUInt16(vabytMsg, intPos) <> 10 Then Throw New NotSupportedException("Only sp_executesql is supported")
            intPos += 2
        Else
            If Not String.Equals(Encoding.Unicode.GetString(vabytMsg, intPos, intLen * 2), "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Only sp_executesql is supported")
            End If
            intPos += intLen * 2
        End If
        intPos += 2

        ' 文、パラメータの宣言 (使わない)、@名前のパラメータの順
        Do While intPos < vabytMsg.Length
            intLen = vabytMsg(intPos)
            strName = Encoding.Unicode.GetString(vabytMsg, intPos + 1, intLen * 2)
            intPos += 2 + intLen * 2
            objValue = mReadValue(vabytMsg, intPos)
            If intNo = 0 Then
                strSql = CStr(objValue)
            ElseIf intNo > 1 Then
                objParams.Add(New SqliteParameter(strName, objValue))
            End If
            intNo += 1
        Loop
        Return mExecute(strSql, objParams)
    End Function

    ''' <summary>パラメータの TYPE_INFO と値を読み、SQLite に渡す値を返す</summary>
    Private Function mReadValue(ByVal vabytMsg() As Byte, ByRef rintPos As Integer) As Object
        Dim bytType As Byte = vabytMsg(rintPos)
        Dim intLen As Integer
        Dim intStart As Integer
        Dim intLcid As Integer
        Dim bytScale As Byte
        Dim abytNum(15) As Byte
        Dim objData As MemoryStream

        rintPos += 1
        Select Case bytType
            Case &H26, &H68, &H6D, &H6F ' INTN、BITN、FLTN、DATETIMEN: 最大長、長さ、値
                intLen = vabytMsg(rintPos + 1)
                intStart = rintPos + 2
                rintPos = intStart + intLen
                If intLen = 0 Then Return DBNull.Value
                Select Case bytType * 100 + intLen
                    Case &H26 * 100 + 1, &H68 * 100 + 1
                        Return CLng(vabytMsg(intStart))
                    Case &H26 * 100 + 2
                        Return CLng(BitConverter.ToInt16(vabytMsg, intStart))
                    Case &H26 * 100 + 4
                        Return CLng(BitConverter.ToInt32(vabytMsg, intStart))
                    Case &H26 * 100 + 8
                        Return BitConverter.ToInt64(vabytMsg, intStart)
                    Case &H6D * 100 + 4
                        Return CDbl(BitConverter.ToSingle(vabytMsg, intStart))
                    Case &H6D * 100 + 8
                        Return BitConverter.ToDouble(vabytMsg, intStart)
                    Case &H6F * 100 + 4 ' smalldatetime: 日数と分
                        Return mDateText(#1/1/1900#.AddDays(BitConverter.ToUInt16(vabytMsg, intStart)).AddMinutes(BitConverter.ToUInt16(vabytMsg, intStart + 2)))
                    Case Else ' datetime: 日数と 1/300 秒
                        Return mDateText(#1/1/1900#.AddDays(BitConverter.ToInt32(vabytMsg, intStart)).AddMilliseconds(BitConverter.ToUInt32(vabytMsg, intStart + 4) / 0.3))
                End Select
            Case &H6A, &H6C ' DECIMALN、NUMERICN: 最大長、精度、桁、長さ、符号、整数 (リトルエンディアン)
                bytScale = vabytMsg(rintPos + 2)
                intLen = vabytMsg(rintPos + 3)
                intStart = rintPos + 4
                rintPos = intStart + intLen
                If intLen = 0 Then Return DBNull.Value
                Array.Copy(vabytMsg, intStart + 1, abytNum, 0, intLen - 1)
                ' Decimal and numeric parameters become Double, so they are rounded to double
                ' precision. SQL Server stores them exactly.
                Return CDbl(New Decimal(BitConverter.ToInt32(abytNum, 0), BitConverter.ToInt32(abytNum, 4), BitConverter.ToInt32(abytNum, 8),
                                        vabytMsg(intStart) = 0, bytScale))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR、NCHAR、VARCHAR、CHAR、VARBINARY、BINARY
                intLen = BitConverter.ToUInt16(vabytMsg, rintPos)
                rintPos += 2
                If bytType <> &HA5 AndAlso bytType <> &HAD Then
                    intLcid = BitConverter.ToInt32(vabytMsg, rintPos) And &HFFFFF
                    rintPos += 5
                End If
                objData = New MemoryStream
                If intLen = &HFFFF Then
                    ' PLP (max): 全体の長さ、長さ付きのチャンク、終端 0
                    If BitConverter.ToInt64(vabytMsg, rintPos) = -1 Then
                        rintPos += 8
                        Return DBNull.Value
                    End If
                    rintPos += 8
                    Do
                        intLen = BitConverter.ToInt32(vabytMsg, rintPos)
                        objData.Write(vabytMsg, rintPos + 4, intLen)
                        rintPos += 4 + intLen
                    Loop While intLen > 0
                Else
                    intLen = BitConverter.ToUInt16(vabytMsg, rintPos)
                    rintPos += 2
                    If intLen = &HFFFF Then Return DBNull.Value
                    objData.Write(vabytMsg, rintPos, intLen)
                    rintPos += intLen
                End If
                Select Case bytType
                    Case &HE7, &HEF
                        Return mDateText(Encoding.Unicode.GetString(objData.ToArray))
                    Case &HA7, &HAF
                        Return mDateText(Encoding.GetEncoding(New CultureInfo(intLcid).TextInfo.ANSICodePage).GetString(objData.ToArray))
                    Case Else
                        Return objData.ToArray
                End Select
            Case Else
                ' Parameter types outside this list, such as uniqueidentifier, date, datetime2 or
                ' money, end in an error token here, though SQL Server accepts them.
                Throw New NotSupportedException("Parameter type 0x" & Hex(bytType) & " is not supported")
        End Select
    End Function

    ''' <summary>日時、または年から始まる日時の文字列を、SQLite に置く日時の文字列にする (それ以外の文字列はそのまま)</summary>
    Private Function mDateText(ByVal vobjValue As Object) As Object
        If TypeOf vobjValue Is String Then
            If Not RegularExpressions.Regex.IsMatch(vobjValue, "^\d{4}[-/]\d{1,2}[-/]\d{1,2}( \d{1,2}:\d{2}(:\d{2}(\.\d+)?)?)?$") Then Return vobjValue
            vobjValue = Date.Parse(vobjValue, CultureInfo.InvariantCulture)
        End If
        Return CDate(vobjValue).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function
#End Region

#Region "トランザクション"
    Private Function mTransaction(ByVal vabytMsg() As Byte, ByVal vintPos As Integer) As Byte()
        Dim intRequest As Integer = BitConverter.ToUInt16(vabytMsg, vintPos)
        Dim abytTran() As Byte

        Select Case intRequest
            Case 5 ' TM_BEGIN_XACT: ENVCHANGE 8 で新しい記述子を返す
                ' The isolation level sent with the request is not read. BEGIN IMMEDIATE takes
                ' SQLite's write lock at once, so write transactions on different connections run
                ' one after another rather than under SQL Server's isolation-level locking.
                mExecNonQuery("BEGIN IMMEDIATE")
                mabytTran = BitConverter.GetBytes(Threading.Interlocked.Increment(plngTranID))
                Return mBytes(mToken(&HE3, mBytes(CByte(8), CByte(8), mabytTran, CByte(0))), mDone(0, 0, 0))
            Case 7, 8 ' TM_COMMIT_XACT、TM_ROLLBACK_XACT: ENVCHANGE 9、10 で記述子を閉じる
                mExecNonQuery(If(intRequest = 7, "COMMIT", "ROLLBACK"))
                abytTran = mabytTran
                mabytTran = Nothing
                Return mBytes(mToken(&HE3, mBytes(CByte(intRequest + 2), CByte(0), CByte(8), abytTran)), mDone(0, 0, 0))
            Case Else
                ' Save points and distributed-transaction requests, which SQL Server supports,
                ' come back as errors here.
                Throw New NotSupportedException("Transaction request " & intRequest & " is not supported")
        End Select
    End Function
#End Region

#Region "パケットとトークン"
    ''' <summary>メッセージひとつ (EOM までのパケット) の中身。接続が閉じたら Nothing</summary>
    Private Function mReadMessage(ByRef rbytType As Byte, ByRef rbytStatus As Byte) As Byte()
        Dim objMsg As New MemoryStream
        Dim abytHead(7) As Byte
        Dim abytBody() As Byte

        rbytStatus = 0
        Do
            If Not mReadFull(abytHead) Then Return Nothing
            rbytType = abytHead(0)
            rbytStatus = rbytStatus Or abytHead(1)
            abytBody = New Byte(abytHead(2) * 256 + abytHead(3) - 9) {}
            If Not mReadFull(abytBody) Then Return Nothing
            objMsg.Write(abytBody, 0, abytBody.Length)
        Loop Until (abytHead(1) And 1) = 1
        Return objMsg.ToArray
    End Function

    Private Function mReadFull(ByVal vabytBuf() As Byte) As Boolean
        Dim intPos As Integer = 0
        Dim intRead As Integer

        Do While intPos < vabytBuf.Length
            intRead = mobjStream.Read(vabytBuf, intPos, vabytBuf.Length - intPos)
            If intRead = 0 Then Return False
            intPos += intRead
        Loop
        Return True
    End Function

    ''' <summary>応答 (型 4) をクライアントのパケットサイズで分けて送る</summary>
    Private Sub mSend(ByVal vabytData() As Byte)
        Dim intPos As Integer = 0
        Dim intLen As Integer
        Dim bytPacket As Byte = 1

        Do
            intLen = Math.Min(mintPacketSize - 8, vabytData.Length - intPos)
            mobjStream.Write(New Byte() {4, If(intPos + intLen = vabytData.Length, 1, 0), (intLen + 8) \ 256, (intLen + 8) Mod 256, 0, 0, bytPacket, 0}, 0, 8)
            mobjStream.Write(vabytData, intPos, intLen)
            intPos += intLen
            bytPacket = CByte((bytPacket + 1) Mod 256)
        Loop While intPos < vabytData.Length
    End Sub

    Private Function mDone(ByVal vintStatus As Integer, ByVal vintCmd As Integer, ByVal vlngCount As Long) As Byte()
        Return mBytes(CByte(&HFD), CUShort(vintStatus), CUShort(vintCmd), vlngCount)
    End Function

    ''' <summary>長さ (2 バイト) 付きのトークン</summary>
    Private Function mToken(ByVal vbytToken As Byte, ByVal vabytBody() As Byte) As Byte()
        Return mBytes(vbytToken, CUShort(vabytBody.Length), vabytBody)
    End Function

    ''' <summary>値を続けて書いたバイト列 (Byte・UShort・Integer・Long はリトルエンディアン、String は B_VARCHAR、Byte() はそのまま)</summary>
    Private Function mBytes(ByVal ParamArray vaobjItems() As Object) As Byte()
        Dim objMs As New MemoryStream
        Dim objW As New BinaryWriter(objMs)

        For Each objItem As Object In vaobjItems
            Select Case True
                Case TypeOf objItem Is String
                    objW.Write(CByte(CStr(objItem).Length))
                    objW.Write(Encoding.Unicode.GetBytes(CStr(objItem)))
                Case TypeOf objItem Is Byte
                    objW.Write(CByte(objItem))
                Case TypeOf objItem Is UShort
                    objW.Write(CUShort(objItem))
                Case TypeOf objItem Is Integer
                    objW.Write(CInt(objItem))
                Case TypeOf objItem Is Long
                    objW.Write(CLng(objItem))
                Case Else
                    objW.Write(CType(objItem, Byte()))
            End Select
        Next
        Return objMs.ToArray
    End Function
#End Region

End Class
