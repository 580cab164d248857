' Reads query results over OLE DB, and offers shared helpers for JSON and XML serialization and
' for measuring and cutting strings by Shift_JIS byte length. A caller queues named values with
' ParameterAdd and calls AdvMasterDataReaderOpen, which builds a new connection and command,
' attaches the queued values, opens the connection and executes a reader. The caller then reads
' through pobjReader and ends with AdvMasterDataReaderClose. The parameter array is never cleared
' by the close, so values queued for one query are attached again on the next open unless
' pobjParameter is set to Nothing. The clsMethod helpers keep no state between calls.
Option Strict On
Option Explicit On

Imports System.Data.OleDb

Public Class clsAdvMasterDataAccess

#Region " OLEDB Read Master Variable "

    Private _pobjConnection As IDbConnection
    Private _pobjCommand As IDbCommand
    Private _pobjReader As IDataReader
    ''' <summary>
    ''' Nothing until the first ParameterAdd, then grows by one slot per call; it outlives
    ''' AdvMasterDataReaderClose.
    ''' </summary>
    Private _pobjParameter() As clsAdvMasterDataAccessParameter

#End Region

#Region " OLEDB Read Master Parameter Sub "
    ''' <summary>
    ''' Appends one key/value pair at the end. OleDbCommand binds parameters by position rather than
    ''' by name, so the order of calls must match the order of the ? placeholders in the SQL.
    ''' </summary>
    Public Sub ParameterAdd(ByVal vstrParameterKey As String, ByVal vobjParameterValue As Object)

        Try
            If _pobjParameter Is Nothing Then
                ReDim _pobjParameter(0)
            Else
                ' Length is one past the last index, so this adds exactly one slot, e.g. two
                ' entries (0..1) become 0..2 with the old two kept.
                ReDim Preserve _pobjParameter(_pobjParameter.Length)
            End If

            _pobjParameter(UBound(_pobjParameter)) = New clsAdvMasterDataAccessParameter(vstrParameterKey, vobjParameterValue)

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub
    ''' <summary>
    ''' Lets a caller replace the whole queue or clear it by assigning Nothing before the next
    ''' query.
    ''' </summary>
    Public Property pobjParameter() As clsAdvMasterDataAccessParameter()
        Set(ByVal Value As clsAdvMasterDataAccessParameter())
            _pobjParameter = Value
        End Set
        Get
            Return _pobjParameter
        End Get
    End Property
#End Region

#Region " OLEDB Master Data Sub "
    ''' <summary>
    ''' Must be paired with AdvMasterDataReaderClose, which is the only member here that closes the
    ''' connection.
    ''' </summary>
    Public Sub AdvMasterDataReaderOpen( _
                ByVal vstrConnectionString As String, _
                ByVal vstrSQL As String, _
Optional ByVal vintTimeOut As Integer = -1)

        Try
            Call mMasterGetConnectionCommand(vstrConnectionString, vstrSQL)
            If Not IsNothing(pobjParameter) Then
                Dim objAdvMasterDataAccessParameter As clsAdvMasterDataAccessParameter
                Dim objDbDataParameter As IDbDataParameter
                ' Each queued pair becomes a provider parameter in array order, matching
                ' positional binding.
                For Each objAdvMasterDataAccessParameter In pobjParameter
                    objDbDataParameter = _pobjCommand.CreateParameter()
                    objDbDataParameter.ParameterName = objAdvMasterDataAccessParameter.pstrParamaterKey
                    objDbDataParameter.Value = objAdvMasterDataAccessParameter.pobjParamaterValue
                    _pobjCommand.Parameters.Add(objDbDataParameter)
                Next
            End If
            ' -1 is the default and leaves the provider's timeout untouched; any negative value is
            ' skipped, and 0 or more is assigned.
            If vintTimeOut > -1 Then
                _pobjCommand.CommandTimeout = vintTimeOut
            End If
            ' Opened only after parameters and timeout are set. If ExecuteReader throws, the
            ' connection is already open, and AdvMasterDataReaderClose is what closes it.
            _pobjConnection.Open()
            _pobjReader = _pobjCommand.ExecuteReader()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing when no connection exists, so it can be called after a failed open or twice in
    ''' a row. Queued parameters are kept.
    ''' </summary>
    Public Sub AdvMasterDataReaderClose()

        Try
            If Not IsNothing(_pobjConnection) Then
                If _pobjConnection.State = ConnectionState.Open Then
                    _pobjConnection.Close()
                End If
                _pobjCommand = Nothing
                _pobjConnection = Nothing
                _pobjReader = Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Nothing before the first open and after a close.
    ''' </summary>
    Public ReadOnly Property pobjReader() As IDataReader
        Get
            Return _pobjReader
        End Get
    End Property
    ''' <summary>
    ''' Only creates the connection and command; nothing is opened here. Both fields are overwritten
    ''' on each call.
    ''' </summary>
    Protected Sub mMasterGetConnectionCommand(ByVal vstrConnectionString As String, ByVal vstrSQL As String)
        Try
            _pobjConnection = New OleDbConnection(vstrConnectionString)
            _pobjCommand = New OleDbCommand(vstrSQL, CType(_pobjConnection, OleDbConnection))
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
#End Region

End Class
''' <summary>
''' Immutable key/value pair, set once in the constructor and read by AdvMasterDataReaderOpen.
''' </summary>
Public Class clsAdvMasterDataAccessParameter

#Region " OLEDB Read Master Parameter Property Variable "
    Private _pstrParamaterKey As String
    Private _pobjParamaterValue As Object

#End Region

#Region " OLEDB Read Master Parameter Property "
    Public ReadOnly Property pstrParamaterKey() As String
        Get
            Return _pstrParamaterKey
        End Get
    End Property
    Public ReadOnly Property pobjParamaterValue() As Object
        Get
            Return _pobjParamaterValue
        End Get
    End Property
#End Region

#Region " OLEDB Read Master Parameter Property Method "
    Sub New(ByVal vstrParameterKey As String, ByVal vobjParameterValue As Object)
        Me._pstrParamaterKey = vstrParameterKey
        Me._pobjParamaterValue = vobjParameterValue
    End Sub

#End Region

End Class

Public Class clsMethod

#Region "シリアライズ、デシリアライズ"

    ''' <summary>
    ''' Writes vobjTarget as JSON text. With vblnToBase64 the text is encoded to UTF-8 bytes and
    ''' then to Base64, so mDeSerializeObjectJSON must be called with the same flag to reverse it.
    ''' </summary>
    Public Shared Function mSerializeObjectJSON(Of T)(ByVal vobjTarget As T, ByVal vblnToBase64 As Boolean) As String

        Dim strJSONBuff As String
        Dim abytUTF8Buff() As Byte
        Dim strJSONByte As String

        Try
            Dim objSerializer As New System.Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Dim objStream As New System.IO.MemoryStream()
            objSerializer.WriteObject(objStream, vobjTarget)
            ' WriteObject leaves the position at the end of the stream, so without this rewind
            ' ReadToEnd would return an empty string.
            objStream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim objStreamRead As New System.IO.StreamReader(objStream)
            strJSONBuff = objStreamRead.ReadToEnd()

            If vblnToBase64 = True Then
                abytUTF8Buff = System.Text.Encoding.UTF8.GetBytes(strJSONBuff)
                strJSONByte = System.Convert.ToBase64String(abytUTF8Buff)
            Else
                strJSONByte = strJSONBuff
            End If

            Return strJSONByte

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Turns the input into UTF-8 bytes, either by Base64 decoding or by encoding the text
    ''' directly, and reads a T from them. Input that is not valid Base64 makes FromBase64String
    ''' throw when the flag is True.
    ''' </summary>
    Public Shared Function mDeSerializeObjectJSON(Of T)(ByVal vstrJSON As String, ByVal vblnFromBase64 As Boolean) As T

        Dim abytUTF8Buff() As Byte
        Dim objT As T

        Try
            If vblnFromBase64 = True Then
                abytUTF8Buff = System.Convert.FromBase64String(vstrJSON)
            Else
                abytUTF8Buff = System.Text.Encoding.UTF8.GetBytes(vstrJSON)
            End If
            Dim objMemStream As New System.IO.MemoryStream(abytUTF8Buff)
            Dim objSerializer As New System.Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            objT = CType(objSerializer.ReadObject(objMemStream), T)
            objMemStream.Close()
            objMemStream = Nothing
            objSerializer = Nothing
            Return objT

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' FileMode.Create replaces an existing file or creates a new one. The inner Finally closes the
    ''' file even when Serialize throws, and the exception is then rethrown.
    ''' </summary>
    Public Shared Sub mSerializeObjectXMLFile(Of T)(ByVal vobjTarget As T, ByVal vstrPath As String)

        Try
            Dim objStreamFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Create)
            Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
            Try
                objSerializer.Serialize(objStreamFile, vobjTarget)
            Finally
                objStreamFile.Close()
            End Try
            objStreamFile = Nothing
            objSerializer = Nothing
        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    Public Shared Function mDeSerializeObjectXMLFile(Of T)(ByVal vstrPath As String) As T

        Try
            ' FileShare.ReadWrite lets the file be read while other handles still have it open for
            ' writing. The Finally closes the stream whether or not Deserialize succeeds.
            Dim objStreamFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
            Try
                mDeSerializeObjectXMLFile = CType(objSerializer.Deserialize(objStreamFile), T)
            Finally
                objStreamFile.Close()
            End Try
            objStreamFile = Nothing
            objSerializer = Nothing
            Return mDeSerializeObjectXMLFile
        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Serializes into memory and returns the XML text. The Seek is needed for the same reason as
    ''' in the JSON writer.
    ''' </summary>
    Public Shared Function mSerializeObjectXML(Of T)(ByVal vObjTarget As T) As String

        Try
            Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
            Dim objStream As New System.IO.MemoryStream()
            objSerializer.Serialize(objStream, vObjTarget)
            objStream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim objStreamRead As New System.IO.StreamReader(objStream)
            Return objStreamRead.ReadToEnd()

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Counterpart of mSerializeObjectXML. It reads from the string directly, so no byte encoding
    ''' step is involved.
    ''' </summary>
    Public Shared Function mDeSerializeObjectXML(Of T)(ByVal vstrXML As String) As T

        Try
            Dim objStringReader As New System.IO.StringReader(vstrXML)
            Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
            mDeSerializeObjectXML = CType(objSerializer.Deserialize(objStringReader), T)
            objStringReader.Close()
            objStringReader = Nothing
            objSerializer = Nothing
            Return mDeSerializeObjectXML
        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

#End Region

#Region "半角を1で、全角を2してバイト数を返す関数"

    ''' <summary>
    ''' Counts double-byte characters as 2 and single-byte ones as 1, e.g. "aあ" gives 1 + 2 = 3;
    ''' half-width katakana counts as 1.
    ''' </summary>
    Public Shared Function LenB(ByVal strTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strTarget)
    End Function

    ''' <summary>
    ''' Cuts strTarget to at most intGetByte Shift_JIS bytes from the left, never ending inside a
    ''' double-byte character. For example, "あいう" is 6 bytes, and LeftB with 3 keeps "あ" plus half
    ''' of "い". That half decodes to one or more characters other than "い", so the prefix check below
    ''' cuts the string and shortens it until it fits the bytes, returning "あ". A negative intGetByte
    ''' makes GetChars throw.
    ''' </summary>
    Public Shared Function LeftB(ByVal strTarget As String, ByVal intGetByte As Integer) As String
        Dim intStrLen As Integer = 0
        ' Clamped below so GetChars never reads past the byte array when more bytes are asked for
        ' than the string has.
        Dim intCutByte As Integer = intGetByte
        Dim abytWork As Byte()
        Dim strWork As String

        If String.IsNullOrEmpty(strTarget) Then
            Return ""
        End If

        ' バイト数を数える
        intStrLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strTarget)

        ' バイト数より大きい場合は調整する必要あり
        If intStrLen < intCutByte Then
            intCutByte = intStrLen
        End If

        ' Byte配列に変換する
        abytWork = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(strTarget)

        ' 変換した配列を指定したバイト数分の文字列へ変換する
        strWork = New String(System.Text.Encoding.GetEncoding("Shift_JIS").GetChars(abytWork, 0, intCutByte))

        ' 指定されたバイトで文字列が取得できない場合はここで抜ける
        If strWork.Length = 0 Then
            ' Reached when intGetByte is 0, since decoding zero bytes yields no characters.
            Return ""
        End If

        ' 文字列を変換した結果が別れてはいけない文字の途中で区切れていると
        ' 違う文字になるので1文字戻す
        If Left(strTarget, strWork.Length) <> strWork Then
            ' The decoded text differs from the source prefix, so it is cut from the original
            ' string instead. The loop drops trailing characters until the Shift_JIS length is
            ' within intCutByte.
            strWork = Left(strTarget, strWork.Length - 1)
            Do While LenB(strWork) > intCutByte
                strWork = Left(strWork, strWork.Length - 1)
            Loop
            Return strWork
        Else
            Return strWork
        End If
    End Function

    ''' <summary>
    ''' Takes at most intGetByte Shift_JIS bytes from the right. Unlike LeftB, it steps back only
    ''' one character when the cut falls inside a double-byte character. For example, for "あいう" (6
    ''' bytes) and 3 bytes, the decode starts on the lone second byte of い, which decodes as a
    ''' different single-byte character followed by う. That result does not match Right("あいう", 2),
    ''' so the method returns "う".
    ''' </summary>
    Public Shared Function RightB(ByVal strTarget As String, ByVal intGetByte As Integer) As String
        Dim intStrLen As Integer = 0
        Dim intCutByte As Integer = intGetByte
        Dim intCutPoint As Integer = 0
        Dim abytWork As Byte()
        Dim strWork As String

        If String.IsNullOrEmpty(strTarget) Then
            Return ""
        End If

        ' バイト数を数える
        intStrLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strTarget)

        ' バイト数より大きい場合は調整する必要あり
        If intStrLen < intCutByte Then
            intCutByte = intStrLen
        Else
            ' 切り取る必要がある場合は元となる文字列の切り取り位置を計算
            intCutPoint = intStrLen - intCutByte
        End If

        ' Byte配列に変換する
        abytWork = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(strTarget)

        ' 変換した配列を指定したバイト数分の文字列へ変換する
        strWork = New String(System.Text.Encoding.GetEncoding("Shift_JIS").GetChars(abytWork, intCutPoint, intCutByte))

        ' 指定されたバイトで文字列が取得できない場合はここで抜ける
        If strWork.Length = 0 Then
            ' Reached when intGetByte is 0.
            Return ""
        End If

        ' 文字列を変換した結果が別れてはいけない文字の途中で区切れていると
        ' 違う文字になるので1文字戻す
        If Right(strTarget, strWork.Length) <> strWork Then
            ' Drops the first decoded character, which came from the split double-byte character,
            ' and takes the rest from the original string.
            Return Right(strTarget, strWork.Length - 1)
        End If

        Return strWork
    End Function

#End Region

End Class
