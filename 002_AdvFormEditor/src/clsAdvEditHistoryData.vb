' Reads and writes the editor history table EDITOR_HISTORY_DATA, which is keyed by form number.
' mGetFormRegistHistory joins the history rows with FORM_MST and returns them as clsAdvGeneHistory
' objects in registration-date order. mRegistFormData inserts the row for the form held in the
' instance fields, or updates it when the stored date is older. mDeleteFormData removes that
' form's rows. The write and delete methods read the fields rather than arguments, so callers set
' FormNo, Table, Aspx and RegDate first. Each method opens its own AdvDataAccess, returns a
' Boolean and, on failure, copies into rstrError the text the data layer left in its local message
' variable.
Imports afCommon
Imports afCommon.AdvCommonDefine


Public Class clsAdvEditHistoryData

#Region "メンバー定義"

    '登録履歴データクラス -- Start
    Protected mstrFormNo As String
    Protected mstrFormName As String
    Protected mstrTable As String
    Protected mstrAspx As String
    ''' <summary>
    ''' Registration date kept as text. mRegistFormData passes it to Date.Parse, so it must be a
    ''' parseable date whenever that method is called.
    ''' </summary>
    Protected mstrRegDate As String
    '登録履歴データクラス -- End

#End Region

#Region "登録履歴リスト取得処理"

    ''' <summary>
    ''' 登録履歴リスト取得処理
    ''' </summary>
    ''' <param name="robjRegistList">取得した登録履歴リスト(clsAdvEditHistoryData)</param>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mGetFormRegistHistory(ByRef robjRegistList As ArrayList, _
                                ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mobjDr As IDataReader
        Dim mstrSQLStr As String
        Dim mstrDBTime As String
        Dim mstrRegDate As String

        mstrDBTime = ""
        'リストの初期化
        robjRegistList = Nothing
        ' The caller's list is replaced with a new empty one before the query runs, so a failed
        ' query hands back an empty list rather than the caller's old contents.
        robjRegistList = New ArrayList

        ' This is an inner join on form number, so history rows whose number has no FORM_MST row
        ' are left out of the result.
        mstrSQLStr = "select EDITOR_HISTORY_FormNo, EDITOR_HISTORY_Table, " & _
                     "EDITOR_HISTORY_FileName, EDITOR_HISTORY_RegDate, FORM_FormNum, FORM_FormName " & _
                     "from EDITOR_HISTORY_DATA, FORM_MST Where EDITOR_HISTORY_FormNo = FORM_FormNum " & _
                     "Order By EDITOR_HISTORY_RegDate ASC"


        'SQL実行(項目名指定)
        mblnRet = mobjADO.AdvDataReaderOpen(ADV_STR_DBCONNECT, _
                                          mstrSQLStr, _
                                          mstrDBTime)

        If mblnRet = True Then
            mobjADO.AdvDataReaderGet(mobjDr)
            Dim mobjRegis As clsAdvGeneHistory
            ' Each row becomes one clsAdvGeneHistory. A NULL column leaves that property unset
            ' instead of failing on the string conversion.
            Do Until mobjDr.Read = False
                mobjRegis = New clsAdvGeneHistory
                If Not IsDBNull(mobjDr("EDITOR_HISTORY_FormNo")) Then
                    mobjRegis.pstrFormNo = Trim(mobjDr("EDITOR_HISTORY_FormNo"))
                End If
                If Not IsDBNull(mobjDr("FORM_FormName")) Then
                    mobjRegis.pstrFormName = Trim(mobjDr("FORM_FormName"))
                End If
                If Not IsDBNull(mobjDr("EDITOR_HISTORY_Table")) Then
                    mobjRegis.pstrTable = Trim(mobjDr("EDITOR_HISTORY_Table"))
                End If
                If Not IsDBNull(mobjDr("EDITOR_HISTORY_FileName")) Then
                    mobjRegis.pstrFileName = Trim(mobjDr("EDITOR_HISTORY_FileName"))
                End If
                If Not IsDBNull(mobjDr("EDITOR_HISTORY_RegDate")) Then
                    mstrRegDate = Trim(mobjDr("EDITOR_HISTORY_RegDate")).ToString
                    ' For CASTEMMA and SQLSERVER the text is shortened by three units as counted
                    ' by mLenB; for example, a value mLenB measures at 19 keeps its first 16. For
                    ' FUSION it is first parsed and re-formatted with Date.ToString, so the cut
                    ' applies to that culture-formatted text. For any other database type
                    ' pstrRegDate stays unset.
                    Select Case ADV_INT_DBTYPE
                        Case enumDBType.CASTEMMA, enumDBType.SQLSERVER
                            mobjRegis.pstrRegDate = mLeftB(mstrRegDate, mLenB(mstrRegDate) - 3)
                        Case enumDBType.FUSION
                            mobjRegis.pstrRegDate = mLeftB(Date.Parse(mstrRegDate).ToString, mLenB(Date.Parse(mstrRegDate).ToString) - 3)
                    End Select

                End If
                robjRegistList.Add(mobjRegis)

            Loop
            mobjADO.AdvDataReaderClose()

            ' The SQL already orders by the date column. Only FUSION re-sorts in memory by the
            ' parsed date, and entries with no date sort first as Date.MinValue.
            Select Case ADV_INT_DBTYPE
                Case enumDBType.CASTEMMA, enumDBType.SQLSERVER
                Case enumDBType.FUSION
                    ' OrderBy is deferred and keeps a reference to the original list, so replacing
                    ' robjRegistList on the next two lines does not empty the source. The items
                    ' are pulled out during the For Each. p is typed Object, so pstrRegDate is
                    ' resolved late-bound on each element.
                    Dim objItems As Object = robjRegistList.Cast(Of Object).OrderBy(Function(p) If(p.pstrRegDate Is Nothing, Date.MinValue, Date.Parse(CStr(p.pstrRegDate))))
                    robjRegistList = Nothing
                    robjRegistList = New ArrayList
                    For Each tmpObj As Object In objItems
                        robjRegistList.Add(tmpObj)
                    Next
            End Select
        End If


        ' rstrError is written only on failure, from the text the data layer put into mstrDBTime.
        ' On success the caller's value is left untouched.
        If mblnRet = False Then
            rstrError = mstrDBTime
        End If

        mGetFormRegistHistory = mblnRet

    End Function

#End Region

#Region "フォームオブジェクト登録処理"
    ''' <summary>
    ''' フォームオブジェクト更新処理
    ''' </summary>
    ''' <param name="rblnInsert">追加の有無を返す</param>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mRegistFormData(ByRef rblnInsert As Boolean, _
                                    ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mobjDr As IDataReader
        Dim mstrDBTime As String
        Dim mblnRecodeRead As Boolean
        Dim mobjSB As New System.Text.StringBuilder
        Dim mstrTran As String
        Dim mdtmRegDate As Date

        mstrDBTime = ""
        mblnRet = False
        rblnInsert = False

        'SQL文の作成(フォームオブジェクト更新処理)
        '------------------------------
        '履歴日付データのチェック
        '------------------------------
        mobjSB.Append("select EDITOR_HISTORY_FormNo, EDITOR_HISTORY_Table, " & _
                      "EDITOR_HISTORY_FileName, EDITOR_HISTORY_RegDate from EDITOR_HISTORY_DATA " & _
                      "Where EDITOR_HISTORY_FormNo = @FormHistoryNum")
        ' Only the first matching row is read below, so the date check treats the form as having a
        ' single history row.
        mobjADO.ParameterAdd("@FormHistoryNum", mstrFormNo)

        mblnRet = mobjADO.AdvParamDataReaderOpen(ADV_STR_DBCONNECT, _
                                          mobjSB.ToString, mstrDBTime, ADV_INT_PROVIDER)


        If mblnRet = True Then
            mobjADO.AdvDataReaderGet(mobjDr)
            mblnRecodeRead = mobjDr.Read
            If mblnRecodeRead = True Then
                ' If the stored value is not a date, mdtmRegDate keeps its default Date.MinValue.
                ' Any new date then counts as later, and the row gets updated.
                If IsDate(Trim(mobjDr("EDITOR_HISTORY_RegDate"))) = True Then
                    mdtmRegDate = Date.Parse(Trim(mobjDr("EDITOR_HISTORY_RegDate")))
                End If
            End If
            ' The reader is closed before the transaction is opened on the same access object.
            mobjADO.AdvDataReaderClose()

            mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)
            If mblnRet = True Then
                ' VB's Or and And evaluate both sides, so Date.Parse(mstrRegDate) runs even when
                ' no row was found, and it throws if RegDate is not a date. An existing row is
                ' rewritten only when its stored date is earlier than the new one. An equal or
                ' later date leaves it unchanged.
                If mblnRecodeRead = False Or (mblnRecodeRead = True And _
                                              mdtmRegDate < Date.Parse(mstrRegDate)) Then
                    If mblnRecodeRead = True Then
                        'UPDATE文を作成
                        mobjSB = New System.Text.StringBuilder
                        mobjSB.Append("Update EDITOR_HISTORY_DATA Set ")
                        mobjSB.Append("EDITOR_HISTORY_FormNo = @FormNo,")
                        mobjSB.Append("EDITOR_HISTORY_Table = @TableName,")
                        mobjSB.Append("EDITOR_HISTORY_FileName = @AspxName,")
                        mobjSB.Append("EDITOR_HISTORY_RegDate = @RegDate ")
                        mobjSB.Append("Where EDITOR_HISTORY_FormNo = @FormNoWhere ")
                        ' Repeats the earlier-than test inside the SQL, comparing against the new
                        ' date formatted to minutes, so only a row older than the new date
                        ' changes.
                        mobjSB.Append("And EDITOR_HISTORY_RegDate < @RegDateWhere ")

                        mobjADO.ParameterAdd("@FormNo", mstrFormNo)
                        mobjADO.ParameterAdd("@TableName", mstrTable)
                        mobjADO.ParameterAdd("@AspxName", mstrAspx)
                        ' The update stores the date as "yyyy/MM/dd HH:mm", which drops seconds.
                        ' The insert branch below passes mstrRegDate through unchanged.
                        mobjADO.ParameterAdd("@RegDate", Date.Parse(mstrRegDate).ToString("yyyy/MM/dd HH:mm"))
                        mobjADO.ParameterAdd("@FormNoWhere", mstrFormNo)
                        mobjADO.ParameterAdd("@RegDateWhere", Date.Parse(mstrRegDate).ToString("yyyy/MM/dd HH:mm"))

                        'SQL実行
                        mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, mobjSB.ToString, _
                                                          "EDITOR_HISTORY_DATA", mstrDBTime)

                    Else
                        '履歴データを作成
                        'INSERT文を作成
                        mobjSB = New System.Text.StringBuilder
                        mobjSB.Append("insert into EDITOR_HISTORY_DATA (")
                        mobjSB.Append("EDITOR_HISTORY_FormNo,")
                        mobjSB.Append("EDITOR_HISTORY_Table,")
                        mobjSB.Append("EDITOR_HISTORY_FileName,")
                        mobjSB.Append("EDITOR_HISTORY_RegDate")
                        mobjSB.Append(") values(")
                        mobjSB.Append("@FormNo,")
                        mobjSB.Append("@TableName,")
                        mobjSB.Append("@AspxName,")
                        mobjSB.Append("@RegDate)")

                        mobjADO.ParameterAdd("@FormNo", mstrFormNo)
                        mobjADO.ParameterAdd("@TableName", mstrTable)
                        mobjADO.ParameterAdd("@AspxName", mstrAspx)
                        mobjADO.ParameterAdd("@RegDate", mstrRegDate)

                        'SQL実行
                        mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, mobjSB.ToString, _
                                                          "EDITOR_HISTORY_DATA", mstrDBTime)
                        ' Only the insert branch sets rblnInsert to True, and it does so without
                        ' looking at the insert's result, so read it together with the return
                        ' value.
                        rblnInsert = True

                    End If
                End If
                ' When the existing row is as new or newer, neither statement runs. mblnRet still
                ' holds True from AdvBeginTrans, so the empty transaction is committed and the
                ' function succeeds with rblnInsert False.
                If mblnRet = True Then
                    mblnRet = mobjADO.AdvCommitTrans(mstrDBTime)
                Else
                    mobjADO.AdvRollbackTrans(mstrTran)
                End If
                mobjADO.AdvTransClose()
            End If
        End If

        If mblnRet = False Then
            rstrError = mstrDBTime
        End If

        mRegistFormData = mblnRet

    End Function
#End Region

#Region "フォームデータ削除処理"
    ''' <summary>
    ''' フォームデータ削除処理
    ''' </summary>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mDeleteFormData(ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mstrDBTime As String
        Dim mstrSQLStr As String
        Dim mstrTran As String

        mstrDBTime = ""
        mblnRet = False

        mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)

        ' Deletes every history row for mstrFormNo inside a transaction. Single quotes in the
        ' number are doubled so the literal stays well formed; for example, A'B becomes 'A''B'.
        If mblnRet = True Then
            'SQL文の作成(データ削除処理)
            'delete文
            mstrSQLStr = "Delete From EDITOR_HISTORY_DATA Where EDITOR_HISTORY_FormNo = '" & _
                            Replace(mstrFormNo, "'", "''") & "'"

            'SQL実行
            mblnRet = mobjADO.AdvTransDataSetOpen(mstrSQLStr, _
                                            "EDITOR_HISTORY_DATA", _
                                            mstrDBTime, )
            If mblnRet = True Then
                mblnRet = mobjADO.AdvCommitTrans(mstrDBTime)
            Else
                mobjADO.AdvRollbackTrans(mstrTran)
            End If

            mobjADO.AdvTransClose()
        End If

        If mblnRet = False Then
            rstrError = mstrDBTime
        End If

        mDeleteFormData = mblnRet

    End Function

#End Region

#Region "プロパティ"
    Public Property FormNo() As String
        Get
            Return mstrFormNo
        End Get
        Set(ByVal value As String)
            mstrFormNo = value
        End Set
    End Property
    Public Property FormName() As String
        Get
            Return mstrFormName
        End Get
        Set(ByVal value As String)
            mstrFormName = value
        End Set
    End Property
    Public Property Table() As String
        Get
            Return mstrTable
        End Get
        Set(ByVal value As String)
            mstrTable = value
        End Set
    End Property
    Public Property Aspx() As String
        Get
            Return mstrAspx
        End Get
        Set(ByVal value As String)
            mstrAspx = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as text. Both the date comparison and the UPDATE parameters in mRegistFormData parse it
    ''' with Date.Parse.
    ''' </summary>
    Public Property RegDate() As String
        Get
            Return mstrRegDate
        End Get
        Set(ByVal value As String)
            mstrRegDate = value
        End Set
    End Property
#End Region

End Class
