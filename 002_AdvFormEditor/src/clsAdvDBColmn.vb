Option Strict Off
Option Explicit On

''' <summary>
''' データベースの列情報を取得するクラス
''' </summary>
Public Class clsAdvDBColmn

    ''' <summary>
    ''' エディタの接続文字列をOLE DB形式で返します。プロバイダ指定のない（SqlClient形式の）文字列には
    ''' SQLOLEDB を付け、プロバイダ指定のある文字列はそのまま返します。
    ''' </summary>
    Public Shared Function mGetOleDBString(ByVal vstrConnect As String) As String
        ' The "Provider=" test ignores case and matches anywhere, so "provider=MSOLEDBSQL;..." is
        ' returned unchanged.
        If vstrConnect.IndexOf("Provider=", StringComparison.OrdinalIgnoreCase) >= 0 Then Return vstrConnect
        ' For example, "Data Source=s;Initial Catalog=d" becomes "Provider=SQLOLEDB;Data
        ' Source=s;Initial Catalog=d".
        Return "Provider=SQLOLEDB;" & vstrConnect
    End Function

    ''' <summary>
    ''' テーブルの列の最大長（INFORMATION_SCHEMA.COLUMNS の CHARACTER_MAXIMUM_LENGTH）を返します。
    ''' vstrConnect はマスタ参照のOLE DB接続文字列で、SQLOLEDB の場合は SqlClient で接続します。
    ''' 列が見つからない場合は0を返します。
    ''' </summary>
    Public Shared Function mGetColumnSize(ByVal vstrConnect As String, ByVal vstrSchema As String, ByVal vstrTable As String, ByVal vstrColumn As String) As Integer
        Dim objBuilder As New Common.DbConnectionStringBuilder With {.ConnectionString = vstrConnect}
        ' Only SQLOLEDB, compared without case, switches to SqlClient. Any other provider is
        ' opened through OleDb with the string as given.
        Dim blnSqlClient As Boolean = String.Equals(CStr(objBuilder("Provider")), "SQLOLEDB", StringComparison.OrdinalIgnoreCase)
        Dim objConnection As IDbConnection
        If blnSqlClient Then
            ' SqlClient rejects the Provider keyword, so it is removed first.
            objBuilder.Remove("Provider")
            objConnection = New SqlClient.SqlConnection(objBuilder.ConnectionString)
        Else
            objConnection = New OleDb.OleDbConnection(vstrConnect)
        End If
        ' Using disposes the connection on every exit, including Return 0 and exceptions from Open
        ' or the query.
        Using objConnection
            objConnection.Open()
            Dim objCommand As IDbCommand = objConnection.CreateCommand
            ' OLE DB は名前付きパラメータを持たないため、位置（?）で渡す
            Dim astrValue() As String = {vstrTable, vstrColumn, vstrSchema}
            ' Names and values share the order table, column, schema, so index i of each array
            ' pairs up.
            Dim astrName() As String = If(blnSqlClient, New String() {"@TABLE", "@COLUMN", "@SCHEMA"}, New String() {"?", "?", "?"})
            objCommand.CommandText = String.Format("select CHARACTER_MAXIMUM_LENGTH from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = {0} and COLUMN_NAME = {1}", astrName(0), astrName(1))
            ' Without a schema, a matching column in any schema may supply the size.
            If Not String.IsNullOrEmpty(vstrSchema) Then objCommand.CommandText &= " and TABLE_SCHEMA = " & astrName(2)
            ' An upper bound of 1 adds the table and column parameters only, and 2 adds the
            ' schema, so the parameter count always equals the placeholders.
            For intIndex As Integer = 0 To If(String.IsNullOrEmpty(vstrSchema), 1, 2)
                Dim objParameter As IDbDataParameter = objCommand.CreateParameter
                objParameter.ParameterName = astrName(intIndex)
                objParameter.Value = astrValue(intIndex)
                objCommand.Parameters.Add(objParameter)
            Next
            Dim objSize As Object = objCommand.ExecuteScalar
            ' Nothing means no row matched. DBNull means a column with no character length, such
            ' as a numeric one. Both give 0.
            If objSize Is Nothing OrElse IsDBNull(objSize) Then Return 0
            Return CInt(objSize)
        End Using
    End Function

End Class
