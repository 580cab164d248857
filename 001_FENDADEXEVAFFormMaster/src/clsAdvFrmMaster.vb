' Holds the definition of one lookup master, namely its table, displayed columns, search fields
' and connection settings, and turns it into OLE DB SQL text and ASP.NET HTML controls for a
' picker page. When a page is drawn, mGetSearchTable renders the search inputs and stores each
' field's control ID on its clsAdvFrmMasterSearch entry. On postback, mCheckSearchCondition
' validates the posted values and mSetSearchCondition copies them back into those entries, reading
' by the same IDs. mGetMasterTable turns the entries into a WHERE clause with positional "?"
' parameters, counts the matches, reads one page into each item's pastrData and pastrToolTipData
' arrays and passes them to mCreateHtmlTable. Three instance counters (search IDs, parameter
' suffixes, row stripes) are reset at the start of the method that uses them, and the connection
' string is rebuilt from the stored fields, decrypting the password, on every use.
Option Explicit On

Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <remarks>
''' お気に入り、設定の中で、使われている為、
''' エラーなど見ないで変更した場合影響なので
''' できるだけ方向は変更しない方がよい
''' </remarks>
<Serializable()> _
Public Class clsAdvFrmMaster
    ''' <summary>
    ''' The query-string keys name the parameters of the picker page. The script written by
    ''' mCreatemOpenMasterReferScript spells them out as the literals "CTRL" and "FORMID" instead of
    ''' using these constants, so renaming either side alone breaks the link between them.
    ''' </summary>
    Public Const ADV_QUERYSTRING_CONTROLID As String = "CTRL"
    Public Const ADV_QUERYSTRING_FORMID As String = "FORMID"
    ''' <summary>
    ''' ADV_UNIQUE_ID and ADV_VALUE are attribute names that mCreateHtmlTable puts on each data
    ''' row's radio button. They carry the formatted key value and display value of that row for
    ''' client script to read.
    ''' </summary>
    Public Const ADV_UNIQUE_ID As String = "AdvUniqueID"
    Public Const ADV_VALUE As String = "AdvValue"
    ''' <summary>
    ''' The Check, Label, From and To prefixes are put in front of a search field's control ID by
    ''' mGetSearchTable. mCheckSearchCondition and mSetSearchCondition rebuild the same names to
    ''' read Request.Form, so all three methods must agree. Example: a range field with control ID
    ''' "CODE3" posts as "FromCODE3" and "ToCODE3".
    ''' </summary>
    Public Const ADV_PREFIX_CHECK As String = "Check"
    Public Const ADV_PREFIX_LABEL As String = "Label"
    Public Const ADV_PREFIX_RANGE_FROM As String = "From"
    Public Const ADV_PREFIX_RANGE_To As String = "To"
    ''' <summary>
    ''' Text placed between the From and To inputs of a range search row.
    ''' </summary>
    Public Const ADV_RANGE_OPTION_LABEL As String = "～"
    ''' <summary>表示するレコード数</summary>
    Private _pintMaxGetNumber As Integer = 30
    ''' <summary><see cref="clsAdvFrmMasterItem"/>を保持</summary>
    Private _paobjMasterItem As clsAdvFrmMasterItem() 'マスター項目
    ''' <summary>検索条件を保持</summary>
    Private _paobjMasterSearch As clsAdvFrmMasterSearch() 'マスター検索項目：保存
    ''' <summary>SearchArrayのオリジナルと変わっているかどうか</summary>
    ''' <remarks>オリジナルと異なっている場合、お気に入りの表示を外す</remarks>
    Private _pblnSearchChange As Boolean = False
    ''' <summary>検索のAndOr条件</summary>
    Private _penumSearchCondition As enumMasterSearchCondition = enumMasterSearchCondition.SearchAnd
    ''' <summary>
    ''' Bare table name. Every query writes it as "schema.table" when pstrTableSchemaName is set and
    ''' as the bare name otherwise; for example, schema "sch" and table "M1" give "sch.M1".
    ''' </summary>
    Private _pstrTableName As String = ""
    ''' <summary>Idの名前をキーにしているため、キーの重複を避けるため</summary>
    Private _pstrEditControlID As String = ""
    ''' <summary>テーブル情報</summary>
    Private _penumTableViewType As enumTableViewType   '定義/参照
    ''' <summary>テーブルのスキーマ名</summary>
    Private _pstrTableSchemaName As String = ""
    ''' <summary>データベースの種類</summary>
    Private _penumDBSoftware As enumDBType = enumDBType.SQLServer
    ''' <summary>接続サーバー名</summary>
    Private _pstrServerName As String = "localhost" '外部参照DBサーバー名(サーバー接続)
    ''' <summary>ログインID</summary>
    Private _pstrLogonID As String = ""
    ''' <summary>パスワード</summary>
    Private _pstrPassword As String = ""
    ''' <summary>パスワードソルト</summary>
    Private _pstrSalt As String = ""
    ''' <summary>データベース名</summary>
    Private _pstrDataBaseName As String = ""
    ''' <summary>認証タイプ</summary>
    Private _penumRefDBAuthType As enumRefDBAuthType = enumRefDBAuthType.AuthSQL
    ''' <summary>最初に表示する際のソート項目</summary>
    Private _pstrInitSort As String = ""
    ''' <summary>最初に表示する際の昇順降順</summary>
    ''' <remarks> <para>Trueの場合、昇順、Falseの場合、降順になる</para>
    ''' <para>初期値はTrue(昇順)になる</para></remarks>
    Private _pblnInitSortASC As Boolean = True
    ''' <summary>選択可能な表示件数一覧</summary>
    Private _paintGetNumberList() As Integer = {10, 30, 50, 100}
    ''' <summary>リストの行数(奇数行/偶数行の判定用)</summary>
    Private mintListRowClass As Integer = 0
    ''' <summary>検索条件数</summary>
    Private _mintWhereCreateCount As Integer = 0
    Public Property pstrEditControlID() As String
        Get
            ' Lookup key for mGetFrmMaster, which returns the first master in an array whose value
            ' equals the requested key. If two masters share a value, the second can never be
            ' returned.
            Return _pstrEditControlID
        End Get
        Set(ByVal value As String)
            _pstrEditControlID = value
        End Set
    End Property
    ''' <summary>
    ''' マスタ名：リスト表示するためのマスタ名、テーブル名
    ''' </summary>
    Public Property pstrTableName() As String
        Get
            Return _pstrTableName
        End Get
        Set(ByVal Value As String)
            _pstrTableName = Value
        End Set
    End Property
    ''' <summary>
    ''' このマスター作成での表示上限数：現在この数しか表示しようがない
    ''' </summary>
    Public Property pintMaxGetNumber() As Integer
        Get
            ' mGetMasterTable falls back to this page size when its caller passes no value; the
            ' field starts at 30.
            Return _pintMaxGetNumber
        End Get
        Set(ByVal Value As Integer)
            _pintMaxGetNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' マスタ項目
    ''' </summary>
    Public Property paobjMasterItem() As clsAdvFrmMasterItem()
        Get
            ' Order matters here. mGetDDLMasterList takes element 0 as the list value and element
            ' 1 as the list text, and mGetMasterDisplayValue uses the first Key-typed item and the
            ' first Display-typed item. mGetMasterTable overwrites each item's pastrData and
            ' pastrToolTipData on every call.
            Return _paobjMasterItem
        End Get
        Set(ByVal Value As clsAdvFrmMasterItem())
            _paobjMasterItem = Value
        End Set
    End Property
    ''' <summary>
    ''' マスタ検索項目
    ''' </summary>
    Public Property paobjMasterSearch() As clsAdvFrmMasterSearch()
        Get
            ' Each entry carries a layout, which decides the inputs mGetSearchTable draws, and an
            ' option plus values, which decide the SQL that mGetSQLWherePhraseCreate emits.
            ' pstrControlID is assigned while rendering and reused when the postback is read.
            Return _paobjMasterSearch
        End Get
        Set(ByVal Value As clsAdvFrmMasterSearch())
            _paobjMasterSearch = Value
        End Set
    End Property
    ''' <summary>
    ''' 検索条件が変更になっている場合True
    ''' </summary>
    ''' <remarks>ページ遷移の際に検索条件を保存し利用した場合にTrueになり、検索条件の保存は行わなくせる</remarks>
    Public Property pblnSearchChange() As Boolean
        Get
            Return _pblnSearchChange
        End Get
        Set(ByVal Value As Boolean)
            _pblnSearchChange = Value
        End Set
    End Property
    ''' <summary>
    ''' 検索条件がAndOr条件がどちらか
    ''' </summary>
    Public Property penumSearchCondition() As enumMasterSearchCondition
        Get
            ' Decides whether mGetSQLWherePhraseCreate joins its clauses with " And " or " Or ".
            ' mSetSearchCondition resets it to SearchAnd on every postback before reading the
            ' radio group.
            Return _penumSearchCondition
        End Get
        Set(ByVal Value As enumMasterSearchCondition)
            _penumSearchCondition = Value
        End Set
    End Property
    ''' <summary>
    ''' テーブル島数か完全参照か
    ''' </summary>
    Public Property penumTableViewType() As enumTableViewType
        Get
            Return _penumTableViewType
        End Get
        Set(ByVal Value As enumTableViewType)
            _penumTableViewType = Value
        End Set
    End Property
    ''' <summary>
    ''' テーブル名マスタ
    ''' </summary>
    Public Property pstrTableSchemaName() As String
        Get
            ' An empty schema leaves the table name unqualified in every FROM clause built by this
            ' class.
            Return _pstrTableSchemaName
        End Get
        Set(ByVal Value As String)
            _pstrTableSchemaName = Value
        End Set
    End Property
    ''' <summary>
    ''' 接続DBソフトの種類
    ''' </summary>
    Public Property penumDBSoftware() As enumDBType
        Get
            ' Besides choosing the connection-string format, this value decides whether
            ' mSQLChangeColumn quotes mixed-case column names. It also decides whether string-date
            ' searches use SUBSTR or Left.
            Return _penumDBSoftware
        End Get
        Set(ByVal Value As enumDBType)
            _penumDBSoftware = Value
        End Set
    End Property
    ''' <summary>
    ''' サーバー名
    ''' </summary>
    Public Property pstrServerName() As String
        Get
            ' Passed as the data source, location or server of the connection string, depending on
            ' the database type; it starts as "localhost".
            Return _pstrServerName
        End Get
        Set(ByVal Value As String)
            _pstrServerName = Value
        End Set
    End Property
    ''' <summary>
    ''' ログインタイプ
    ''' </summary>
    Public Property penumRefDBAuthType() As enumRefDBAuthType
        Get
            ' Only the SQLServer branch of mGetConnectString reads this. AuthWindows drops the ID
            ' and password there, while the Oracle and DB2 formats always include them.
            Return _penumRefDBAuthType
        End Get
        Set(ByVal Value As enumRefDBAuthType)
            _penumRefDBAuthType = Value
        End Set
    End Property
    ''' <summary>
    ''' ログインID
    ''' </summary>
    Public Property pstrLogonID() As String
        Get
            Return _pstrLogonID
        End Get
        Set(ByVal Value As String)
            _pstrLogonID = Value
        End Set
    End Property
    ''' <summary>
    ''' パスワード
    ''' </summary>
    ''' <remarks>暗号化された値を保持</remarks>
    Public Property pstrPassword() As String
        Get
            ' Holds the stored form of the password, which belongs with pstrSalt. DecodePassword
            ' reads both to recover the plain value, so setting this alone, without the matching
            ' salt, leaves the pair out of step.
            Return _pstrPassword
        End Get
        Set(ByVal Value As String)
            _pstrPassword = Value
        End Set
    End Property
    ''' <summary>
    ''' パスワードのソルト
    ''' </summary>
    Public Property pstrSalt() As String
        Get
            ' Replaced together with pstrPassword whenever DecodePassword is assigned, so both
            ' always come from the same encryption call.
            Return _pstrSalt
        End Get
        Set(ByVal value As String)
            _pstrSalt = value
        End Set
    End Property
    ''' <summary>
    ''' DB名
    ''' </summary>
    Public Property pstrDataBaseName() As String
        Get
            ' Used as Data Source for DB2, and as Initial Catalog for SQLServer when not empty;
            ' the Oracle format does not include it.
            Return _pstrDataBaseName
        End Get
        Set(ByVal Value As String)
            _pstrDataBaseName = Value
        End Set
    End Property
    ''' <summary>パスワード</summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property DecodePassword() As String
        Get
            Try
                ' Decrypts the stored pair on every read. XmlIgnore keeps the plain value out of
                ' XML serialization, so only pstrPassword and pstrSalt travel. Exceptions from the
                ' decryptor reach the caller, including callers that go through
                ' pstrConnectionString.
                Return EV.Config.AesCrypt.Decrypt(_pstrPassword, _pstrSalt)
            Catch ex As Exception
                Throw ex
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                ' The encryptor returns an array: the first element becomes the stored password
                ' and the second becomes the salt. Both fields are overwritten together, so they
                ' always come from one call.
                Dim arrSaltedPassword As String() = EV.Config.AesCrypt.Encrypt(Value)
                _pstrPassword = arrSaltedPassword(0)
                _pstrSalt = arrSaltedPassword(1)
            Catch ex As Exception
                Throw ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' 最初に表示する際のソート項目
    ''' </summary>
    Public Property pstrInitSort() As String
        Get
            ' Sort column for mGetDDLMasterList. The parameterized constructor stores Nothing for
            ' an empty value, and the column is used only if it matches the pattern checked by
            ' mIsSafeSortColumn.
            Return _pstrInitSort
        End Get
        Set(ByVal Value As String)
            _pstrInitSort = Value
        End Set
    End Property
    ''' <summary>
    ''' 最初に表示する際の昇順降順 True=昇順
    ''' </summary>
    Public Property pblnInitSortASC() As Boolean
        Get
            ' Ignored when pstrInitSort is empty; the parameterized constructor forces it to True
            ' in that case.
            Return _pblnInitSortASC
        End Get
        Set(ByVal Value As Boolean)
            _pblnInitSortASC = Value
        End Set
    End Property
    ''' <summary>
    ''' 選択出来る表示件数一覧
    ''' </summary>
    Public Property paintGetNumberList() As Integer()
        Get
            ' Defaults to choices of 10, 30, 50 and 100 rows.
            Return _paintGetNumberList
        End Get
        Set(ByVal Value As Integer())
            _paintGetNumberList = Value
        End Set
    End Property
#Region "MasterConnectString"
    ''' <summary>データベース接続文字列？</summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property pstrConnectionString() As String
        Get
            ' Rebuilt from the current fields on every read, which also runs DecodePassword each
            ' time. XmlIgnore keeps the string, with its plain password, out of XML serialization.
            Return mGetConnectString(Me.penumDBSoftware, Me.pstrServerName, Me.pstrLogonID, Me.DecodePassword, Me.pstrDataBaseName, Me.penumRefDBAuthType)
        End Get
    End Property
    ''' <summary>接続文字列</summary>
    Public Shared Function mGetConnectString(ByVal venumDBSoftware As enumDBType, _
                                             ByVal vstrServerName As String, _
                                             ByVal vstrLogonID As String, _
                                             ByVal vstrPassword As String, _
                                             ByVal vstrDataBaseName As String, _
                                             ByVal venumRefDBAuthType As enumRefDBAuthType) As String
        ' Builds an OLE DB provider string for the chosen database type; an enum value outside the
        ' three cases returns an empty string. The logon ID and password are trimmed in each
        ' branch, so leading or trailing spaces in them are never sent.
        Dim stRet As String = ""
        Select Case venumDBSoftware
            Case enumDBType.Oracle
                ' Oracle example: server "srv", ID "u" and password "p" give
                ' "Provider=OraOLEDB.ORACLE;DATA Source=srv;User ID=u;Password=p;". The server
                ' name is the only value in this branch that is not trimmed.
                stRet = "Provider=OraOLEDB.ORACLE;DATA Source=" & vstrServerName _
                        & ";User ID=" & vstrLogonID.Trim _
                        & ";Password=" & vstrPassword.Trim & ";"

            Case enumDBType.DB2
                ' For DB2, the database name becomes Data Source and the server name becomes
                ' Location. The string ends after the PWD value, with no trailing semicolon.
                stRet = "Provider=IBMDADB2;Data Source=" & vstrDataBaseName.Trim _
                        & ";Location=" & vstrServerName.Trim _
                        & ";UID=" & vstrLogonID.Trim _
                        & ";PWD=" & vstrPassword.Trim _
                        & ""
            Case enumDBType.SQLServer
                ' Windows authentication writes Integrated Security=SSPI and leaves out the ID and
                ' password; every other auth value writes uid and pwd.
                If venumRefDBAuthType = enumRefDBAuthType.AuthWindows Then
                    stRet = "Provider=SQLOLEDB;server=" & vstrServerName.Trim & ";Integrated Security=SSPI;"
                Else
                    stRet = "Provider=SQLOLEDB;server=" & vstrServerName.Trim _
                            & ";uid=" & vstrLogonID.Trim _
                            & ";pwd=" & vstrPassword.Trim & ";"
                End If

                ' The catalog is appended, untrimmed, only when a database name is given. Example:
                ' server "db1", AuthSQL, ID "u", password "p" and database "Sales" give
                ' "Provider=SQLOLEDB;server=db1;uid=u;pwd=p;Initial Catalog=Sales;".
                If Not String.IsNullOrEmpty(vstrDataBaseName) Then
                    stRet &= "Initial Catalog=" & vstrDataBaseName & ";"
                End If
        End Select
        Return stRet
    End Function
    ''' <summary>データベース接続文字列</summary>
    Public Shared Function mGetConnectStringAuth(ByVal venumDBSoftware As enumDBType, _
                                                 ByVal vstrServerName As String, _
                                                 ByVal vstrLogonID As String, _
                                                 ByVal vstrPassword As String, _
                                                 ByVal vstrDataBaseName As String, _
                                                 ByVal venumRefDBAuthType As enumRefDBAuthType) As String
        ' Produces the same string as mGetConnectString for every input, branch by branch. A
        ' format change has to be made in both methods to keep their results equal.
        Dim stRet As String = ""
        Select Case venumDBSoftware
            Case enumDBType.Oracle
                stRet = "Provider=OraOLEDB.ORACLE;DATA Source=" & vstrServerName _
                        & ";User ID=" & vstrLogonID.Trim _
                        & ";Password=" & vstrPassword.Trim & ";"

            Case enumDBType.DB2
                stRet = "Provider=IBMDADB2;Data Source=" & vstrDataBaseName.Trim _
                        & ";Location=" & vstrServerName.Trim _
                        & ";UID=" & vstrLogonID.Trim _
                        & ";PWD=" & vstrPassword.Trim _
                        & ""
            Case enumDBType.SQLServer
                If venumRefDBAuthType = enumRefDBAuthType.AuthWindows Then
                    stRet = "Provider=SQLOLEDB;server=" & vstrServerName.Trim & ";Integrated Security=SSPI;"
                Else
                    stRet = "Provider=SQLOLEDB;server=" & vstrServerName.Trim _
                            & ";uid=" & vstrLogonID.Trim _
                            & ";pwd=" & vstrPassword.Trim & ";"
                End If

                If Not String.IsNullOrEmpty(vstrDataBaseName) Then
                    stRet &= "Initial Catalog=" & vstrDataBaseName & ";"
                End If
        End Select
        Return stRet
    End Function
#End Region
#Region "ユーザー参照メソッド"
    ''' <summary>コンストラクタ</summary>
    Public Sub New()

    End Sub
    ''' <summary>コンストラクタ</summary>
    Public Sub New(ByVal vaobjMasterItem() As clsAdvFrmMasterItem, _
                   ByVal vaobjMasterSearch() As clsAdvFrmMasterSearch, _
                   ByVal vblnSearchChange As Boolean, _
                   ByVal venumSearchCondition As enumMasterSearchCondition, _
                   ByVal venumTableType As enumTableViewType, _
                   ByVal vstrTableName As String, _
                   ByVal venumDBSoftware As enumDBType, _
                   ByVal vstrServerName As String, _
                   ByVal vstrLogonID As String, _
                   ByVal vstrPassword As String, _
                   ByVal vstrDataBaseName As String, _
                   ByVal vstrInitSort As String, _
                   ByVal vblnInitSortASC As Boolean, _
                   ByVal vstrTableSchemaName As String, _
                   ByVal venumRefDBType As enumRefDBAuthType)
        ' Fills every setting at once. The item and search arrays are kept as references, so data
        ' that mGetMasterTable later writes into the items also shows in the caller's array.
        _paobjMasterItem = vaobjMasterItem
        _paobjMasterSearch = vaobjMasterSearch
        _pblnSearchChange = vblnSearchChange
        _penumSearchCondition = venumSearchCondition
        _pstrTableName = vstrTableName
        _penumTableViewType = venumTableType
        _penumDBSoftware = venumDBSoftware
        _pstrServerName = vstrServerName
        _pstrLogonID = vstrLogonID
        ' Goes through the DecodePassword setter, so vstrPassword is treated as the plain value
        ' and is encrypted into a new password and salt pair.
        Me.DecodePassword = vstrPassword
        _pstrDataBaseName = vstrDataBaseName
        _penumRefDBAuthType = venumRefDBType
        '初期ソート：クライアントからは文字列はnullが設定されており、
        'クエリーストリングが指定されていればnull以外に変化する
        If Not String.IsNullOrEmpty(vstrInitSort) Then
            _pstrInitSort = vstrInitSort
            _pblnInitSortASC = vblnInitSortASC
        Else
            _pstrInitSort = Nothing
            _pblnInitSortASC = True
        End If
        _pstrTableSchemaName = vstrTableSchemaName
    End Sub
    ''' <summary>マスタから総件数を取得(微調整)</summary>
    ''' <param name="vstrWhere">??条件</param>
    Public Function mGetTotalCount(ByVal vstrWhere As String, _
                                   ByVal vaobjParameter() As clsAdvMasterDataAccessParameter) As Integer
        ' Returns the number of rows matching vstrWhere. The "?" markers in vstrWhere must match
        ' vaobjParameter in count and order; mGetMasterTable meets this by passing the clause and
        ' parameters produced by mGetSQLWherePhraseCreate. An empty clause counts the whole table.
        Dim intRet As Integer = 0
        Dim robjReader As IDataReader
        Dim objDataAccess As New clsAdvMasterDataAccess
        Dim stSQL As New StringBuilder
        Try
            '件数の取得
            stSQL.Append("Select ")
            stSQL.Append(" Count(*) ")
            stSQL.Append(" From ")
            ' IIf evaluates both branches, so String.Format also runs when the schema is empty;
            ' only the chosen branch is appended.
            stSQL.Append(IIf(String.IsNullOrEmpty(Me.pstrTableSchemaName), _
                                Me.pstrTableName, _
                                String.Format("{0}.{1}", _
                                    Me.pstrTableSchemaName, Me.pstrTableName)))
            ' The parameters are assigned to this access object before the reader is opened on the
            ' SQL that contains their markers.
            objDataAccess.pobjParameter = vaobjParameter
            If Not String.IsNullOrEmpty(vstrWhere) Then
                stSQL.Append(" Where " & vstrWhere)
            End If
            objDataAccess.AdvMasterDataReaderOpen( _
                                    Me.pstrConnectionString, _
                                    stSQL.ToString, _
                                    -1)
            robjReader = objDataAccess.pobjReader
            Dim ilngCount As Integer = 0
            If robjReader.Read Then
                ' Zero stays the result if the reader returns no row.
                intRet = CType(robjReader(0), Integer)
            End If
            objDataAccess.AdvMasterDataReaderClose()
        Catch ex As Exception
            '最後にデータリーダーを開いていた場合閉じる
            If Not objDataAccess Is Nothing Then
                ' The reader is also closed on failure before the exception is rethrown, so a
                ' failed count does not leave it open on this access object.
                objDataAccess.AdvMasterDataReaderClose()
            End If
            Throw ex
        End Try
        Return intRet
    End Function
    ''' <summary>キー項目を投げ、表示値を返す</summary>
    ''' <param name="vstrKey">DBから取得する値<see cref="clsAdvFrmMasterItem"/>とのひも付けはクラス内で行っている</param>
    ''' <returns>指定されたキーに関連した表示値</returns>
    ''' <remarks>キーによる結合</remarks>
    Public Function mGetMasterDisplayValue(ByVal vstrKey As String) As String
        ' Looks up the display text for one key value with a single-row query on the first Key
        ' item and the first Display item. If either type is missing from paobjMasterItem,
        ' indexing the empty result throws before any SQL runs.
        Dim rstrRet As String = ""
        Dim objDataAccess As New clsAdvMasterDataAccess
        Try
            Dim stSQL As New StringBuilder
            'キーに対する表示値を取得
            Dim objKey As clsAdvFrmMasterItem = (From pobj In Me.paobjMasterItem Where pobj.penumType = enumMasterItemType.Key).ToArray()(0)
            Dim objDisplay As clsAdvFrmMasterItem = (From pobj In Me.paobjMasterItem Where pobj.penumType = enumMasterItemType.Display).ToArray()(0)

            stSQL.Append("Select ")
            stSQL.Append(mSQLChangeColumn(objKey.pstrColumnName, Me.penumDBSoftware))
            stSQL.Append(", " & mSQLChangeColumn(objDisplay.pstrColumnName, Me.penumDBSoftware))
            stSQL.Append(" From ")
            stSQL.Append(IIf(String.IsNullOrEmpty(Me.pstrTableSchemaName), _
                                Me.pstrTableName, _
                                String.Format("{0}.{1}", _
                                    Me.pstrTableSchemaName, Me.pstrTableName)))
            ' The key is bound, under the name "KeyCondition", to the single "?" marker of this
            ' query.
            stSQL.Append(" Where " & mSQLChangeColumn(objKey.pstrColumnName, Me.penumDBSoftware) & " = ?")
            objDataAccess.ParameterAdd("KeyCondition", vstrKey)
            objDataAccess.AdvMasterDataReaderOpen( _
                                    Me.pstrConnectionString, _
                                    stSQL.ToString, _
                                    -1)
            ' The reader is used as an OleDbDataReader, and the display value is read by the
            ' item's column name.
            Dim robjReader As OleDb.OleDbDataReader = CType(objDataAccess.pobjReader, OleDb.OleDbDataReader)


            If robjReader.Read Then
                ' A DBNull display value cannot be converted to String here; the conversion throws
                ' and the catch below rethrows it.
                rstrRet = CType(robjReader(objDisplay.pstrColumnName), String)
            Else
                ' A missing key is reported as an exception naming the key, not as an empty
                ' result.
                Throw New Exception(String.Format("レコード（{0}）が見つかりません", vstrKey))
            End If
            objDataAccess.AdvMasterDataReaderClose()
        Catch ex As Exception
            '最後にデータリーダーを開いていた場合閉じる
            objDataAccess.AdvMasterDataReaderClose()
            Throw ex
        End Try

        Return rstrRet
    End Function
    ''' <summary>マスターデータをHimlTalbeで取得</summary>
    ''' <param name="vintGetNumber">取得するレコード数</param>
    ''' <param name="vstrOrderByColumn">ソートを行うカラム名</param>
    ''' <param name="vblnOrderByAsc">True=昇順,False=降順</param>
    ''' <returns>マスター表示用HTMLTable</returns>
    ''' <remarks>
    ''' <example> 使用例<code>
    ''' Dim htmlTable As HtmlTable = Me.pobjMaster.mGetListDataTable(30, "MSTC1", True)
    ''' plcListData.Controls.Add(htmlTable)
    ''' </code></example>
    ''' </remarks>
    Public Function mGetMasterTable(ByVal vintGetNumber As Nullable(Of Integer), _
                                    ByRef rintPage As Integer, _
                                    ByVal vstrOrderByColumn As String, _
                                    ByVal vblnOrderByAsc As Boolean, _
                                    ByRef rintDateGetCount As Integer) As HtmlTable
        ' Builds the list table for one page. rintPage is clamped to the last page and
        ' rintDateGetCount receives the total number of matching rows; both are ByRef, so the
        ' caller can show paging from them after the call.
        Dim robjHtmlTable As New HtmlTable
        Dim robjReader As IDataReader
        Dim objDataAccess As New clsAdvMasterDataAccess
        Dim stSQL As New StringBuilder
        ' Reset first so that a failure before counting leaves zero in the caller's variable.
        rintDateGetCount = 0
        Try
            '表示されるテーブルの大きさを100％に設定
            robjHtmlTable.Height = "100%"
            robjHtmlTable.Width = "100%"
            'テーブルにIDを設定する
            robjHtmlTable.ID = "tblMasterList"
            ' A null page size falls back to pintMaxGetNumber.
            If Not vintGetNumber.HasValue Then
                vintGetNumber = Me.pintMaxGetNumber
            End If
            'データの取得
            stSQL.Append("Select ")
            stSQL.Append(String.Join(", ", mGetSelectColumnName(Me.paobjMasterItem)))
            stSQL.Append(" From ")
            stSQL.Append(IIf(String.IsNullOrEmpty(Me.pstrTableSchemaName), _
                                Me.pstrTableName, _
                                String.Format("{0}.{1}", _
                                    Me.pstrTableSchemaName, Me.pstrTableName)))
            Dim stWhere As String = ""
            'Where文追加：この段階でのWhere句にはエラーは発行されない想定
            stWhere = mGetSQLWherePhraseCreate(objDataAccess, _
                                               Me.paobjMasterSearch, _
                                               Me.penumSearchCondition)
            If Not String.IsNullOrEmpty(stWhere) Then
                stSQL.Append(" Where " & stWhere)
            End If
            '取得件数：不備なし想定
            Dim objDataAccessParameter() As clsAdvMasterDataAccessParameter = objDataAccess.pobjParameter
            rintDateGetCount = mGetTotalCount(stWhere, objDataAccessParameter)

            'ページ数の設定
            Dim ldblEndPage As Double = Math.Ceiling( _
                                    CType(rintDateGetCount, Double) / Integer.Parse(CStr(vintGetNumber)))
            If ldblEndPage = 0 Then ldblEndPage = 1
            '微調整
            If rintPage > ldblEndPage Then rintPage = CType(ldblEndPage, Integer)
            ' Order By is added only for a column name made of word characters and dots. Any other
            ' value, or an empty one, leaves the query unsorted; the header still shows the sort
            ' icon when the name matches a column exactly.
            If Not String.IsNullOrEmpty(vstrOrderByColumn) AndAlso mIsSafeSortColumn(vstrOrderByColumn) Then
                stSQL.Append(" Order By " & mSQLChangeColumn(vstrOrderByColumn, Me.penumDBSoftware) & " " & IIf(vblnOrderByAsc, "ASC", "DESC"))
            End If
            objDataAccess.AdvMasterDataReaderOpen( _
                                    Me.pstrConnectionString, _
                                    stSQL.ToString, _
                                    -1)
            robjReader = objDataAccess.pobjReader

            Dim intCount As Integer = 0
            For Each robjItem As clsAdvFrmMasterItem In Me.paobjMasterItem
                ' Arrays are sized to the page size plus one, because VB array bounds are upper
                ' indexes, and are trimmed after reading. Tooltip arrays are allocated for every
                ' item, even one without a tooltip column.
                robjItem.pastrData = New String(CType(vintGetNumber, Integer)) {}
                robjItem.pastrToolTipData = New String(CType(vintGetNumber, Integer)) {}
            Next

            '開始行
            '表示終了行
            Dim intRow As Integer = 1
            ' Row window, counted from 1. Example: 30 per page on page 2 gives intEndRow 60 and
            ' intStartRow 60 - 30 + 1 = 31, so reader rows 1 to 30 are read and skipped and rows
            ' 31 to 60 are kept.
            Dim intEndRow As Integer = vintGetNumber.Value * rintPage
            Dim intStartRow As Integer = intEndRow - vintGetNumber.Value + intRow
            Dim intRowNum As Integer = 0
            Dim intTotoal As Integer = 0
            '総データ数はループを抜けた時点の
            '総データ数が知りたいのであって
            '途中の総データ数を知りたいのではない
            Dim intDataColumn As Integer = 0
            ' Paging happens here by reading from the first row and skipping, not in SQL, so the
            ' work for a late page grows with the number of rows before it.
            Do While robjReader.Read
                intRowNum = intRowNum + 1
                If intRowNum >= intStartRow Then
                    For intColum As Integer = 0 To Me.paobjMasterItem.Length - 1
                        ' ToString turns DBNull into an empty string. Tooltip values are read only
                        ' for items that have a tooltip column, leaving the other items' entries
                        ' Nothing.
                        Me.paobjMasterItem(intColum).pastrData(intDataColumn) = robjReader(Me.paobjMasterItem(intColum).pstrColumnName).ToString
                        If Not String.IsNullOrEmpty(Me.paobjMasterItem(intColum).pstrToolTipColumnName) Then
                            Me.paobjMasterItem(intColum).pastrToolTipData(intDataColumn) = robjReader(Me.paobjMasterItem(intColum).pstrToolTipColumnName).ToString
                        End If
                    Next
                    intDataColumn += 1
                    ' The loop stops right after the last row of the page, or earlier when the
                    ' reader runs out of rows.
                    If intRowNum >= intEndRow Then
                        Exit Do
                    End If
                End If
            Loop
            '本来の大きさに戻す
            objDataAccess.AdvMasterDataReaderClose()
            For Each robjMasterItem As clsAdvFrmMasterItem In Me.paobjMasterItem
                With robjMasterItem
                    ' After the resize, each array holds exactly the rows captured, or none on an
                    ' empty page; mCreateHtmlTable depends on this when it indexes them.
                    Array.Resize(.pastrData, intDataColumn)
                    Array.Resize(.pastrToolTipData, intDataColumn)
                End With
            Next
            'ヘッダースタイル設定
            robjHtmlTable = Me.mCreateHtmlTable(Me.paobjMasterItem, vintGetNumber, intDataColumn - 1, _
                                                vstrOrderByColumn, vblnOrderByAsc)
        Catch ex As Exception
            ' Closes the reader and rethrows on any failure, including count errors and formatting
            ' errors raised while building the table.
            If objDataAccess IsNot Nothing Then
                objDataAccess.AdvMasterDataReaderClose()
            End If
            Throw ex
        End Try

        Return robjHtmlTable

    End Function
    ''' <summary>通常、データを取得出来なかった場合</summary>
    ''' <param name="vaobjMasterItem">マスタ項目定義</param>
    ''' <param name="vintGetNumber">表示するレコードの数</param>
    ''' <returns>HtmlTable</returns>
    Public Shared Function mCreateErrorNullHtmlTable(ByVal vaobjMasterItem() As clsAdvFrmMasterItem, _
                                                     ByVal vintGetNumber As Nullable(Of Integer)) As HtmlTable
        ' Draws the same header and blank-row layout as mCreateHtmlTable but with no data, for use
        ' when data could not be read; as a Shared method it needs no configured master. It
        ' defaults to 30 rows and, when no items are given, to a two-column key and display header
        ' at 25% and 75% width.
        Dim robjHtmlTable As New HtmlTable
        '表示されるテーブルの大きさを100％に設定
        robjHtmlTable.Height = "100%"
        robjHtmlTable.Width = "100%"
        'テーブルにIDを設定する
        robjHtmlTable.ID = "tblMasterList"
        If Not vintGetNumber.HasValue Then
            vintGetNumber = 30
        End If
        If vaobjMasterItem Is Nothing Then
            ' ReDim with upper bound 1 creates two elements.
            ReDim vaobjMasterItem(1)
            vaobjMasterItem(0) = New clsAdvFrmMasterItem(enumMasterItemType.Key, "キー", "25%", True, True, "", "", enumMasterItemDisplayType.None, 1)
            vaobjMasterItem(1) = New clsAdvFrmMasterItem(enumMasterItemType.Display, "表示値", "75%", True, True, "", "", enumMasterItemDisplayType.None, 1)
        End If
        Dim intRowNum As Integer = 0
        ' The first header cell stays empty above the radio column. Each visible item adds a
        ' header cell that calls the page's mSortClick with its column name when clicked.
        robjHtmlTable.Attributes.Add("class", ADV_STYLECLASS_TABLE_LIST)
        Dim robjTableRow As New HtmlTableRow
        Dim robjTableCell As New HtmlTableCell("th")
        robjTableCell.Attributes.Add("class", ADV_STYLECLASS_TH_NONE)
        robjTableRow.Controls.Add(robjTableCell)
        For Each robjItem As clsAdvFrmMasterItem In vaobjMasterItem
            If robjItem.pblnVisible Then
                robjTableCell = New HtmlTableCell("th")
                Dim robjLable As New HtmlGenericControl("span")
                robjTableCell.Attributes.Add("class", ADV_STYLECLASS_TH_NORMAL)
                robjLable.InnerText = robjItem.pstrItemName
                robjTableCell.Attributes.Add("onclick", "javascript:try{mSortClick('" & robjItem.pstrColumnName & "');}catch(e){}")
                If Not String.IsNullOrEmpty(robjItem.pstrSize) Then robjTableCell.Style.Add("width", robjItem.pstrSize)
                robjTableCell.NoWrap = True
                robjTableCell.Controls.Add(robjLable)
                robjTableRow.Controls.Add(robjTableCell)
            End If
        Next
        robjHtmlTable.Controls.Add(robjTableRow)
        ' Rows alternate stripe_even and stripe_odd, starting with stripe_even, because intRowNum
        ' starts at 0 and is incremented after each test.
        For intCnt As Integer = 1 To CType(vintGetNumber, Integer)
            robjTableRow = New HtmlTableRow
            If intRowNum Mod 2 = 1 Then
                '偶数行
                intRowNum += 1
                robjTableRow.Attributes.Add("class", ADV_STYLECLASS_ROW_STRIPEODD)
            Else
                '奇数行
                intRowNum += 1
                robjTableRow.Attributes.Add("class", ADV_STYLECLASS_ROW_STRIPEEVEN)
            End If
            'ラジオボタンの作成
            Dim robjRadioButton As New HtmlInputRadioButton
            'ID設定
            robjTableCell = New HtmlTableCell("td")
            ' Filler radios are disabled and carry no key or value attributes, so nothing can be
            ' picked from this table.
            robjRadioButton.Disabled = True
            ' The ID joins the row number with two random numbers scaled up to 1000, so IDs vary
            ' from row to row.
            robjRadioButton.ID = intCnt.ToString & (Rnd() * 1000).ToString & (Rnd() * 1000).ToString
            robjTableCell.Controls.Add(robjRadioButton)
            robjTableRow.Controls.Add(robjTableCell)
            '各項目
            For Each robjItem As clsAdvFrmMasterItem In vaobjMasterItem
                If robjItem.pblnVisible Then
                    robjTableCell = New HtmlTableCell("td")
                    robjTableCell.InnerHtml = "&nbsp;"
                    robjTableRow.Controls.Add(robjTableCell)
                End If
            Next
            robjHtmlTable.Controls.Add(robjTableRow)
        Next
        Return robjHtmlTable
    End Function
    ''' <summary>dbにある指定されたテーブルがあるかどうかのみを確認</summary>
    Public Sub mCheckColumnMasterTable()
        ' Runs the same column list and FROM clause as mGetMasterTable, without a WHERE, and
        ' closes the reader without reading a row. A missing table or column therefore surfaces as
        ' an exception from the open, which is rethrown to the caller.
        Dim objDataAccess As New clsAdvMasterDataAccess
        Dim stSQL As New StringBuilder
        Try
            stSQL.Append("Select ")
            stSQL.Append(String.Join(", ", mGetSelectColumnName(Me.paobjMasterItem)))
            stSQL.Append(" From ")
            stSQL.Append(IIf(String.IsNullOrEmpty(Me.pstrTableSchemaName), _
                                Me.pstrTableName, _
                                String.Format("{0}.{1}", _
                                    Me.pstrTableSchemaName, Me.pstrTableName)))
            objDataAccess.AdvMasterDataReaderOpen( _
                                    Me.pstrConnectionString, _
                                    stSQL.ToString, _
                                    -1)
            objDataAccess.AdvMasterDataReaderClose()
        Catch ex As Exception
            '最後にデータリーダーを開いていた場合閉じる
            If Not objDataAccess Is Nothing Then
                objDataAccess.AdvMasterDataReaderClose()
            End If
            Throw ex
        End Try
    End Sub
    ''' <summary>odd=奇数行？</summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Private ReadOnly Property mGetListRowClass() As Object
        Get
            ' Each read advances the counter, so successive reads alternate stripe_even,
            ' stripe_odd, stripe_even and so on, starting from an even counter. mCreateHtmlTable
            ' resets the counter to 0 before its rows; evaluating this property in a watch window
            ' also advances it.
            If mintListRowClass Mod 2 = 1 Then
                '偶数行
                mintListRowClass += 1
                Return ADV_STYLECLASS_ROW_STRIPEODD 'odd
            Else
                '奇数行
                mintListRowClass += 1
                Return ADV_STYLECLASS_ROW_STRIPEEVEN 'even
            End If
        End Get
    End Property
    ''' <summary>htmlテーブル作成(微調整)</summary>
    Private Function mCreateHtmlTable(ByVal vaobjMasterItem() As clsAdvFrmMasterItem, _
                                      ByVal vintMaxCount As Integer, _
                                      ByVal vintLoadCount As Integer, _
                                      ByVal vstrSortItem As String, _
                                      ByVal vblnSortItemAsc As Boolean) As HtmlTable
        Dim robjHtmlTable As New HtmlTable

        Dim intLoopCount As Integer = 0
        Try
            ' Reset so every table starts its stripes with stripe_even, whatever earlier calls on
            ' this instance did.
            mintListRowClass = 0
            robjHtmlTable.Attributes.Add("class", ADV_STYLECLASS_TABLE_LIST)
            Dim robjTableRow As New HtmlTableRow
            Dim robjTableCell As New HtmlTableCell("th")
            robjTableCell.Attributes.Add("class", ADV_STYLECLASS_TH_NONE)
            robjTableRow.Controls.Add(robjTableCell)
            '画像の作成
            Dim robjImage As New HtmlImage
            ' One image control is built and added only to the header whose column name exactly
            ' equals vstrSortItem. The up icon marks ascending order and the down icon descending.
            If vblnSortItemAsc Then
                robjImage.Src = "../images/iconHeaderUpMono12.gif"
                robjImage.Width = 12
                robjImage.Height = 12
            Else
                robjImage.Src = "../images/iconHeaderDownMono12.gif"
                robjImage.Width = 12
                robjImage.Height = 12
            End If
            For Each robjItem As clsAdvFrmMasterItem In vaobjMasterItem
                If robjItem.pblnVisible Then
                    robjTableCell = New HtmlTableCell("th")
                    Dim robjLable As New HtmlGenericControl("span")
                    robjTableCell.Attributes.Add("class", ADV_STYLECLASS_TH_NORMAL)
                    robjLable.InnerText = robjItem.pstrItemName
                    robjTableCell.Attributes.Add("onclick", "javascript:try{mSortClick('" & robjItem.pstrColumnName & "');}catch(e){}")
                    If Not String.IsNullOrEmpty(robjItem.pstrSize) Then robjTableCell.Style.Add("width", robjItem.pstrSize)
                    robjTableCell.NoWrap = True
                    robjTableCell.Controls.Add(robjLable)
                    If vstrSortItem = robjItem.pstrColumnName Then
                        '完全一致
                        robjTableCell.Controls.Add(robjImage)
                    End If
                    robjTableRow.Controls.Add(robjTableCell)
                End If
            Next
            robjHtmlTable.Controls.Add(robjTableRow)
            ' One row per captured record, for indexes 0 to vintLoadCount.
            For intLoopCount = 0 To vintLoadCount
                robjTableCell = New HtmlTableCell("td")
                Dim robjRadioButton As New HtmlInputRadioButton
                robjTableRow = New HtmlTableRow
                robjTableRow.Attributes.Add("class", CType(mGetListRowClass, String))
                robjTableCell.Controls.Add(robjRadioButton)
                robjTableRow.Controls.Add(robjTableCell)
                'Name追加：radio用
                robjRadioButton.Name = "masterRadio"
                robjRadioButton.ID = "masterRadio" & intLoopCount.ToString & (Rnd() * 1000).ToString & (Rnd() * 1000).ToString
                robjRadioButton.Attributes.Add("onclick", "javascript:try{mRadioClick();}catch(e){}")
                Dim strData As String
                ' Loops over all items, hidden ones included, so a hidden key or display column
                ' still reaches the radio attributes.
                For intColumn As Integer = 0 To vaobjMasterItem.Length - 1
                    strData = ""
                    strData = vaobjMasterItem(intColumn).pastrData(intLoopCount)
                    'データ加工：現在は種別による取得時の表示値を加工
                    Select Case vaobjMasterItem(intColumn).penumMasterItemDisplayType
                        Case enumMasterItemDisplayType.None
                        Case enumMasterItemDisplayType.CommaDeliminated
                            ' Numeric text is formatted with thousands separators and up to two
                            ' decimals; for example, "1234567.891" becomes "1,234,567.89" with
                            ' comma grouping. Non-numeric text is left unchanged.
                            If IsNumeric(strData) Then strData = Format(CDbl(strData), "##,##0.##")
                        Case enumMasterItemDisplayType.yyyyMMddHHmmss
                            ' Date display types go through mAdvDateParse, so an empty or
                            ' unparseable value in such a column throws and fails the whole table.
                            strData = Format(mAdvDateParse(strData), "yyyy/MM/dd HH:mm:ss")
                        Case enumMasterItemDisplayType.yyyyMMdd
                            strData = Format(mAdvDateParse(strData), "yyyy/MM/dd")
                        Case enumMasterItemDisplayType.yyyyMM
                            strData = Format(mAdvDateParse(strData), "yyyy/MM")
                        Case enumMasterItemDisplayType.MMdd
                            strData = Format(mAdvDateParse(strData), "MM/dd")
                    End Select
                    ' The formatted key and display values become the ADV_UNIQUE_ID and ADV_VALUE
                    ' attributes of the row's radio; Other items add nothing.
                    Select Case vaobjMasterItem(intColumn).penumType
                        Case enumMasterItemType.Key
                            robjRadioButton.Attributes.Add(ADV_UNIQUE_ID, strData)
                        Case enumMasterItemType.Display
                            robjRadioButton.Attributes.Add(ADV_VALUE, strData)
                        Case enumMasterItemType.Other
                    End Select
                    ' Only visible items get a cell, and a non-empty tooltip value becomes the
                    ' label's title. pblnNowrap controls wrapping in data cells, while header
                    ' cells never wrap.
                    If vaobjMasterItem(intColumn).pblnVisible Then
                        robjTableCell = New HtmlTableCell("td")
                        Dim objlabel As New HtmlGenericControl("label")
                        objlabel.InnerText = strData
                        If Not String.IsNullOrEmpty(vaobjMasterItem(intColumn).pastrToolTipData(intLoopCount)) Then
                            objlabel.Attributes.Add("title", vaobjMasterItem(intColumn).pastrToolTipData(intLoopCount))
                        End If
                        If Not String.IsNullOrEmpty(vaobjMasterItem(intColumn).pstrSize) Then robjTableCell.Style.Add("width", vaobjMasterItem(intColumn).pstrSize)
                        robjTableCell.NoWrap = vaobjMasterItem(intColumn).pblnNowrap
                        robjTableCell.Controls.Add(objlabel)
                        robjTableRow.Controls.Add(robjTableCell)
                    End If
                Next
                robjHtmlTable.Controls.Add(robjTableRow)
            Next

            ' Pads the table with disabled blank rows up to the page size. Example: a page size of
            ' 30 with 10 rows gives vintLoadCount 9 and fillers 9 to 28, which is 20 rows, for 30
            ' in all. An empty page gives fillers -1 to 28, which is 30 rows, and a full page
            ' gives 29 to 28, which is none.
            For intLoopCount = vintLoadCount To vintMaxCount - 2
                robjTableRow = New HtmlTableRow
                robjTableRow.Attributes.Add("class", CType(mGetListRowClass, String))
                Dim robjRadioButton As New HtmlInputRadioButton
                robjTableCell = New HtmlTableCell("td")
                robjRadioButton.Disabled = True
                robjRadioButton.ID = intLoopCount.ToString & (Rnd() * 1000).ToString & (Rnd() * 1000).ToString
                robjTableCell.Controls.Add(robjRadioButton)
                robjTableRow.Controls.Add(robjTableCell)
                For Each robjItem As clsAdvFrmMasterItem In vaobjMasterItem
                    If robjItem.pblnVisible Then
                        robjTableCell = New HtmlTableCell("td")
                        robjTableCell.InnerHtml = "&nbsp;"
                        robjTableRow.Controls.Add(robjTableCell)
                    End If
                Next
                robjHtmlTable.Controls.Add(robjTableRow)
            Next
            '行の作成が終了

        Catch ex As Exception
            Throw ex
        End Try
        Return robjHtmlTable
    End Function
    ''' <summary>データを日付に加工</summary>
    Public Shared Function mAdvDateParse(ByVal vstrTarget As String) As Date
        ' Tries Date.TryParse first, then accepts 8-digit yyyyMMdd and 14-digit yyyyMMddHHmmss
        ' text; any other length that TryParse rejects throws. A Nothing input fails TryParse and
        ' then throws on Length.
        Dim robjRet As Date
        Try
            If Not Date.TryParse(vstrTarget, robjRet) Then
                Select Case vstrTarget.Length
                    Case 8 'YYYYMMDD
                        ' The custom numeric format places the digits around the slashes,
                        ' producing yyyy/MM/dd text for Date.Parse. The 14-digit case uses Long
                        ' because fourteen digits exceed the Integer range.
                        robjRet = Date.Parse(Format(Integer.Parse(vstrTarget), "0000/00/00"))
                    Case 14 'YYYYMMDDHHMMSS
                        robjRet = Date.Parse(Format(Long.Parse(vstrTarget), "0000/00/00 00:00:00"))
                    Case Else
                        Throw New Exception(String.Format("{0}を日付型に変換できません", vstrTarget))

                End Select
            End If
        Catch ex As Exception

            Throw ex
        End Try
        Return robjRet

    End Function
    ''' <summary>データを日付に加工 (TryParse)</summary>
    Public Shared Function mAdvDateTryParse(ByVal vstrTarget As String, Optional ByRef rdatRet As Date = Nothing) As Boolean

        ' Parses the same way as mAdvDateParse, but every failure, including a bad length or an
        ' exception from Parse, returns False instead of throwing. On success, rdatRet holds the
        ' date.
        Try
            If Not Date.TryParse(vstrTarget, rdatRet) Then
                Select Case vstrTarget.Length
                    Case 8 'YYYYMMDD
                        rdatRet = Date.Parse(Format(Integer.Parse(vstrTarget), "0000/00/00"))
                    Case 14 'YYYYMMDDHHMMSS
                        rdatRet = Date.Parse(Format(Long.Parse(vstrTarget), "0000/00/00 00:00:00"))
                    Case Else

                        Return False
                End Select
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>Selectで取得するカラム名一覧作成</summary>
    Private Function mGetSelectColumnName(ByVal vaobjMasterItem() As clsAdvFrmMasterItem) As String()
        ' Returns the SELECT column list: each item's column, followed by its tooltip column when
        ' one is set, both passed through mSQLChangeColumn, with duplicates removed. A null item
        ' array, or an item without a column name, throws.
        Dim rstrRet() As String
        Dim stColumn As New StringBuilder
        Dim intCount As Integer = 0
        Try

            If vaobjMasterItem Is Nothing Then
                Throw New Exception("取得するカラム情報が見つかりません")
            End If

            ' Two slots per item: three items give an upper bound of (3 - 1) * 2 + 1 = 5, which is
            ' six slots, enough when every item has a tooltip column.
            ReDim rstrRet((vaobjMasterItem.Count - 1) * 2 + 1)

            For Each objMasterItem As clsAdvFrmMasterItem In vaobjMasterItem
                If String.IsNullOrEmpty(objMasterItem.pstrColumnName) Then
                    Throw New Exception("カラム名が指定されていない項目があります")
                End If
                rstrRet(intCount) = mSQLChangeColumn(objMasterItem.pstrColumnName, Me.penumDBSoftware)
                intCount += 1
                If Not String.IsNullOrEmpty(objMasterItem.pstrToolTipColumnName) Then
                    rstrRet(intCount) = mSQLChangeColumn(objMasterItem.pstrToolTipColumnName, Me.penumDBSoftware)
                    intCount += 1
                End If
            Next
            ' Trimmed to the slots actually filled, so items without tooltips leave no Nothing
            ' entries behind.
            Array.Resize(rstrRet, intCount)
            '微調整
            Dim lobjUnique As IEnumerable(Of String) = rstrRet.Distinct
            rstrRet = lobjUnique.ToArray
        Catch ex As Exception
            Throw ex
        End Try
        Return rstrRet
    End Function
    ''' <summary>ソート項目として使用できるカラム名かどうか</summary>
    Private Shared Function mIsSafeSortColumn(ByVal vstrColumn As String) As Boolean
        ' Accepts only one or more word characters or dots. For example, "MSTC1" and "sch.COL"
        ' pass, while "COL DESC", "COL;" and an empty string fail.
        Return System.Text.RegularExpressions.Regex.IsMatch(vstrColumn, "^[\w\.]+$")
    End Function
    ''' <summary>検索条件数</summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property mintWhereCreateCount() As Integer
        Get
            ' Each read increments the counter before returning it, so after a reset to 0 the
            ' reads give 1, 2, 3. Every use of Me.mintWhereCreateCount in a parameter name
            ' therefore produces a new number.
            _mintWhereCreateCount += 1
            Return _mintWhereCreateCount
        End Get
        Set(ByVal Value As Integer)
            _mintWhereCreateCount = Value
        End Set
    End Property
    ''' <summary>検索条件を生成</summary>
    ''' <param name="robjMasterDataAccess">パラメーター情報を保管するclsAdvMasterDataAccess</param>
    ''' <returns>Where条件</returns>
    Private Function mGetSQLWherePhraseCreate(ByRef robjMasterDataAccess As clsAdvMasterDataAccess, _
                    ByVal vaobjMasterSearch() As clsAdvFrmMasterSearch, _
                    ByVal venumMasterSearchCondition As enumMasterSearchCondition) As String
        ' Builds the WHERE text with "?" markers and appends one parameter per marker to
        ' robjMasterDataAccess in the same order. OLE DB binds "?" by position, so the order of
        ' ParameterAdd calls must follow the text, while the names only need to differ from each
        ' other.
        Dim rstrRet As New StringBuilder
        Dim blnFirstFlg As Boolean = False
        Try
            ' Reset so parameter suffixes restart at 1 for each clause built.
            mintWhereCreateCount = 0
            '検索条件をwhere句に変更
            For Each pobjMasterSearch As clsAdvFrmMasterSearch In vaobjMasterSearch
                '検索条件が設定されているかどうかを調べる
                If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) _
                Or Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                    If Not String.IsNullOrEmpty(rstrRet.ToString) Then
                        rstrRet.Append(IIf(venumMasterSearchCondition = enumMasterSearchCondition.SearchAnd, " And ", " Or "))
                    End If
                    Select Case pobjMasterSearch.penumSearchOption
                        Case enumMasterSearchOption.NotOption
                            Select Case pobjMasterSearch.penumSearchType
                                Case enumMasterSearchType.CharType
                                    rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " = ?")
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1)
                                Case enumMasterSearchType.NumberType
                                    rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " = ?")
                                    ' The number is checked as Long, then as Double: "12" passes
                                    ' the first check, "12.5" the second, and "abc" throws. The
                                    ' original text, not the parsed number, is what gets bound.
                                    Dim lvalWork As Object = 0
                                    If Not Long.TryParse(pobjMasterSearch.pstrSearchValue1, lvalWork) Then
                                        If Not Double.TryParse(pobjMasterSearch.pstrSearchValue1, lvalWork) Then
                                            Throw New Exception(String.Format("{0}を変換できません", pobjMasterSearch.pstrSearchValue1))
                                        End If
                                    End If
                                    '数値型
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1)
                                Case enumMasterSearchType.DateType
                                    '日付型:TimeをバインドするとSQLServer以外の時にエラーになる可能性がある
                                    'LESS THAN DAY（この日未満）のため、前の日出なければならない
                                    rstrRet.Append("(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " >= ? And " & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " <= ? )")
                                    '日付型
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Parse(pobjMasterSearch.pstrSearchValue1))
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Parse(pobjMasterSearch.pstrSearchValue1).AddDays(1).AddSeconds(-1))
                            End Select
                        Case enumMasterSearchOption.VagueOption
                            '文字タイプのあいまい検索
                            rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " Like ?")
                            Select Case pobjMasterSearch.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Me.mParseLikeValue(pobjMasterSearch.pstrSearchValue1))
                                Case enumMasterSearchType.NumberType
                                    '数値型:数値型のあいまい検索?
                                    Throw New Exception("数値型であいまい検索を使用することはできません")
                                Case enumMasterSearchType.DateType
                                    '日付型:日付型のあいまい検索
                                    Throw New Exception("日付型であいまい検索を使用することはできません")
                            End Select
                        Case enumMasterSearchOption.RangeOption
                            '範囲指定
                            '文字列、数値、日付で範囲を指定可能
                            If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) And Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                rstrRet.Append("(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " >= ? And " & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " <= ? )")
                            ElseIf String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " >= ? ")
                            Else
                                rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " <= ? ")
                            End If
                            ' A parameter is added only for a non-empty value, which keeps the
                            ' parameter count equal to the markers written above.
                            Select Case pobjMasterSearch.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型の範囲検索
                                    If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) Then
                                        robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1)
                                    End If
                                    If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                        robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue2)
                                    End If
                                Case enumMasterSearchType.NumberType
                                    '数値型の範囲検索
                                    If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) Then
                                        Dim lvalWork As Object = 0
                                        If Not Long.TryParse(pobjMasterSearch.pstrSearchValue1, lvalWork) Then
                                            If Not Double.TryParse(pobjMasterSearch.pstrSearchValue1, lvalWork) Then
                                                Throw New Exception(String.Format("{0}を変換できません", pobjMasterSearch.pstrSearchValue1))
                                            End If
                                        End If
                                        '桁数の違いによるエラーを通過する場合があるため
                                        robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1)
                                    End If
                                    If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                        Dim lvalWork As Object = 0
                                        If Not Long.TryParse(pobjMasterSearch.pstrSearchValue2, lvalWork) Then
                                            If Not Double.TryParse(pobjMasterSearch.pstrSearchValue2, lvalWork) Then
                                                Throw New Exception(String.Format("{0}を変換できません", pobjMasterSearch.pstrSearchValue2))
                                            End If
                                        End If
                                        '桁数の違いによるエラーを通過する場合があるため
                                        robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue2)
                                    End If
                                Case enumMasterSearchType.DateType
                                    '日付型:日付は範囲指定しないと指定できない
                                    If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) Then
                                        robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Parse(pobjMasterSearch.pstrSearchValue1))
                                    End If
                                    If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                        ' The upper date bound is moved to 23:59:59 of its day so
                                        ' the whole end day is included, while the lower bound
                                        ' stays at midnight.
                                        robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Parse(pobjMasterSearch.pstrSearchValue2).AddDays(1).AddSeconds(-1))
                                    End If
                            End Select
                        ' Compares the first eight characters of the column with Value1 after
                        ' removing its slashes, so input written as yyyy/MM/dd matches a column
                        ' stored as yyyyMMdd text, with or without a time after it. Oracle uses
                        ' SUBSTR, and every other type uses Left.
                        Case enumMasterSearchOption.StringDateNotOption
                            '日付文字列情報の検索だけを行う
                            Select Case Me.penumDBSoftware
                                Case enumDBType.Oracle
                                    rstrRet.Append("(SUBSTR(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 1, 8) = ? )")
                                Case Else
                                    rstrRet.Append("(Left(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 8) = ? )")
                            End Select
                            robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1.Replace("/", ""))
                        ' Applies the same range rules as RangeOption, but to the first eight
                        ' characters of the column and to values with their slashes removed, so
                        ' the comparison is on yyyyMMdd text.
                        Case enumMasterSearchOption.StringDateRangeOption
                            '範囲指定
                            '文字列型の範囲検索
                            If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) And Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                Select Case Me.penumDBSoftware
                                    Case enumDBType.Oracle
                                        rstrRet.Append("(SUBSTR(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 1, 8) >= ? And " & "SUBSTR(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 1, 8) <= ? )")
                                    Case Else
                                        rstrRet.Append("(Left(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 8) >= ? And " & "Left(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 8) <= ? )")
                                End Select
                            ElseIf String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                Select Case Me.penumDBSoftware
                                    Case enumDBType.Oracle
                                        rstrRet.Append("SUBSTR(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 1, 8) >= ? ")
                                    Case Else
                                        rstrRet.Append("Left(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " ,8) >= ? ")
                                End Select
                            Else
                                Select Case Me.penumDBSoftware
                                    Case enumDBType.Oracle
                                        rstrRet.Append("SUBSTR(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " , 1, 8) <= ? ")
                                    Case Else
                                        rstrRet.Append("Left(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " ,8) <= ? ")
                                End Select
                            End If
                            If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue1) Then
                                robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1.Replace("/", ""))
                            End If
                            If Not String.IsNullOrEmpty(pobjMasterSearch.pstrSearchValue2) Then
                                robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue2.Replace("/", ""))
                            End If

                    End Select

                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return rstrRet.ToString
    End Function

    ''' <summary>値が設定されていないカラム情報での検索条件を追加</summary>
    ''' <param name="robjMasterDataAccess">パラメーター情報を保管するclsAdvMasterDataAccess</param>
    ''' <returns>Where条件</returns>
    Private Function mGetSQLWhereNotGet(ByRef robjMasterDataAccess As clsAdvMasterDataAccess, _
                    ByVal vaobjMasterItem() As clsAdvFrmMasterItem, _
                    ByVal vaobjMasterSearch() As clsAdvFrmMasterSearch, _
                    ByVal venumMasterSearchCondition As enumMasterSearchCondition) As String
        ' Builds a clause for every search entry whose column appears in the SELECT list,
        ' regardless of its entered values. It binds fixed values: empty strings for character
        ' columns, 0 for exact numbers and the current time for dates. Parameters follow marker
        ' order, as in mGetSQLWherePhraseCreate.
        Dim rstrRet As New StringBuilder
        Dim blnFirstFlg As Boolean = False
        Try
            Dim lstrSelectColumn() As String
            lstrSelectColumn = Me.mGetSelectColumnName(vaobjMasterItem)
            ' Resets the suffix counter so parameter names restart at 1.
            mintWhereCreateCount = 0
            '検索条件をwhere句に変更
            For Each pobjMasterSearch As clsAdvFrmMasterSearch In vaobjMasterSearch
                '???valueが設定されていないもの
                Dim lobjHasColumn = From pstrColumn In lstrSelectColumn Where pstrColumn = pobjMasterSearch.pstrSearchColumn
                If lobjHasColumn.Count > 0 Then
                    If Not String.IsNullOrEmpty(rstrRet.ToString) Then
                        rstrRet.Append(IIf(venumMasterSearchCondition = enumMasterSearchCondition.SearchAnd, " And ", " Or "))
                    End If
                    Select Case pobjMasterSearch.penumSearchOption
                        Case enumMasterSearchOption.NotOption
                            Select Case pobjMasterSearch.penumSearchType
                                Case enumMasterSearchType.CharType
                                    rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " = ?")
                                    Dim lvalValue1 = ""
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, lvalValue1)
                                Case enumMasterSearchType.NumberType
                                    rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " = ?")
                                    Dim lvalWork As Object = 0
                                    '数値型の検索
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, lvalWork)
                                Case enumMasterSearchType.DateType
                                    '日付型:TimeをバインドするとSQLServer以外の時にエラーになる可能性がある
                                    'LESS THAN DAY（この日未満）のため、前の日出なければならない
                                    rstrRet.Append("(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " >= ? And " & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " <= ? )")
                                    '日付型
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Parse(CStr(Date.Now)))
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Parse(CStr(Date.Now)))
                            End Select
                        Case enumMasterSearchOption.VagueOption
                            '文字タイプのあいまい検索
                            rstrRet.Append(mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " Like ?")
                            Select Case pobjMasterSearch.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, mParseLikeValue(""))
                                Case enumMasterSearchType.NumberType
                                    '数値型:数値型のあいまい検索?
                                    Throw New Exception("数値型であいまい検索を使用することはできません")
                                Case enumMasterSearchType.DateType
                                    '日付型:日付型のあいまい検索
                                    Throw New Exception("日付型であいまい検索を使用することはできません")
                            End Select
                        Case enumMasterSearchOption.RangeOption
                            '範囲指定
                            '文字列、数値、日付で範囲を指定可能
                            rstrRet.Append("(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " >= ? And " & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " <= ? )")
                            Select Case pobjMasterSearch.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型の範囲検索
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, "")
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, "")
                                Case enumMasterSearchType.NumberType
                                    '数値型の範囲検索
                                    Dim lvalWork As Object = 0
                                    ' The numeric range binds the entry's own Value1 and Value2,
                                    ' unlike the other branches of this method.
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue1)
                                    Dim lvalWork2 As Object = 0
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, pobjMasterSearch.pstrSearchValue2)
                                Case enumMasterSearchType.DateType
                                    '日付型:日付は範囲指定しないと指定できない
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Now)
                                    robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, Date.Now)
                            End Select
                        ' Both string-date options become an equality test against an empty
                        ' string.
                        Case enumMasterSearchOption.StringDateNotOption, enumMasterSearchOption.StringDateRangeOption
                            rstrRet.Append("(" & mSQLChangeColumn(pobjMasterSearch.pstrSearchColumn, Me.penumDBSoftware) & " = ? )")
                            robjMasterDataAccess.ParameterAdd("@" & pobjMasterSearch.pstrSearchColumn & Me.mintWhereCreateCount.ToString, "")
                    End Select
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return rstrRet.ToString
    End Function
    ''' <summary>
    ''' Like検索をかけられるようにパラメータをマーキングデータは向き木用
    ''' </summary>
    ''' <param name="vstrValue">データ</param>
    Private Function mParseLikeValue(ByVal vstrValue As Object) As String
        ' Wraps the value in % for a contains match and writes % and _ as [%] and [_] so they
        ' match literally in bracket-style LIKE. Example: "A_1%" becomes "%A[_]1[%]%". The
        ' parameter is an Object, so Replace is resolved at run time, and a Nothing value throws.
        Return "%" + vstrValue.Replace("%", "[%]").Replace("_", "[_]") + "%"
    End Function
#End Region

#Region "検索条件のor/And条件"
    ''' <summary>
    ''' Counts the search control IDs handed out by mGetSearchTable.
    ''' </summary>
    Private _mintSearchIDCount As Integer = 0
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property mintSearchIDCount() As Integer
        Get
            ' Increments before returning, like mintWhereCreateCount, so each read in
            ' mGetSearchTable yields the next ID suffix.
            _mintSearchIDCount += 1
            Return _mintSearchIDCount
        End Get
        Set(ByVal Value As Integer)
            _mintSearchIDCount = Value
        End Set
    End Property
    ''' <summary>検索条件のための入力域を作成</summary>
    Public Function mGetSearchTable() As HtmlTable
        '検索パネルに対する
        Dim rhtmlReturn As New HtmlTable
        rhtmlReturn.Attributes.Add("class", "label_all")
        ' Reset so IDs restart at 1 on every render. The same visible entries in the same order
        ' therefore get the same IDs on each request, and the postback readers rely on those IDs
        ' through pstrControlID.
        _mintSearchIDCount = 0
        Dim robjTableCell As HtmlTableCell
        Dim robjTableRow As HtmlTableRow

        'Btn表示
        Dim robjButton As HtmlInputButton
        '検索とキャンセル文字列を設定
        Dim strSearch As String = basAdvResource.mGetResource(clsWFSystemDataAccess.mGetLanguageCode, "ADV_COM_BTN_SEARCH")
        Dim strReference As String = basAdvResource.mGetResource(clsWFSystemDataAccess.mGetLanguageCode, "ADV_COM_BTN_REFERENCE")

        'あいまい検索文字列(リソース)
        Dim strLiikeResource As String = basAdvResource.mGetResource(clsWFSystemDataAccess.mGetLanguageCode, "ADV_LIST_SEARCH_LIIKE")

        For Each robjItem As clsAdvFrmMasterSearch In Me.paobjMasterSearch
            If robjItem.pblnVisible Then
                robjTableRow = New HtmlTableRow
                'ラベル欄の作成：項目名称
                robjTableCell = New HtmlTableCell("td")
                robjTableCell.Attributes.Add("class", "label_left")
                robjTableCell.InnerText = String.Format("{0}", robjItem.pstrSearchItemName)
                robjTableRow.Controls.Add(robjTableCell)
                ' The layout fixes which inputs appear, while penumSearchOption, set from the
                ' postback, fixes the SQL. A Vague layout can therefore run as an exact match when
                ' its checkbox is off.
                Select Case robjItem.penumSearchOptionLayout
                    Case enumMasterSearchOption.NotOption, enumMasterSearchOption.StringDateNotOption
                        '入力域作成
                        Dim robjInputText As New HtmlInputText
                        Dim robjInputButton As HtmlInputButton = Nothing
                        '入力域生成
                        robjTableCell = New HtmlTableCell
                        robjTableCell.Attributes.Add("class", "label_right")
                        ' Each ID joins the column name and the counter; for example, column
                        ' "CODE" as the first visible entry gives "CODE1". Hidden entries take no
                        ' number.
                        robjItem.pstrControlID = robjItem.pstrSearchColumn & Me.mintSearchIDCount.ToString
                        robjInputText.ID = robjItem.pstrControlID
                        ' Date-like fields get the date class, a check that runs when the field
                        ' loses focus, and a calendar button that targets this input's ID.
                        If robjItem.penumSearchOptionLayout = enumMasterSearchOption.StringDateNotOption Or robjItem.penumSearchType = enumMasterSearchType.DateType Then
                            robjInputText.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_DATE)
                            '入力項目にフォーカスが無くなった時に呼び出し
                            robjInputText.Attributes.Add("onblur", "javascript:mCheckInputDate();")
                            robjInputButton = New HtmlInputButton
                            robjInputButton.Attributes.Add("advCheckType", "date")
                            robjInputButton.Attributes.Add("onclick", "javascript:mOpenCalendar('" & robjInputText.ID & "');")
                            robjInputButton.Value = strReference
                        ElseIf robjItem.penumSearchType = enumMasterSearchType.NumberType Then
                            robjInputText.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_150)
                        Else
                            robjInputText.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_M)
                        End If
                        ' The current value is written back so the user sees the conditions of the
                        ' last search.
                        robjInputText.Value = robjItem.pstrSearchValue1
                        robjTableCell.Controls.Add(robjInputText)
                        If robjInputButton IsNot Nothing Then robjTableCell.Controls.Add(robjInputButton)
                        robjTableRow.Controls.Add(robjTableCell)
                    Case enumMasterSearchOption.VagueOption
                        'あいまい検索：文字型の場合のみの検索
                        '文字型の場合のみの検索
                        Dim robjCheckBox As HtmlInputCheckBox = New HtmlInputCheckBox
                        ' The element's tag name is taken from ADV_PREFIX_LABEL, so changing that
                        ' prefix also changes the tag written to the page.
                        Dim robjLabel As New HtmlGenericControl(ADV_PREFIX_LABEL)
                        Dim robjInputText As New HtmlInputText
                        robjInputText.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_M)
                        '入力域生成
                        robjTableCell = New HtmlTableCell
                        robjTableCell.Attributes.Add("class", "label_right")
                        robjItem.pstrControlID = robjItem.pstrSearchColumn & Me.mintSearchIDCount.ToString
                        robjInputText.ID = robjItem.pstrControlID
                        robjInputText.Value = robjItem.pstrSearchValue1
                        ' The checkbox and its label use the Check and Label prefixes on the same
                        ' ID, and the checkbox starts ticked when the entry is currently a fuzzy
                        ' search.
                        robjCheckBox.ID = ADV_PREFIX_CHECK & robjItem.pstrControlID
                        robjCheckBox.Checked = IIf(robjItem.penumSearchOption = enumMasterSearchOption.VagueOption, True, False)
                        robjLabel.ID = ADV_PREFIX_LABEL & robjItem.pstrControlID
                        robjLabel.InnerText = strLiikeResource
                        '関連ラベルをチェックボックスに
                        robjLabel.Attributes.Add("for", robjCheckBox.ID)
                        robjTableCell.Controls.Add(robjInputText)
                        'あいまい検索用のCheckBoxを付加
                        robjTableCell.Controls.Add(robjCheckBox)
                        robjTableCell.Controls.Add(robjLabel)
                        robjTableRow.Controls.Add(robjTableCell)
                    Case enumMasterSearchOption.RangeOption, enumMasterSearchOption.StringDateRangeOption
                        Dim robjInputText1 As New HtmlInputText
                        Dim robjInputText2 As New HtmlInputText
                        Dim robjInputButton1 As HtmlInputButton = Nothing
                        Dim robjInputButton2 As HtmlInputButton = Nothing
                        Dim robjLabel1 As New HtmlGenericControl(ADV_PREFIX_LABEL)
                        robjItem.pstrControlID = robjItem.pstrSearchColumn & Me.mintSearchIDCount.ToString
                        ' A range field's two inputs use the From and To prefixes, for example
                        ' "FromCODE3" and "ToCODE3"; the unprefixed ID is only stored on the
                        ' entry.
                        robjInputText1.ID = ADV_PREFIX_RANGE_FROM & robjItem.pstrControlID
                        robjInputText2.ID = ADV_PREFIX_RANGE_To & robjItem.pstrControlID
                        If robjItem.penumSearchOptionLayout = enumMasterSearchOption.StringDateRangeOption Or robjItem.penumSearchType = enumMasterSearchType.DateType Then
                            robjInputText1.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_DATE)
                            robjInputText2.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_DATE)
                            '入力項目にフォーカスが無くなった時に呼び出し
                            robjInputText1.Attributes.Add("onblur", "javascript:mCheckInputDate();")
                            robjInputText2.Attributes.Add("onblur", "javascript:mCheckInputDate();")
                            robjInputButton1 = New HtmlInputButton
                            robjInputButton1.Attributes.Add("advCheckType", "date")
                            robjInputButton1.Attributes.Add("onclick", "javascript:mOpenCalendar('" & robjInputText1.ID & "');")
                            robjInputButton1.Value = strReference
                            '入力欄が２つ分生成するので片方の為に生成
                            robjInputButton2 = New HtmlInputButton
                            robjInputButton2.Attributes.Add("advCheckType", "date")
                            robjInputButton2.Attributes.Add("onclick", "javascript:mOpenCalendar('" & robjInputText2.ID & "');")
                            robjInputButton2.Value = strReference
                        ElseIf robjItem.penumSearchType = enumMasterSearchType.NumberType Then
                            robjInputText1.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_150)
                            robjInputText2.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_150)
                        Else
                            robjInputText1.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_M)
                            robjInputText2.Attributes.Add("class", ADV_STYLECLASS_TEXTBOX_M)
                        End If

                        robjInputText1.Value = robjItem.pstrSearchValue1
                        robjInputText2.Value = robjItem.pstrSearchValue2
                        robjTableCell = New HtmlTableCell
                        robjTableCell.Attributes.Add("class", "label_right")
                        robjTableCell.Controls.Add(robjInputText1)
                        If robjInputButton1 IsNot Nothing Then robjTableCell.Controls.Add(robjInputButton1)
                        robjLabel1.InnerText = ADV_RANGE_OPTION_LABEL
                        robjTableCell.Controls.Add(robjLabel1)
                        robjTableCell.Controls.Add(robjInputText2)
                        If robjInputButton2 IsNot Nothing Then robjTableCell.Controls.Add(robjInputButton2)
                        robjTableRow.Controls.Add(robjTableCell)
                End Select
                ' Every row ends with an empty third cell.
                robjTableCell = New HtmlTableCell("td")
                robjTableCell.InnerHtml = "&nbsp;"
                robjTableRow.Controls.Add(robjTableCell)
                rhtmlReturn.Controls.Add(robjTableRow)
            End If
        Next
        'and or モードの呼び出し
        robjTableRow = New HtmlTableRow
        robjTableCell = New HtmlTableCell("td")
        robjTableCell.ColSpan = 2
        robjTableCell.Attributes.Add("class", "label_right")
        robjTableRow.Controls.Add(robjTableCell)
        Dim robjTable As New HtmlTable
        Dim robjTR As New HtmlTableRow
        Dim robjTD As New HtmlTableCell
        robjTD.Width = "100%"
        robjTR.Controls.Add(robjTD)
        ' The counter is above 1 only after at least two visible entries have taken an ID, so the
        ' And/Or radios appear only when there is more than one condition to combine. The radios
        ' share one Name and start checked according to penumSearchCondition.
        If _mintSearchIDCount > 1 Then
            'RadioButtonの生成
            robjTD = New HtmlTableCell("td")
            Dim robjRadioButton As New HtmlInputRadioButton
            Dim robjLable As New HtmlGenericControl("label")
            ' mSetSearchCondition compares the posted value of this radio group with
            ' ADV_SEARCH_CONDITION_OR, which ties the posted choice to these IDs.
            robjRadioButton.ID = ADV_SEARCH_CONDITION_AND
            robjRadioButton.Checked = IIf(Me.penumSearchCondition = enumMasterSearchCondition.SearchAnd, True, False)
            robjLable.Attributes.Add("for", robjRadioButton.ID)
            robjRadioButton.Name = ADV_SEARCH_CONDITION_NAME
            robjLable.InnerText = ADV_SEARCH_CONDITION_AND_TITLE
            robjTD.Controls.Add(robjRadioButton)
            robjTD.Controls.Add(robjLable)
            robjTR.Controls.Add(robjTD)
            'Or対応のeRadioButtonを生成
            robjTD = New HtmlTableCell("td")
            robjRadioButton = New HtmlInputRadioButton
            robjLable = New HtmlGenericControl("label")
            robjRadioButton.Checked = IIf(Me.penumSearchCondition = enumMasterSearchCondition.SearchOr, True, False)
            robjRadioButton.ID = ADV_SEARCH_CONDITION_OR
            robjLable.Attributes.Add("for", robjRadioButton.ID)
            robjRadioButton.Name = ADV_SEARCH_CONDITION_NAME
            robjLable.InnerText = ADV_SEARCH_CONDITION_OR_TITLE
            robjTD.Controls.Add(robjRadioButton)
            robjTD.Controls.Add(robjLable)
            robjTR.Controls.Add(robjTD)
        End If
        robjButton = New HtmlInputButton
        robjTableCell = New HtmlTableCell("td")
        robjButton.ID = ADV_SEARCH_CONDITION_BUTTON_ID
        robjButton.Value = strSearch
        ' The client first runs mInputErrorCheck and stops when it returns false, then calls
        ' mSearchButtonClick; script errors are caught and ignored.
        robjButton.Attributes.Add("onclick", "javascript:try{if(mInputErrorCheck() == false) return false; mSearchButtonClick();}catch(e){}")
        robjTableCell.Controls.Add(robjButton)
        robjTR.Controls.Add(robjTableCell)
        robjTableCell = New HtmlTableCell("td")
        robjTableCell.InnerHtml = "&nbsp;"
        robjTR.Controls.Add(robjTableCell)
        robjTable.Controls.Add(robjTR)
        ' The nested table goes into the single cell added to this row above.
        robjTableRow.Cells(0).Controls.Add(robjTable)
        rhtmlReturn.Controls.Add(robjTableRow)
        Return rhtmlReturn
    End Function

    ''' <summary>検索条件したものが動的検索条件から消される可能性あり</summary>
    ''' <param name="rstrErrorMessage">Error内容</param>
    ''' <returns>True XOR False</returns>
    Public Function mCheckSearchCondition(ByRef rstrErrorMessage As String) As Boolean
        ' Validates the posted values of exact and range fields before mSetSearchCondition stores
        ' them, and returns False with the first error message; fuzzy and string-date fields are
        ' not checked. It reads HttpContext.Current.Request.Form by the control IDs that
        ' mGetSearchTable stored on each entry, so it needs a current request.
        Dim rblnRet As Boolean = True
        Try
            For Each objItem As clsAdvFrmMasterSearch In Me.paobjMasterSearch
                '入力された値を取得
                Select Case objItem.penumSearchOptionLayout
                    Case enumMasterSearchOption.StringDateNotOption, enumMasterSearchOption.StringDateRangeOption
                        Exit Select
                    Case enumMasterSearchOption.NotOption
                        ' A missing field counts as empty and values are trimmed, so blank input
                        ' is never reported as an error.
                        Dim strValue As String = HttpContext.Current.Request.Form.Item(objItem.pstrControlID)
                        If strValue Is Nothing Then
                            strValue = ""
                        Else
                            strValue = strValue.Trim
                        End If

                        If Not String.IsNullOrEmpty(strValue) Then
                            Select Case objItem.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型なため、チェックなし
                                Case enumMasterSearchType.NumberType
                                    Dim lvalWork = Nothing
                                    ' Checks Long first, then Double. For example, "1,000" fails
                                    ' Long but passes Double, whose default parse style allows the
                                    ' current culture's thousands separator; text that fails both
                                    ' throws into the catch below.
                                    If Not Long.TryParse(strValue, lvalWork) Then
                                        If Not Double.TryParse(strValue, lvalWork) Then
                                            Throw New Exception(String.Format("{0}を数値型に変換できません", strValue))
                                        End If
                                    End If
                                Case enumMasterSearchType.DateType
                                    '日付型のため、チェック
                                    Dim lvalWork = Nothing
                                    If Not Date.TryParse(strValue, lvalWork) Then
                                        Throw New Exception(String.Format("{0}を日付型に変換できません", strValue))
                                    End If
                            End Select
                        End If
                        Exit Select
                    Case enumMasterSearchOption.VagueOption
                        Exit Select
                    Case enumMasterSearchOption.RangeOption
                        ' From and To are checked separately with the same rules, so either side
                        ' may be left blank.
                        Dim strValue As String = HttpContext.Current.Request.Form.Item(ADV_PREFIX_RANGE_FROM & objItem.pstrControlID)
                        If strValue Is Nothing Then
                            strValue = ""
                        Else
                            strValue = strValue.Trim
                        End If
                        If Not String.IsNullOrEmpty(strValue) Then
                            Select Case objItem.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型なため、チェックなし
                                Case enumMasterSearchType.NumberType
                                    Dim lvalWork = Nothing
                                    If Not Long.TryParse(strValue, lvalWork) Then
                                        If Not Double.TryParse(strValue, lvalWork) Then
                                            Throw New Exception(String.Format("{0}を数値型に変換できません", strValue))
                                        End If
                                    End If
                                Case enumMasterSearchType.DateType
                                    '日付型のため、チェック
                                    Dim lvalWork = Nothing
                                    If Not Date.TryParse(strValue, lvalWork) Then
                                        Throw New Exception(String.Format("{0}を日付型に変換できません", strValue))
                                    End If
                            End Select
                        End If
                        strValue = HttpContext.Current.Request.Form.Item(ADV_PREFIX_RANGE_To & objItem.pstrControlID)
                        If strValue Is Nothing Then
                            strValue = ""
                        Else
                            strValue = strValue.Trim
                        End If
                        If Not String.IsNullOrEmpty(strValue) Then
                            Select Case objItem.penumSearchType
                                Case enumMasterSearchType.CharType
                                    '文字型なため、チェックなし
                                Case enumMasterSearchType.NumberType
                                    Dim lvalWork = Nothing
                                    If Not Long.TryParse(strValue, lvalWork) Then
                                        If Not Double.TryParse(strValue, lvalWork) Then
                                            Throw New Exception(String.Format("{0}を数値型に変換できません", strValue))
                                        End If
                                    End If
                                Case enumMasterSearchType.DateType
                                    '日付型のため、チェック
                                    Dim lvalWork = Nothing
                                    If Not Date.TryParse(strValue, lvalWork) Then
                                        Throw New Exception(String.Format("{0}を日付型に変換できません", strValue))
                                    End If
                            End Select
                        End If
                End Select
            Next
        Catch ex As Exception
            ' The first failing field stops the loop; its message is passed back and no further
            ' fields are checked.
            rblnRet = False
            rstrErrorMessage = ex.Message
        End Try
        Return rblnRet
    End Function
    ''' <summary>検索条件の設定</summary>
    Public Sub mSetSearchCondition()
        ' Starts from And and switches to Or only when the posted radio-group value equals
        ' ADV_SEARCH_CONDITION_OR, so a missing group means And.
        Me.penumSearchCondition = enumMasterSearchCondition.SearchAnd
        If HttpContext.Current.Request.Form.Item(ADV_SEARCH_CONDITION_NAME) IsNot Nothing Then
            If HttpContext.Current.Request.Form.Item(ADV_SEARCH_CONDITION_NAME) = ADV_SEARCH_CONDITION_OR Then
                Me.penumSearchCondition = enumMasterSearchCondition.SearchOr
            End If
        End If
        ' Only visible entries are updated; hidden ones keep their earlier values and options. A
        ' field missing from the post stores Nothing, which counts as empty when the clause is
        ' built.
        For Each robjItem As clsAdvFrmMasterSearch In Me.paobjMasterSearch
            If robjItem.pblnVisible Then
                Select Case robjItem.penumSearchOptionLayout
                    Case enumMasterSearchOption.NotOption
                        robjItem.penumSearchOption = enumMasterSearchOption.NotOption
                        robjItem.pstrSearchValue1 = HttpContext.Current.Request.Form.Item(robjItem.pstrControlID)
                    Case enumMasterSearchOption.VagueOption
                        ' Browsers post a checkbox only when it is ticked, by default with the
                        ' value "on", so a missing or different value means an exact match.
                        If HttpContext.Current.Request.Form.Item(ADV_PREFIX_CHECK & robjItem.pstrControlID) IsNot Nothing Then
                            If HttpContext.Current.Request.Form.Item(ADV_PREFIX_CHECK & robjItem.pstrControlID) = "on" Then
                                robjItem.penumSearchOption = enumMasterSearchOption.VagueOption
                            Else
                                robjItem.penumSearchOption = enumMasterSearchOption.NotOption
                            End If
                        Else
                            robjItem.penumSearchOption = enumMasterSearchOption.NotOption
                        End If
                        robjItem.pstrSearchValue1 = HttpContext.Current.Request.Form.Item(robjItem.pstrControlID)
                    Case enumMasterSearchOption.RangeOption

                        robjItem.penumSearchOption = enumMasterSearchOption.RangeOption
                        '範囲指定
                        robjItem.pstrSearchValue1 = HttpContext.Current.Request.Form.Item(ADV_PREFIX_RANGE_FROM & robjItem.pstrControlID)
                        robjItem.pstrSearchValue2 = HttpContext.Current.Request.Form.Item(ADV_PREFIX_RANGE_To & robjItem.pstrControlID)
                    Case enumMasterSearchOption.StringDateNotOption
                        robjItem.penumSearchOption = enumMasterSearchOption.StringDateNotOption
                        robjItem.pstrSearchValue1 = HttpContext.Current.Request.Form.Item(robjItem.pstrControlID)
                    Case enumMasterSearchOption.StringDateRangeOption
                        robjItem.penumSearchOption = enumMasterSearchOption.StringDateRangeOption
                        robjItem.pstrSearchValue1 = HttpContext.Current.Request.Form.Item(ADV_PREFIX_RANGE_FROM & robjItem.pstrControlID)
                        robjItem.pstrSearchValue2 = HttpContext.Current.Request.Form.Item(ADV_PREFIX_RANGE_To & robjItem.pstrControlID)
                End Select
            End If

        Next
    End Sub
#End Region
#Region "その他"
    ''' <summary>カラム名の変換：SQL文字に記号等をSQL上OKになるよう変更</summary>
    Public Shared Function mSQLChangeColumn(ByVal vstrTargetColumn As String, ByVal venumDBSoftware As enumDBType) As String
        ' On Oracle, a name equal to its upper-case form is returned as is, and any other name is
        ' wrapped in double quotes. For example, CODE stays CODE, while Code is returned inside
        ' double quotes so its case is kept. Other database types return the name unchanged.
        Select Case venumDBSoftware
            Case enumDBType.Oracle
                If String.Compare(vstrTargetColumn, vstrTargetColumn.ToUpper, False) = 0 Then
                    Return vstrTargetColumn
                Else
                    Return """" & vstrTargetColumn & """"
                End If
            Case Else
                Return vstrTargetColumn
        End Select

    End Function
    ''' <summary>編集コントロールIDに一致するマスタ定義を取得</summary>
    Public Shared Function mGetFrmMaster(ByVal vaobjSearchArray() As clsAdvFrmMaster, ByVal vstrKey As String) As clsAdvFrmMaster
        ' Returns the first entry whose pstrEditControlID equals vstrKey, or Nothing when none
        ' matches; a null array throws from the query.
        Dim robjRet As clsAdvFrmMaster
        Try
            Dim lobjFind() As clsAdvFrmMaster
            lobjFind = (From pobj In vaobjSearchArray Where pobj.pstrEditControlID = vstrKey).ToArray
            If lobjFind.Length = 0 Then
                Return Nothing
            End If
            robjRet = lobjFind(0)
        Catch ex As Exception
            Throw ex
        End Try
        Return robjRet
    End Function
    ''' <summary>マスタ参照画面を呼び出すスクリプトを登録</summary>
    Public Shared Sub mCreatemOpenMasterReferScript(ByVal vintJobNo As Integer, ByRef robjPage As Page)
        ' Registers the client function mOpenMasterRefer for the page. The form number is looked
        ' up from the job number first; if that lookup fails, the catch registers a replacement
        ' function that only shows an alert.
        Dim stScript As New StringBuilder
        Try
            Dim objWorkflowData As New clsAdvWorkflowData
            Dim strErrorMessage As String = ""
            If Not objWorkflowData.mGetDataKey(vintJobNo, strErrorMessage) Then
                Throw New Exception(strErrorMessage)
            End If
            Dim strFormNo As String = objWorkflowData.pstrFormNo
            ' Page-level globals hold the picked key and display text while the dialog is open;
            ' before opening, they take the current field values.
            stScript.AppendLine(vbTab & "var mstrMasterReferKey = null;")
            stScript.AppendLine(vbTab & "var mstrMasterReferDisplay = null;")
            stScript.AppendLine(vbTab & "//タイプに応じたマスタ参照画面を表示する")
            stScript.AppendLine(vbTab & "function mOpenMasterRefer(vstrOpenType, vstrKeyCtrlName, vstrDisplayCtrlName, vstrCtrlID)")
            stScript.AppendLine(vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & "var dlgStyle;")
            stScript.AppendLine(vbTab & vbTab & "var strPath;")
            stScript.AppendLine(vbTab & vbTab & "var blnRet;")
            stScript.AppendLine(vbTab & vbTab & "var width;")
            stScript.AppendLine(vbTab & vbTab & "var height;")
            stScript.AppendLine(vbTab & vbTab & "width = ""800"";")
            stScript.AppendLine(vbTab & vbTab & "height = ""800"";")
            stScript.AppendLine(vbTab & vbTab & "mstrMasterReferKey = null;")
            stScript.AppendLine(vbTab & vbTab & "mstrMasterReferDisplay = null;")
            stScript.AppendLine(vbTab & vbTab & "//スタイル")
            stScript.AppendLine(vbTab & vbTab & "dlgStyle = ""dialogWidth:"" + width + ""px; dialogHeight:"" + height + ""px; toolbar:0; location:0; directories:0; status:1; menubar:0; scrollbars:1; resizable:1; help:0"";")
            ' The base path is cut from the page path with the mMid and mInStr helpers after a
            ' leading slash is dropped, then built as "/" + path + "workflow/".
            stScript.AppendLine(vbTab & vbTab & "strPath = window.location.pathname;")
            stScript.AppendLine(vbTab & vbTab & "if (mMid(strPath, 1, 1) == ""/"")")
            stScript.AppendLine(vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & "strPath = mMid(strPath, 2, strPath.length)")
            stScript.AppendLine(vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & "strPath = mMid(strPath, 1, mInStr(strPath, ""/""));")
            stScript.AppendLine(vbTab & vbTab & "strPath = ""/"" + strPath + ""workflow/"";")
            stScript.AppendLine(vbTab & vbTab & "//初期値の取得")
            ' Non-empty current key and display values are loaded into the globals before the
            ' dialog opens.
            stScript.AppendLine(vbTab & vbTab & "if(frmFormData.elements(vstrKeyCtrlName).value != """") mstrMasterReferKey = frmFormData.elements(vstrKeyCtrlName).value;")
            stScript.AppendLine(vbTab & vbTab & "if(frmFormData.elements(vstrDisplayCtrlName).value != """") mstrMasterReferDisplay = frmFormData.elements(vstrDisplayCtrlName).value;")
            stScript.AppendLine(vbTab & vbTab & "switch(vstrOpenType)")
            stScript.AppendLine(vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & "case ""Other"":")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "strPath = strPath + ""AdvFrmMaster.aspx"";")
            ' The form number is URL-encoded on the server when the script is written, while
            ' vstrCtrlID is appended on the client as passed. CTRL and FORMID match the
            ' query-string constants of this class.
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "strPath = strPath + ""?CTRL="" + vstrCtrlID + ""&FORMID="" + """ & HttpUtility.UrlEncode(strFormNo) & """;")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "break;")
            stScript.AppendLine(vbTab & vbTab & vbTab & "case ""User"":")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "strPath = strPath + ""AdvFrmSelectUserList.aspx?SELECTMODE=SINGLE"";")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "break;")
            stScript.AppendLine(vbTab & vbTab & vbTab & "case ""Section"":")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "strPath = strPath + ""AdvFrmSelectSectionList.aspx?SELECTMODE=SINGLE"";")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "break;")
            stScript.AppendLine(vbTab & vbTab & vbTab & "case ""Group"":")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "strPath = strPath + ""AdvFrmSelectGroupList.aspx?SELECTMODE=SINGLE"";")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "break;")
            stScript.AppendLine(vbTab & vbTab & "}")
            ' A null dialog result returns false, and only a result of true copies the globals
            ' into the two fields.
            stScript.AppendLine(vbTab & vbTab & "blnRet = window.showModalDialog(strPath, window, dlgStyle);")
            stScript.AppendLine(vbTab & vbTab & "if(blnRet == null) return false;")
            stScript.AppendLine(vbTab & vbTab & "if(blnRet == true)")
            stScript.AppendLine(vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & "frmFormData.elements(vstrKeyCtrlName).value = mstrMasterReferKey;")
            stScript.AppendLine(vbTab & vbTab & vbTab & "frmFormData.elements(vstrDisplayCtrlName).value = mstrMasterReferDisplay;")
            stScript.AppendLine(vbTab & vbTab & vbTab & "mstrMasterReferKey = null;")
            stScript.AppendLine(vbTab & vbTab & vbTab & "mstrMasterReferDisplay = null;")
            stScript.AppendLine(vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & "}")
            stScript.AppendLine(vbTab)
            stScript.AppendLine(vbTab & "//マスタ参照：クリアボタンの押下処理")
            stScript.AppendLine(vbTab & "function mClearMasterRefer(vstrKeyCtrlName, vstrDisplayCtrlName)")
            stScript.AppendLine(vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & "frmFormData.elements(vstrKeyCtrlName).value = """";")
            stScript.AppendLine(vbTab & vbTab & "frmFormData.elements(vstrDisplayCtrlName).value = """";")
            stScript.AppendLine(vbTab & vbTab & "mstrMasterReferKey = null;")
            stScript.AppendLine(vbTab & vbTab & "mstrMasterReferDisplay = null;")
            stScript.AppendLine(vbTab & "}")
            ' Registration is guarded by the key "MasterScript", so only the first call per page
            ' takes effect; the fallback script uses the same key.
            If Not robjPage.ClientScript.IsStartupScriptRegistered("MasterScript") Then
                robjPage.ClientScript.RegisterStartupScript(robjPage.GetType, "MasterScript", stScript.ToString, True)
            End If
        Catch ex As Exception
            Try
                stScript = New StringBuilder
                ' In the fallback script, mOpenMasterRefer only shows an alert, and it is also
                ' attached to the window's onload event, so the alert appears when the page loads.
                ' If registering the fallback also fails, the original exception is rethrown.
                stScript.AppendLine(vbTab & "//マスタ参照の呼び出しメソッド：")
                stScript.AppendLine(vbTab & "//フォーム番号の取得でエラーが発生している為、マスタ参照画面を呼び出すことはできない")
                stScript.AppendLine(vbTab & "function mOpenMasterRefer(vstrOpenType, vstrKeyCtrlName, vstrDisplayCtrlName, vstrCtrlID)")
                stScript.AppendLine(vbTab & "{")
                stScript.AppendLine(vbTab & vbTab & "alert(""フォーム番号の取得でエラーが発生した為、マスタ参照画面を呼び出すことはできません"");")
                stScript.AppendLine(vbTab & "}")
                stScript.AppendLine(vbTab)
                stScript.AppendLine(vbTab & "window.attachEvent(""onload"", mOpenMasterRefer);")
                If Not robjPage.ClientScript.IsStartupScriptRegistered("MasterScript") Then
                    robjPage.ClientScript.RegisterStartupScript(robjPage.GetType, "MasterScript", stScript.ToString, True)
                End If
            Catch ex2 As Exception
                Throw ex
            End Try
        End Try
    End Sub
    ''' <summary>検索項目の入力域チェック用スクリプトを登録</summary>
    Public Shared Sub mCreateSearchCheckScript(ByRef robjPage As Page)
        ' Writes the client function mInputErrorCheck, which the search button calls. It walks
        ' every input on the page and acts only on text inputs whose advCheckType is "date" and
        ' whose checked is true. Such a value that filters down to nothing is cleared with an
        ' alert and stops the search; otherwise it is rewritten by mExchangeDateMMDD.
        Dim stScript As New StringBuilder
        Try
            stScript.AppendLine(vbTab & "//検索項目の入力域チェック")
            stScript.AppendLine(vbTab & "function mInputErrorCheck()")
            stScript.AppendLine(vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & "var inputArray;")
            stScript.AppendLine(vbTab & vbTab & "inputArray = window.document.getElementsByTagName(""input"");")
            stScript.AppendLine(vbTab & vbTab & "if (inputArray.length == 0)")
            stScript.AppendLine(vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & "return false;")
            stScript.AppendLine(vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & "for(var intCnt = 0; inputArray.length -1 >= intCnt; intCnt++)")
            stScript.AppendLine(vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & "var input = inputArray[intCnt];")
            stScript.AppendLine(vbTab & vbTab & vbTab & "if(input.tagName.toUpperCase() == ""INPUT"")")
            stScript.AppendLine(vbTab & vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "if(input.type.toUpperCase() == ""TEXT"")")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & "if(input.advCheckType == ""date"")")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "if(input.checked == true)")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "var strData;")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "strData = mTrim(input.value);")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "strData = mGetFigureString(strData, 47, false);")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "if( mTrim(input.value) != "" && strData == "")")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "alert(WFS_STR_MSG_WRONGDATE);")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "input.value = """";")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "input.focus();")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "return false;")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "else")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "{")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "input.value = mExchangeDateMMDD(strData);")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & "}")
            stScript.AppendLine(vbTab & vbTab & "return true;")
            stScript.AppendLine(vbTab & "}")
            ' Registered only once per page, under the key "ErrorCheckScript".
            If Not robjPage.ClientScript.IsStartupScriptRegistered("ErrorCheckScript") Then
                robjPage.ClientScript.RegisterStartupScript(robjPage.GetType, "ErrorCheckScript", stScript.ToString, True)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>ドロップダウンリスト用のマスタ一覧を取得</summary>
    Public Function mGetDDLMasterList() As List(Of ListItem)
        ' Reads every row of the master, with no search conditions, into list items for a
        ' drop-down. Element 1 of paobjMasterItem supplies the text (DBNull becomes "") and
        ' element 0 supplies the value, both trimmed, so at least two items are required.
        Dim rlstRet As List(Of ListItem)
        Dim robjReader As IDataReader
        Dim objDataAccess As New clsAdvMasterDataAccess
        Dim stSQL As New StringBuilder
        rlstRet = New List(Of ListItem)
        Try
            stSQL.Append("Select ")
            stSQL.Append(String.Join(", ", mGetSelectColumnName(Me.paobjMasterItem)))
            stSQL.Append(" From ")
            stSQL.Append(IIf(String.IsNullOrEmpty(Me.pstrTableSchemaName), _
                                Me.pstrTableName, _
                                String.Format("{0}.{1}", _
                                    Me.pstrTableSchemaName, Me.pstrTableName)))
            Dim intCount As Integer
            ' Rows are sorted by pstrInitSort only when it passes mIsSafeSortColumn; otherwise
            ' they come in the order the database returns them.
            If Not String.IsNullOrEmpty(Me.pstrInitSort) AndAlso mIsSafeSortColumn(Me.pstrInitSort) Then
                stSQL.Append(" Order By " & mSQLChangeColumn(Me.pstrInitSort, Me.penumDBSoftware) & " " & IIf(Me.pblnInitSortASC, "ASC", "DESC"))
            End If
            objDataAccess.AdvMasterDataReaderOpen( _
                                    Me.pstrConnectionString, _
                                    stSQL.ToString, _
                                    -1)
            robjReader = objDataAccess.pobjReader
            intCount = 0
            Do While robjReader.Read
                If Not IsDBNull(robjReader(Me.paobjMasterItem(1).pstrColumnName)) Then
                    rlstRet.Add(New ListItem(Trim(robjReader(Me.paobjMasterItem(1).pstrColumnName).ToString)))
                Else
                    rlstRet.Add(New ListItem(""))
                End If
                ' intCount is the index of the item just added, since exactly one item is added
                ' per row.
                rlstRet(intCount).Value = Trim(robjReader(Me.paobjMasterItem(0).pstrColumnName).ToString)
                intCount += 1
            Loop
            objDataAccess.AdvMasterDataReaderClose()
        Catch ex As Exception
            '最後にデータリーダーを開いていた場合閉じる
            If Not objDataAccess Is Nothing Then
                objDataAccess.AdvMasterDataReaderClose()
            End If
            Throw ex
        End Try
        Return rlstRet
    End Function
#End Region

#Region "マスタ定義"
    'マスタ定義 
    ''' <summary>マスター定義(DBタイプ)</summary>
    Public Enum enumDBType
        ''' <summary>
        ''' Selects the connection-string format in mGetConnectString, the column quoting in
        ''' mSQLChangeColumn, and the choice of SUBSTR or Left for string-date searches.
        ''' </summary>
        SQLServer = 1
        DB2 = 2
        Oracle = 3
    End Enum
    ''' <summary>マスタテーブル情報</summary>
    Public Enum enumTableViewType
        Table = 1
        View = 2
    End Enum
    ''' <summary>マスター定義＆検索の項目情報</summary>
    Public Enum enumMasterItemType
        ''' <summary>
        ''' Key items feed the ADV_UNIQUE_ID radio attribute and the key lookup in
        ''' mGetMasterDisplayValue; Display items feed ADV_VALUE and the looked-up text. Other and
        ''' None add nothing to the radio.
        ''' </summary>
        Key = 1
        Display = 2
        Other = 3
        None = 4
    End Enum
    ''' <summary>マスター定義＆検索の項目加工方法情報</summary>
    Public Enum enumMasterItemDisplayType
        ''' <summary>
        ''' Output formats applied in mCreateHtmlTable. CommaDeliminated uses "##,##0.##" on numeric
        ''' text, the date members format the parsed date as their names show, with slashes and
        ''' colons, and None leaves the text unchanged.
        ''' </summary>
        None = 1
        CommaDeliminated = 2
        yyyyMMdd = 3
        yyyyMM = 4
        MMdd = 5
        yyyyMMddHHmmss = 6
    End Enum
    ''' <summary>マスター検索条件情報</summary>
    Public Enum enumMasterSearchCondition
        ''' <summary>
        ''' SearchAnd is the field default and the value that mSetSearchCondition restores on each
        ''' postback before reading the radio group.
        ''' </summary>
        SearchAnd = 1
        SearchOr = 2
    End Enum
    ''' <summary>マスター検索条件情報？(一致、あいまい、範囲)</summary>
    Public Enum enumMasterSearchOption
        ''' <summary>
        ''' Used both as a layout, which decides the inputs mGetSearchTable draws, and as the option
        ''' that picks the SQL. The string-date members compare the first eight characters of text
        ''' columns rather than real date values.
        ''' </summary>
        NotOption = 1
        VagueOption = 2
        RangeOption = 3
        StringDateNotOption = 4
        StringDateRangeOption = 5
    End Enum
    ''' <summary>マスター検索条件項目型</summary>
    Public Enum enumMasterSearchType
        ''' <summary>
        ''' Decides validation and binding: CharType binds text, NumberType checks Long and then
        ''' Double but binds the text, and DateType binds parsed dates, with exact dates widened to
        ''' a whole day.
        ''' </summary>
        CharType = 1
        NumberType = 2
        DateType = 3
    End Enum
    ''' <summary>データベース認証方法</summary>
    Public Enum enumRefDBAuthType
        ''' <summary>
        ''' AuthSQL has the value 0, so it is also the value of any enumRefDBAuthType that is left
        ''' unset.
        ''' </summary>
        AuthSQL = 0
        AuthWindows = 1
    End Enum

#End Region
#Region "DB定義"
    ''' <summary>マスタリスト表示時の名称</summary>
    Public Const ADV_STYLECLASS_TABLE_LIST As String = "list"
    ''' <summary>マスタ項目の表示時のラベルクラス：項目がなし = none</summary>
    Public Const ADV_STYLECLASS_TH_NONE As String = "none"
    ''' <summary>マスタ項目の表示時のラベルクラス：項目がTH = normal</summary>
    Public Const ADV_STYLECLASS_TH_NORMAL As String = "normal"
    ''' <summary>マスタリスト表示行：偶数行(class名)</summary>
    Public Const ADV_STYLECLASS_ROW_STRIPEODD As String = "stripe_odd"
    ''' <summary>マスタリスト表示行：奇数行(class名)</summary>
    Public Const ADV_STYLECLASS_ROW_STRIPEEVEN As String = "stripe_even"

    'userInputInterface
    ''' <summary>入力項目
    ''' <list type="bullet">
    ''' <term>文字型</term>
    ''' <term>数値型</term>
    ''' <term>日付型</term>
    ''' </list>
    ''' </summary>
    Public Const ADV_STYLECLASS_TEXTBOX_M As String = "wf_InputM"
    ''' <summary>
    ''' Date inputs get this class together with the focus-loss check and the calendar button;
    ''' NumberType inputs get the 150 class, and every other type gets the M class.
    ''' </summary>
    Public Const ADV_STYLECLASS_TEXTBOX_DATE As String = "wf_Input_date"
    Public Const ADV_STYLECLASS_TEXTBOX_150 As String = "wf_Input_150"

    ''' <summary>検索条件の選択ラジオボタン</summary>
    Public Const ADV_SEARCH_CONDITION_NAME As String = "rdoSearchCondition"
    ''' <summary>
    ''' These IDs and captions belong to the And/Or radios drawn by mGetSearchTable;
    ''' ADV_SEARCH_CONDITION_OR is also the value mSetSearchCondition looks for in the post.
    ''' </summary>
    Public Const ADV_SEARCH_CONDITION_AND As String = "rdoSearchAnd"
    Public Const ADV_SEARCH_CONDITION_OR As String = "rdoSearchOr"
    Public Const ADV_SEARCH_CONDITION_AND_TITLE As String = "And"
    Public Const ADV_SEARCH_CONDITION_OR_TITLE As String = "Or"
    ''' <summary>検索ボタン</summary>
    Public Const ADV_SEARCH_CONDITION_BUTTON_ID As String = "btnSearch"
#End Region

End Class
