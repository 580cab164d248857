' Builds and runs the table definitions behind form data. It produces CREATE TABLE text for form
' tables and link tables and ALTER TABLE text for column changes, and runs DROP TABLE, existence
' checks and row checks. The SQL dialect follows ADV_INT_DBTYPE: SQL Server and PostgreSQL share
' one form, and Oracle adds its primary key with a separate ALTER TABLE. The connection class
' follows ADV_INT_PROVIDER. Each database method opens its own connection, runs one statement and
' closes it, reporting the outcome through its return value. mDropTable and mChkDataExist also
' fill a ByRef message.
Option Strict Off
Option Explicit On
Imports afCommon

Public Class clsAdvTableCreate

    ''' <summary>
    ''' Every table these methods create has the job-number column, and it appears in each of their
    ''' primary keys. The state column appears only in Main form tables.
    ''' </summary>
    Protected Const mstrJobNum As String = "ADV_FLOW_JOBNO"
    Protected Const mstrState As String = "ADV_FLOW_STAT"
    Protected Const mstrIndex As String = "_INDEX"

    '//SQLテーブル作成文
    Protected Const mstrSQLCreate As String = "CREATE TABLE "
    Protected Const mstrSQLConstraint As String = "CONSTRAINT "
    Protected Const mstrSQLPrimaryKey As String = " PRIMARY KEY(ADV_FLOW_JOBNO)" 'PRIMARY KEYを設定する場合
    Protected Const mstrSQLTypeChar As String = "char"
    ''' <summary>
    ''' Declared with no type and not Const, so under Option Strict Off it is an Object field read
    ''' from ADV_STR_TYPE_VCHAR each time an instance is built.
    ''' </summary>
    Protected mstrSQLTypeVarChar = ADV_STR_TYPE_VCHAR
    Protected Const mstrSQLTypeInt As String = "int"
    Protected Const mstrSQLTypeDecimal As String = "float" 'AccessだとNumericはない
    Protected Const mstrSQLDefault As String = "DEFAULT "
    Protected Const mstrSQLNull As String = "NULL"
    Protected Const mstrSQLNotNull As String = "NOT NULL"
    Protected Const mstrSQLNoPrimaryKey As String = " PRIMARY KEY(K_NO)" 'PRIMARY KEYを設定しない場合

    ''' <summary>
    ''' Filled by New with the two fixed columns. mshtTableColumnNum holds 2, the index of the last
    ''' filled slot.
    ''' </summary>
    Public mastrTableColumn() As ColumnInfo
    Public mshtTableColumnNum As Short
    Public mstrTypeChar As String
    Public mstrTypeVarChar As String
    Public mstrTypeInt As String
    Public mstrTypeDecimal As String

    Public mstrCreateSQL As String

    Private mblnSubTable As Boolean = False

    Public Sub New()
        ' Per-instance copies of the type names, taken from the constants above when the object is
        ' built.
        mstrTypeChar = mstrSQLTypeChar
        mstrTypeVarChar = mstrSQLTypeVarChar
        mstrTypeInt = mstrSQLTypeInt
        mstrTypeDecimal = mstrSQLTypeDecimal

        ReDim mastrTableColumn(2) '一時的に３つ
        mshtTableColumnNum = 2
        ' ReDim(2) creates indexes 0 to 2, but only 1 and 2 are filled, with the job-number and
        ' state columns. Index 0 keeps default structure values: Nothing strings and zero numbers.
        mastrTableColumn(1).strName = mstrJobNum
        mastrTableColumn(1).shtType = 1
        mastrTableColumn(1).strTypeName = mstrTypeInt
        mastrTableColumn(1).strDefault = "0"
        mastrTableColumn(1).shtNullFlg = 1 'NOT NULL
        mastrTableColumn(2).strName = mstrState
        mastrTableColumn(2).shtType = 1
        mastrTableColumn(2).strTypeName = mstrTypeInt
        mastrTableColumn(2).strDefault = "0"
        mastrTableColumn(2).shtNullFlg = 1 'NOT NULL
    End Sub

    ''' <summary>
    ''' フォーム作成時処理で作成されるテーブル用のCreate SQL文を作成する
    ''' </summary>
    ''' <param name="vstrTableName"></param>
    ''' <param name="vobjCtrlList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function mGetCreateTableSQL(ByVal vstrTableName As String, ByVal vobjCtrlList As IEnumerable(Of AdvFormEditor.Entity.Control.clsControl)) As String

        ' Shared and text-only: this function opens no connection, so a caller must run the
        ' returned text itself.
        Dim enumDBTableType As FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType

        ' An empty list, any multi-line block or any DetailSum control gives Main. Only a
        ' non-empty list with none of these gives Detail.
        If vobjCtrlList.Count = 0 Then
            '単票テーブルは除外
            enumDBTableType = FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType.Main
        Else
            'ヘッダー以外にトリガとなる複数行ブロックが一つでもある場合はアジェンダテーブル作成
            Dim objGridList As IEnumerable(Of AdvFormEditor.Entity.Control.clsControl) = From p In vobjCtrlList Where p.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock
            ' Count enumerates the whole query. The DetailSum check below runs only when no
            ' multi-line block was found.
            If objGridList.Count > 0 Then
                enumDBTableType = FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType.Main
            Else
                '複数行のイベントサマリが作成されている場合
                If (From p In vobjCtrlList Where p.pshtType = enumControlType.DetailSum).Any Then
                    'アジェンダテーブル作成
                    enumDBTableType = FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType.Main
                Else
                    '単票テーブル作成
                    enumDBTableType = FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType.Detail
                End If
            End If
        End If

        ' Main has ADV_FLOW_STAT and is keyed on ADV_FLOW_JOBNO alone, so it holds one row per
        ' job. Detail has ADV_RECINDEX instead and is keyed on (ADV_FLOW_JOBNO, ADV_RECINDEX), so
        ' one job can hold several rows.
        Dim objSb As New Text.StringBuilder
        ' Only the three listed database types produce text; any other ADV_INT_DBTYPE returns an
        ' empty string. Each AppendLine ends its piece with a line break. For table T1 of kind
        ' Main on SQL Server the lines are "CREATE TABLE T1 (", "ADV_FLOW_JOBNO int NOT NULL, ",
        ' "ADV_FLOW_STAT int NOT NULL, " and " CONSTRAINT T1_INDEX PRIMARY KEY(ADV_FLOW_JOBNO) )
        ' ".
        Select Case ADV_INT_DBTYPE
            Case AdvCommonDefine.enumDBType.SQLServer, AdvCommonDefine.enumDBType.PostgreSQL
                objSb.AppendLine(String.Format("CREATE TABLE {0} (", vstrTableName))
                objSb.AppendLine(mstrJobNum & " int NOT NULL, ")
                If enumDBTableType = FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType.Main Then
                    objSb.AppendLine(mstrState & " int NOT NULL, ")
                    ' The constraint closes the column list on the same line and is named from the
                    ' table, for example T1_INDEX for table T1.
                    objSb.AppendLine(String.Format(" CONSTRAINT {0}_INDEX PRIMARY KEY(ADV_FLOW_JOBNO) ) ", vstrTableName))
                Else
                    objSb.AppendLine(String.Format("{0} int NOT NULL, ", "ADV_RECINDEX"))
                    objSb.AppendLine(String.Format(" CONSTRAINT {0}_INDEX PRIMARY KEY(ADV_FLOW_JOBNO, {1}) ) ", vstrTableName, "ADV_RECINDEX"))
                End If
            ' Oracle gets two statements separated by semicolons. The first is the CREATE TABLE
            ' with no constraint. The second is an ALTER TABLE that adds an unnamed primary key on
            ' the same columns the other dialects key on.
            Case AdvCommonDefine.enumDBType.Oracle
                objSb.AppendLine(String.Format("CREATE TABLE {0} (", vstrTableName))
                objSb.AppendLine(mstrJobNum & " int NOT NULL, ")
                If enumDBTableType = FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition.enumDBTableType.Main Then
                    objSb.AppendLine(mstrState & " int NOT NULL); ")
                    objSb.AppendLine(String.Format("ALTER TABLE {0} ADD ", vstrTableName))
                    objSb.AppendLine("PRIMARY KEY(ADV_FLOW_JOBNO);")
                Else
                    objSb.AppendLine(String.Format("{0} int NOT NULL); ", "ADV_RECINDEX"))
                    objSb.AppendLine(String.Format("ALTER TABLE {0} ADD ", vstrTableName))
                    objSb.AppendLine(String.Format("PRIMARY KEY(ADV_FLOW_JOBNO, {0});", "ADV_RECINDEX"))
                End If
        End Select

        Return objSb.ToString

    End Function

    ''' <summary>
    ''' A value type, so New edits array elements in place through their index. Copying an element
    ''' into a variable and changing that copy would leave the array unchanged.
    ''' </summary>
    Public Structure ColumnInfo
        Dim strName As String
        Dim shtType As Short
        Dim strTypeName As String
        Dim intColumn As Integer
        Dim strDefault As String
        Dim shtNullFlg As Short
    End Structure

    '//ORACLEでエラーメッセージ取得時の改行を消す
    Public Shared Function mGetDispMessage(ByVal vstrMsg As String, ByVal vstrReplace As String) As String
        ' Replaces line breaks one at a time until none remain. A CR LF pair counts as one break
        ' and gets one copy of vstrReplace. Only when no pair is left are a lone CR and a lone LF
        ' replaced, at most one of each per pass. With replacement " ", "a CR LF b LF c" becomes
        ' "a b LF c" in the first pass and "a b c" in the second; the third pass finds nothing and
        ' exits. An empty replacement just removes the breaks.
        Dim shtLen As Short
        Dim strMsg As String
        Dim shtReturn As Short
        Dim shtNewLine As Short

        strMsg = vstrMsg

        Do
            ' InStr is 1-based and returns 0 when nothing is found. Left(s, pos - 1) keeps the
            ' text before the break, and Mid(s, pos + 2) keeps the text after the two-character
            ' pair.
            shtLen = InStr(strMsg, vbCrLf)
            If shtLen > 0 Then
                strMsg = Left(strMsg, shtLen - 1) & vstrReplace & Mid(strMsg, shtLen + 2)
            Else
                shtReturn = InStr(strMsg, vbCr)
                If shtReturn > 0 Then
                    strMsg = Left(strMsg, shtReturn - 1) & vstrReplace & Mid(strMsg, shtReturn + 1)
                End If
                shtNewLine = InStr(strMsg, vbLf)
                If shtNewLine > 0 Then
                    strMsg = Left(strMsg, shtNewLine - 1) & vstrReplace & Mid(strMsg, shtNewLine + 1)
                End If
            End If
            ' shtReturn and shtNewLine can hold values from an earlier pass, but a CR LF hit makes
            ' shtLen non-zero. The loop therefore exits only in a pass where all three searches
            ' ran and found nothing.
            If shtLen = 0 And shtReturn = 0 And shtNewLine = 0 Then
                Exit Do
            End If
        Loop

        Return strMsg

    End Function

    ''' <summary>
    ''' Tests for the table by running a full SELECT through ExecuteNonQuery and returns True only
    ''' if it ran without an exception. Any exception gives False and is discarded, whether it came
    ''' from a missing table, a failed connection or a bad name, so callers cannot tell these cases
    ''' apart.
    ''' </summary>
    Public Shared Function mChkTableExist(ByVal vstrTableName As String) As Boolean

        Dim conAdvance As IDbConnection
        Dim blnOK As Boolean = False

        Dim strSQL As String

        strSQL = "select * from " + vstrTableName

        Try

            '一度もレイアウトを作成した事が無い場合、テーブルが存在しない為、exceptionになる

            Select Case ADV_INT_PROVIDER
                ' Provider 1 and any value other than 2 both use SqlClient; only 2 uses OleDb.
                ' mDropTable and mChkDataExist make the same choice.
                Case 1 'SqlClient
                    conAdvance = New SqlClient.SqlConnection(ADV_STR_DBCONNECT)
                Case 2 'OleDb
                    conAdvance = New OleDb.OleDbConnection(ADV_STR_DBCONNECT)
                Case Else
                    conAdvance = New SqlClient.SqlConnection(ADV_STR_DBCONNECT)
            End Select
            conAdvance.Open()
            Dim cmd As IDbCommand = conAdvance.CreateCommand
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()
            blnOK = True

        Catch ex As Exception
        Finally

            ' The connection is closed only if it reached the Open state, so a failure before or
            ' during Open leaves nothing to close.
            If Not conAdvance Is Nothing Then
                If conAdvance.State = ConnectionState.Open Then
                    conAdvance.Close()
                End If
            End If

        End Try

        Return blnOK

    End Function

    ''' <summary>
    ''' Drops the table inside a transaction on its own connection and returns True only after
    ''' Commit succeeds. An empty name returns False at once, without opening a connection or
    ''' touching rstrErrorMsg.
    ''' </summary>
    Public Function mDropTable(ByVal vstrTableName As String, ByRef rstrErrorMsg As String) As Boolean

        Dim conAdvance As IDbConnection
        Dim objTran As IDbTransaction
        Dim blnOK As Boolean = False

        If vstrTableName = "" Then Exit Function

        Dim strSQL As String
        strSQL = "Drop Table " + vstrTableName

        Try

            Select Case ADV_INT_PROVIDER
                Case 1 'SqlClient
                    conAdvance = New SqlClient.SqlConnection(ADV_STR_DBCONNECT)
                Case 2 'OleDb
                    conAdvance = New OleDb.OleDbConnection(ADV_STR_DBCONNECT)
                Case Else
                    conAdvance = New SqlClient.SqlConnection(ADV_STR_DBCONNECT)
            End Select
            conAdvance.Open()
            objTran = conAdvance.BeginTransaction()
            Dim cmd As IDbCommand = conAdvance.CreateCommand
            cmd.Transaction = objTran
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()
            objTran.Commit()
            blnOK = True

        Catch ex As Exception
            ' The message has its line breaks turned into spaces before being stored. If the
            ' rollback also fails, that second exception is swallowed and the first message is
            ' kept.
            rstrErrorMsg = mGetDispMessage(ex.Message, " ")
            Try
                objTran.Rollback()
            Catch ex2 As Exception
                rstrErrorMsg = mGetDispMessage(ex.Message, " ")
            End Try
        Finally
            conAdvance.Close()
        End Try

        Return blnOK

    End Function

    ''' <summary>
    ''' Returns a three-way code. It gives 1 when the query yields at least one row and 0 when it
    ''' yields none. It gives -1 when the connection or query fails, and only then sets rstrError,
    ''' to a fixed prefix, a line feed and the raw exception text. The exception text keeps its line
    ''' breaks here, unlike in mDropTable.
    ''' </summary>
    Public Function mChkDataExist(ByVal vstrTableName As String, ByRef rstrError As String) As Short

        Dim conAdvance As IDbConnection
        Dim dr As IDataReader
        Dim strSQL As String
        Dim shtRet As Short
        Dim blnOK As Boolean

        shtRet = 0
        blnOK = False
        strSQL = "select ADV_FLOW_JOBNO from " + vstrTableName

        Try

            Select Case ADV_INT_PROVIDER
                Case 1 'SqlClient
                    conAdvance = New SqlClient.SqlConnection(ADV_STR_DBCONNECT)
                Case 2 'OleDb
                    conAdvance = New OleDb.OleDbConnection(ADV_STR_DBCONNECT)
                Case Else
                    conAdvance = New SqlClient.SqlConnection(ADV_STR_DBCONNECT)
            End Select
            conAdvance.Open()
            Dim cmd As IDbCommand = conAdvance.CreateCommand
            cmd.CommandText = strSQL
            dr = cmd.ExecuteReader()
            ' Only the first row is read; its presence alone decides the result.
            blnOK = dr.Read()
            If blnOK = True Then
                shtRet = 1
            End If

        Catch ex As Exception
            rstrError = "既存データの取得時にエラーが発生しました：" & vbLf & ex.Message
            shtRet = -1
        Finally
            conAdvance.Close()
        End Try

        Return shtRet
    End Function

    ''' <summary>
    ''' ALTER TABLE文を取得する
    ''' </summary>
    ''' <param name="vstrTableName"></param>
    ''' <remarks></remarks>
    Public Function mGetAlterTableSQL(ByVal vstrTableName As String, ByVal aobjAlterInfo() As clsAdvAlterInfo) As List(Of String)

        ' Turns each clsAdvAlterInfo into one ALTER TABLE string, in array order, so the list has
        ' one entry per input. A Nothing array gives an empty list. Nothing is executed here. If
        ' the alter mode is neither AlterAdd nor AlterMod, or ADV_INT_DBTYPE is none of the three
        ' handled types, that entry is an empty string.
        Dim strWork As String
        Dim strTable As String = vstrTableName.Trim()
        Dim listSql As New List(Of String)

        Dim argFAST_VARIABLE As Boolean = False

        If Not aobjAlterInfo Is Nothing Then
            For Each objColumnInfo2 As clsAdvAlterInfo In aobjAlterInfo
                strWork = ""

                Select Case ADV_INT_DBTYPE
                    Case AdvCommonDefine.enumDBType.SQLServer, AdvCommonDefine.enumDBType.PostgreSQL
                        Select Case objColumnInfo2.penumAlterMode
                            Case clsDefinition.enumAlterMode.AlterAdd
                                If objColumnInfo2.penumType = clsDefinition.ColumnType.varcharType Then
                                    ' For SQL Server and PostgreSQL a varchar size above 8000
                                    ' becomes (max). A size of 10000 gives (max), while 8000 gives
                                    ' (8000) and 200 gives (200). Every column in this branch is
                                    ' declared NULL.
                                    If objColumnInfo2.pintSize > 8000 Then
                                        strWork = "ALTER TABLE " & vstrTableName & " ADD " & objColumnInfo2.pstrColumnName & " " + ADV_STR_TYPE_VCHAR + "(max) NULL"
                                    Else
                                        strWork = "ALTER TABLE " & vstrTableName & " ADD " & objColumnInfo2.pstrColumnName & " " + ADV_STR_TYPE_VCHAR + "(" & objColumnInfo2.pintSize & ") NULL"
                                    End If
                                Else
                                    ' Any column type other than varchar is written as float, the
                                    ' same type mstrSQLTypeDecimal names.
                                    strWork = "ALTER TABLE " & vstrTableName & " ADD " & objColumnInfo2.pstrColumnName & " float NULL"
                                End If
                            Case clsDefinition.enumAlterMode.AlterMod
                                If objColumnInfo2.penumType = clsDefinition.ColumnType.varcharType Then
                                    If objColumnInfo2.pintSize > 8000 Then
                                        strWork = "ALTER TABLE " & vstrTableName & " ALTER COLUMN " & objColumnInfo2.pstrColumnName & " " + ADV_STR_TYPE_VCHAR + "(max) NULL"
                                    Else
                                        strWork = "ALTER TABLE " & vstrTableName & " ALTER COLUMN " & objColumnInfo2.pstrColumnName & " " + ADV_STR_TYPE_VCHAR + "(" & objColumnInfo2.pintSize & ") NULL"
                                    End If
                                Else
                                    strWork = "ALTER TABLE " & vstrTableName & " ALTER COLUMN " & objColumnInfo2.pstrColumnName & " float NULL"
                                End If
                        End Select

                    Case AdvCommonDefine.enumDBType.Oracle
                        Select Case objColumnInfo2.penumAlterMode
                            Case clsDefinition.enumAlterMode.AlterAdd
                                ' The Oracle branch writes the size as given, with no 8000 cap and
                                ' no NULL clause.
                                If objColumnInfo2.penumType = clsDefinition.ColumnType.varcharType Then
                                    strWork = "ALTER TABLE " & vstrTableName & " ADD " _
                                                & objColumnInfo2.pstrColumnName + " " + ADV_STR_TYPE_VCHAR + "(" & objColumnInfo2.pintSize & ")"
                                Else
                                    strWork = "ALTER TABLE " & vstrTableName & " ADD " & objColumnInfo2.pstrColumnName & " float"
                                End If
                            Case clsDefinition.enumAlterMode.AlterMod
                                If objColumnInfo2.penumType = clsDefinition.ColumnType.varcharType Then
                                    strWork = "ALTER TABLE " & vstrTableName & " ALTER " _
                                                & objColumnInfo2.pstrColumnName & " SET DATA TYPE " + ADV_STR_TYPE_VCHAR + "(" _
                                                & objColumnInfo2.pintSize & ")"
                                Else
                                    strWork = "ALTER TABLE " & vstrTableName & " ALTER " & objColumnInfo2.pstrColumnName & " SET DATA TYPE float"
                                End If
                        End Select
                End Select

                ' Added even when empty, so each entry keeps the position of its source item.
                listSql.Add(strWork)
            Next
        End If

        Return listSql

    End Function

    ''' <summary>
    ''' Carries one column change for mGetAlterTableSQL: the column name, a nullable size, the
    ''' column type and the add-or-modify mode. The size is read only for varchar columns.
    ''' </summary>
    Public Class clsAdvAlterInfo

        Private _pstrColumnName As String
        Private _pintSize As Integer?
        Private _penumType As clsDefinition.ColumnType
        Private _penumAlterMode As clsDefinition.enumAlterMode

        Public Property pstrColumnName() As String
            Get
                Return _pstrColumnName
            End Get
            Set(ByVal value As String)
                _pstrColumnName = value
            End Set
        End Property

        Public Property pintSize() As Integer?
            Get
                Return _pintSize
            End Get
            Set(ByVal value As Integer?)
                _pintSize = value
            End Set
        End Property

        Public Property penumType() As clsDefinition.ColumnType
            Get
                Return _penumType
            End Get
            Set(ByVal value As clsDefinition.ColumnType)
                _penumType = value
            End Set
        End Property

        Public Property penumAlterMode() As clsDefinition.enumAlterMode
            Get
                Return _penumAlterMode
            End Get
            Set(ByVal value As clsDefinition.enumAlterMode)
                _penumAlterMode = value
            End Set
        End Property

        Public Sub New(ByVal vstrColumnName As String, ByVal vintSize As Integer?, ByVal venumType As clsDefinition.ColumnType, ByVal venumAlterMode As clsDefinition.enumAlterMode)
            _pintSize = Nothing
            _pstrColumnName = vstrColumnName
            _pintSize = vintSize
            _penumType = venumType
            _penumAlterMode = venumAlterMode
        End Sub

    End Class

    ''' <summary>
    ''' リンク（ADV_LINK_XXXX）テーブル作成用SQL文を取得する　2013.9.13
    ''' </summary>
    ''' <param name="vstrTableName"></param>
    ''' <returns>CREATE TABLE文</returns>
    ''' <remarks></remarks>
    Public Function mGetCreateLinkTableSQL(ByVal vstrTableName As String) As String

        ' The link table has the job number plus ten numbered pairs, each a nullable int job
        ' number and a nullable 40-character title. It is keyed on ADV_FLOW_JOBNO, so each job has
        ' one row with room for ten links. Column types are written as literals rather than taken
        ' from mstrTypeInt or ADV_STR_TYPE_VCHAR. Any other ADV_INT_DBTYPE returns an empty
        ' string, as in mGetCreateTableSQL.
        Dim objSb As New Text.StringBuilder

        Select Case ADV_INT_DBTYPE
            Case AdvCommonDefine.enumDBType.SQLServer, AdvCommonDefine.enumDBType.PostgreSQL
                objSb.AppendLine(String.Format("CREATE TABLE {0} (", vstrTableName))
                objSb.AppendLine(mstrJobNum & " int NOT NULL, ")
                objSb.AppendLine("LINK_ReferJobNo1 int , ")
                objSb.AppendLine("LINK_ReferTitle1 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo2 int , ")
                objSb.AppendLine("LINK_ReferTitle2 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo3 int , ")
                objSb.AppendLine("LINK_ReferTitle3 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo4 int , ")
                objSb.AppendLine("LINK_ReferTitle4 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo5 int , ")
                objSb.AppendLine("LINK_ReferTitle5 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo6 int , ")
                objSb.AppendLine("LINK_ReferTitle6 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo7 int , ")
                objSb.AppendLine("LINK_ReferTitle7 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo8 int , ")
                objSb.AppendLine("LINK_ReferTitle8 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo9 int , ")
                objSb.AppendLine("LINK_ReferTitle9 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo10 int , ")
                objSb.AppendLine("LINK_ReferTitle10 varchar(40) , ")
                objSb.AppendLine(String.Format(" CONSTRAINT {0}_INDEX PRIMARY KEY(ADV_FLOW_JOBNO) ) ", vstrTableName))
            ' Same columns, but the last title closes the table. The key is then added by a
            ' separate ALTER TABLE, so no _INDEX constraint name appears in this branch.
            Case AdvCommonDefine.enumDBType.Oracle
                objSb.AppendLine(String.Format("CREATE TABLE {0} (", vstrTableName))
                objSb.AppendLine(mstrJobNum & " int NOT NULL, ")
                objSb.AppendLine("LINK_ReferJobNo1 int , ")
                objSb.AppendLine("LINK_ReferTitle1 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo2 int , ")
                objSb.AppendLine("LINK_ReferTitle2 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo3 int , ")
                objSb.AppendLine("LINK_ReferTitle3 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo4 int , ")
                objSb.AppendLine("LINK_ReferTitle4 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo5 int , ")
                objSb.AppendLine("LINK_ReferTitle5 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo6 int , ")
                objSb.AppendLine("LINK_ReferTitle6 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo7 int , ")
                objSb.AppendLine("LINK_ReferTitle7 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo8 int , ")
                objSb.AppendLine("LINK_ReferTitle8 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo9 int , ")
                objSb.AppendLine("LINK_ReferTitle9 varchar(40) , ")
                objSb.AppendLine("LINK_ReferJobNo10 int , ")
                objSb.AppendLine("LINK_ReferTitle10 varchar(40) );")
                objSb.AppendLine(String.Format("ALTER TABLE {0} ADD ", vstrTableName))
                objSb.AppendLine("PRIMARY KEY(ADV_FLOW_JOBNO);")
        End Select

        Return objSb.ToString

    End Function

End Class

''' <summary>
''' Plain data holder with three public fields and no behaviour of its own.
''' </summary>
Public Class clsAdvTitleInfo
    Public pstrID As String
    Public pshtMustFlg As Short
    Public pstrInputStage As String
End Class
