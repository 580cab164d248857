' Stand-in for the editor's common library afCommon: AdvDataAccess (runs the given SQL through ADO.NET, SqlClient or
' OleDb as ADV_INT_PROVIDER names; "@name" parameters; one transaction from AdvBeginTrans to AdvTransClose; errors
' come back in the ByRef message), AdvCommonDefine (settings read from the editor's appSettings: ADV_STR_DBCONNECT,
' ADV_INT_PROVIDER 1 = SqlClient / 2 = OleDb, ADV_INT_DBTYPE) and AdvCommonFunction (mArrayAdd, mSQLEscapeReplace).
Imports System.Configuration
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace afCommon
    Public Module AdvCommonDefine
        Public Enum enumDBType
            SQLServer
            PostgreSQL
            Oracle
            EnumORACLE_JP
            CASTEMMA
            FUSION
        End Enum

        ''' <summary>エディタのデータベース接続文字列</summary>
        Public ReadOnly Property ADV_STR_DBCONNECT As String
            Get
                Return ConfigurationManager.AppSettings("ADV_STR_DBCONNECT")
            End Get
        End Property

        ''' <summary>プロバイダ（1：SqlClient、2：OleDb）</summary>
        Public ReadOnly Property ADV_INT_PROVIDER As Integer
            Get
                Return CInt(ConfigurationManager.AppSettings("ADV_INT_PROVIDER"))
            End Get
        End Property

        ''' <summary>データベースの種類（enumDBType の値）</summary>
        Public ReadOnly Property ADV_INT_DBTYPE As Integer
            Get
                Return CInt(ConfigurationManager.AppSettings("ADV_INT_DBTYPE"))
            End Get
        End Property
    End Module

    Public Module AdvCommonFunction
        ''' <summary>配列の末尾に要素を追加する（Nothing の配列は 1 要素の配列になる）</summary>
        Public Sub mArrayAdd(Of T)(ByRef raryArray As T(), ByVal vobjValue As T)
            If raryArray Is Nothing Then
                raryArray = New T() {vobjValue}
            Else
                ReDim Preserve raryArray(raryArray.Length)
                raryArray(raryArray.Length - 1) = vobjValue
            End If
        End Sub

        ''' <summary>SQL の文字列リテラル用に単一引用符を二重にする</summary>
        Public Function mSQLEscapeReplace(ByVal vstrValue As String) As String
            Return Replace(vstrValue, "'", "''")
        End Function
    End Module

    ''' <summary>
    ''' 汎用SQL実行クラス。AdvBeginTrans から AdvTransClose までの SQL は一つの接続・トランザクションで実行し、
    ''' それ以外は呼び出しごとに接続を開く。ParameterAdd で追加したパラメータは次の実行で使い、実行後に消す。
    ''' 失敗時は False を返し、エラー内容を ByRef の文字列に入れる。
    ''' </summary>
    Public Class AdvDataAccess
        Private _pobjConnection As IDbConnection
        Private _pobjTransaction As IDbTransaction
        Private _pobjReader As IDataReader
        Private ReadOnly _pobjParameter As New List(Of KeyValuePair(Of String, Object))

        Public Sub ParameterAdd(ByVal vstrName As String, ByVal vobjValue As Object)
            _pobjParameter.Add(New KeyValuePair(Of String, Object)(vstrName, vobjValue))
        End Sub

        ''' <param name="vintProvider">0 のときは ADV_INT_PROVIDER</param>
        ''' <param name="vintTimeout">コマンドタイムアウト（秒）。負のときはプロバイダの既定値</param>
        Public Function AdvDataReaderOpen(ByVal vstrConnect As String, ByVal vstrSQL As String, ByRef rstrError As String, _
                                          Optional ByVal vintProvider As Integer = 0, Optional ByVal vintTimeout As Integer = -1) As Boolean
            Return mReaderOpen(vstrConnect, vstrSQL, rstrError, vintProvider, vintTimeout)
        End Function

        Public Function AdvParamDataReaderOpen(ByVal vstrConnect As String, ByVal vstrSQL As String, ByRef rstrError As String, _
                                               Optional ByVal vintProvider As Integer = 0) As Boolean
            Return mReaderOpen(vstrConnect, vstrSQL, rstrError, vintProvider, -1)
        End Function

        Public Sub AdvDataReaderGet(ByRef robjReader As IDataReader)
            robjReader = _pobjReader
        End Sub

        Public Sub AdvDataReaderClose()
            If _pobjReader IsNot Nothing Then _pobjReader.Close()
            _pobjReader = Nothing
            If _pobjTransaction Is Nothing Then mCloseConnection()
        End Sub

        Public Function AdvBeginTrans(ByVal vstrConnect As String, ByRef rstrError As String, Optional ByVal vintProvider As Integer = 0) As Boolean
            Try
                mOpenConnection(vstrConnect, vintProvider)
                _pobjTransaction = _pobjConnection.BeginTransaction()
                Return True
            Catch ex As Exception
                rstrError = ex.Message
                mCloseConnection()
                Return False
            End Try
        End Function

        ''' <summary>更新系 SQL を実行する（トランザクション中はその中で）。vstrTable は結果の表名で、実行には使わない</summary>
        Public Function AdvParamDataSetOpen(ByVal vstrConnect As String, ByVal vstrSQL As String, ByVal vstrTable As String, _
                                            ByRef rstrError As String, Optional ByVal vintProvider As Integer = 0) As Boolean
            Dim blnOwnConnection As Boolean = _pobjTransaction Is Nothing
            Try
                If blnOwnConnection Then mOpenConnection(vstrConnect, vintProvider)
                mCreateCommand(vstrSQL, -1).ExecuteNonQuery()
                Return True
            Catch ex As Exception
                rstrError = ex.Message
                Return False
            Finally
                _pobjParameter.Clear()
                If blnOwnConnection Then mCloseConnection()
            End Try
        End Function

        ''' <summary>AdvBeginTrans で開いたトランザクションの中で SQL を実行する</summary>
        Public Function AdvTransDataSetOpen(ByVal vstrSQL As String, ByVal vstrTable As String, ByRef rstrError As String, _
                                            Optional ByVal vintProvider As Integer = 0) As Boolean
            If _pobjTransaction Is Nothing Then
                rstrError = "トランザクションが開始されていません"
                Return False
            End If
            Return AdvParamDataSetOpen(Nothing, vstrSQL, vstrTable, rstrError, vintProvider)
        End Function

        Public Function AdvCommitTrans(ByRef rstrError As String) As Boolean
            Try
                _pobjTransaction.Commit()
                Return True
            Catch ex As Exception
                rstrError = ex.Message
                Return False
            End Try
        End Function

        Public Function AdvRollbackTrans(ByRef rstrError As String) As Boolean
            Try
                _pobjTransaction.Rollback()
                Return True
            Catch ex As Exception
                rstrError = ex.Message
                Return False
            End Try
        End Function

        Public Sub AdvTransClose()
            If _pobjTransaction IsNot Nothing Then _pobjTransaction.Dispose()
            _pobjTransaction = Nothing
            mCloseConnection()
        End Sub

        Private Function mReaderOpen(ByVal vstrConnect As String, ByVal vstrSQL As String, ByRef rstrError As String, _
                                     ByVal vintProvider As Integer, ByVal vintTimeout As Integer) As Boolean
            Try
                If _pobjTransaction Is Nothing Then mOpenConnection(vstrConnect, vintProvider)
                _pobjReader = mCreateCommand(vstrSQL, vintTimeout).ExecuteReader()
                Return True
            Catch ex As Exception
                rstrError = ex.Message
                If _pobjTransaction Is Nothing Then mCloseConnection()
                Return False
            Finally
                _pobjParameter.Clear()
            End Try
        End Function

        Private Sub mOpenConnection(ByVal vstrConnect As String, ByVal vintProvider As Integer)
            mCloseConnection()
            ' clsAdvTableCreate と同じく 2 だけが OleDb、それ以外は SqlClient
            If If(vintProvider = 0, ADV_INT_PROVIDER, vintProvider) = 2 Then
                _pobjConnection = New OleDbConnection(vstrConnect)
            Else
                _pobjConnection = New SqlConnection(vstrConnect)
            End If
            _pobjConnection.Open()
        End Sub

        Private Sub mCloseConnection()
            If _pobjConnection IsNot Nothing Then _pobjConnection.Dispose()
            _pobjConnection = Nothing
        End Sub

        ''' <summary>
        ''' コマンドを作る。OleDb は名前付きパラメータを使えないため、SQL 中の "@name" を "?" に置き換え、
        ''' 出現順にパラメータを並べる。
        ''' </summary>
        Private Function mCreateCommand(ByVal vstrSQL As String, ByVal vintTimeout As Integer) As IDbCommand
            Dim objCommand As IDbCommand = _pobjConnection.CreateCommand()
            objCommand.Transaction = _pobjTransaction
            If vintTimeout >= 0 Then objCommand.CommandTimeout = vintTimeout
            Dim dicValue As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each objParam As KeyValuePair(Of String, Object) In _pobjParameter
                dicValue(objParam.Key) = objParam.Value
            Next
            If TypeOf _pobjConnection Is OleDbConnection AndAlso dicValue.Count > 0 Then
                For Each objMatch As Match In Regex.Matches(vstrSQL, "@\w+")
                    mAddParameter(objCommand, objMatch.Value, dicValue(objMatch.Value))
                Next
                vstrSQL = Regex.Replace(vstrSQL, "@\w+", "?")
            Else
                For Each objParam As KeyValuePair(Of String, Object) In dicValue
                    mAddParameter(objCommand, objParam.Key, objParam.Value)
                Next
            End If
            objCommand.CommandText = vstrSQL
            Return objCommand
        End Function

        Private Sub mAddParameter(ByVal vobjCommand As IDbCommand, ByVal vstrName As String, ByVal vobjValue As Object)
            Dim objParameter As IDbDataParameter = vobjCommand.CreateParameter()
            objParameter.ParameterName = vstrName
            objParameter.Value = If(vobjValue, DBNull.Value)
            vobjCommand.Parameters.Add(objParameter)
        End Sub
    End Class
End Namespace
