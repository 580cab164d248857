' Maintains EDITOR_LAYOUT_REGIST, where one form number can own several layout-file rows
' distinguished by the Regain column; the fixed values this code writes are 0, 1 and 2.
' mCheckDataExist is the shared existence query that the writing methods run first to choose
' between INSERT and UPDATE. mCreateData upserts the instance's layout into both the 0 and 1 rows
' in one transaction. mCopyRegistLayoutFile copies the file name of row 1 into row 2. mInsertData
' and mUpdateLayoutData work on the row chosen by Regain, and mDeleteLayoutData removes every row
' of the form. Most writers take the form number from the FormNo field; mGetRegistLayoutFile and
' mCopyRegistLayoutFile take it as an argument instead.
Imports afCommon
Imports afCommon.AdvCommonDefine

Public Class clsAdvEditLayoutRegistData

#Region "レイアウト登録データクラス　定義"
    Protected mstrFormNo As String
    Protected mstrLayout As String
    ''' <summary>
    ''' Picks the row that mInsertData and mUpdateLayoutData touch. mCreateData and
    ''' mCopyRegistLayoutFile ignore it and use fixed values. It is 0 until set.
    ''' </summary>
    Protected mintRegain As Integer
#End Region

#Region "レイアウトファイル取得処理"
    ''' <summary>
    ''' レイアウトファイル取得処理
    ''' </summary>
    ''' <param name="rstrLayoutFile">レイアウトファイル名を保持</param>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mGetRegistLayoutFile(ByVal vstrFormNo As String, _
                                         ByVal vintType As Integer, _
                                ByRef rstrLayoutFile As String, _
                                ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mobjDr As IDataReader
        Dim mstrSQLStr As String
        Dim mstrDBTime As String
        mstrDBTime = ""

        ' Builds a literal query in which single quotes in vstrFormNo are doubled and vintType is
        ' appended as a number. For example, form A'B with type 1 yields EDITOR_REGIST_FormNum =
        ' 'A''B' And EDITOR_REGIST_Regain = 1.
        mstrSQLStr = "select EDITOR_REGIST_LayoutFile from EDITOR_LAYOUT_REGIST where " & _
                    "EDITOR_REGIST_FormNum = '" & Replace(vstrFormNo, "'", "''") & "' And EDITOR_REGIST_Regain = " & _
                    vintType.ToString

        'SQL実行(項目名指定)
        mblnRet = mobjADO.AdvDataReaderOpen(ADV_STR_DBCONNECT, _
                                          mstrSQLStr, _
                                          mstrDBTime, )

        If mblnRet = True Then
            mobjADO.AdvDataReaderGet(mobjDr)
            ' The result of Read becomes the return value. No matching row returns False with a
            ' not-found message and leaves rstrLayoutFile as the caller passed it. With several
            ' matches, only the first row's file name is returned.
            mblnRet = mobjDr.Read
            If mblnRet = True Then
                rstrLayoutFile = Trim(mobjDr("EDITOR_REGIST_LayoutFile"))
            Else
                mstrDBTime = "指定されたフォーム番号のレイアウトファイルは見つかりませんでした"
            End If
            mobjADO.AdvDataReaderClose()
        End If

        If mblnRet = False Then
            rstrError = mstrDBTime
        End If

        mGetRegistLayoutFile = mblnRet

    End Function

#End Region

#Region "レイアウトデータ作成処理(履歴用と実行用)"
    ''' <summary>
    ''' フォームレイアウト更新処理
    ''' </summary>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mCreateData(ByRef rstrError As String) As Boolean
        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mstrDBTime As String
        Dim mblnRecodeRead As Boolean
        Dim mblnHistoryRead As Boolean
        Dim mobjSB As System.Text.StringBuilder
        Dim mstrTran As String

        mstrDBTime = ""
        mblnRet = False
        mblnHistoryRead = False

        ' Both existence checks run before the transaction opens. The second check is skipped if
        ' the first fails, and mblnHistoryRead then stays False.
        mblnRet = mCheckDataExist(mblnRecodeRead, mstrDBTime, mstrFormNo, 0)
        If mblnRet = True Then
            mblnRet = mCheckDataExist(mblnHistoryRead, mstrDBTime, mstrFormNo, 1)
        End If
        If mblnRet = True Then
            mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)
            If mblnRet = True Then
                ' Row 0 is written first, and row 1 only if that write succeeded. Both writes
                ' share one transaction, so a failure in either rolls back the pair.
                If mblnRecodeRead = True Then
                    'UPDATE文を作成
                    mobjSB = New System.Text.StringBuilder
                    mobjSB.Append("Update EDITOR_LAYOUT_REGIST Set ")
                    mobjSB.Append("EDITOR_REGIST_LayoutFile = @Layout")
                    mobjSB.Append(" Where EDITOR_REGIST_FormNum = @FormNo")
                    mobjSB.Append(" And EDITOR_REGIST_Regain = 0")

                    mobjADO.ParameterAdd("@Layout", mstrLayout)
                    mobjADO.ParameterAdd("@FormNo", mstrFormNo)

                    'SQL実行
                    mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                      mobjSB.ToString, _
                                                      "EDITOR_LAYOUT_REGIST", _
                                                        mstrDBTime, ADV_INT_PROVIDER)
                Else
                    'INSERT文を作成
                    mobjSB = New System.Text.StringBuilder
                    mobjSB.Append("insert into EDITOR_LAYOUT_REGIST (")
                    mobjSB.Append("EDITOR_REGIST_FormNum,")
                    mobjSB.Append("EDITOR_REGIST_Regain,")
                    mobjSB.Append("EDITOR_REGIST_LayoutFile")
                    mobjSB.Append(") values(")
                    mobjSB.Append("@FormNo,")
                    mobjSB.Append("0,")
                    mobjSB.Append("@Layout)")

                    mobjADO.ParameterAdd("@FormNo", mstrFormNo)
                    mobjADO.ParameterAdd("@Layout", mstrLayout)

                    'SQL実行
                    mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                          mobjSB.ToString, _
                                                          "EDITOR_LAYOUT_REGIST", _
                                                          mstrDBTime, ADV_INT_PROVIDER)
                End If
                If mblnRet = True Then
                    ' Row 1 receives the same mstrLayout as row 0, so after a successful call both
                    ' rows name the same layout file.
                    If mblnHistoryRead = True Then
                        'UPDATE文を作成
                        mobjSB = New System.Text.StringBuilder
                        mobjSB.Append("Update EDITOR_LAYOUT_REGIST Set ")
                        mobjSB.Append("EDITOR_REGIST_LayoutFile = @Layout")
                        mobjSB.Append(" Where EDITOR_REGIST_FormNum = @FormNo")
                        mobjSB.Append(" And EDITOR_REGIST_Regain = 1")

                        mobjADO.ParameterAdd("@Layout", mstrLayout)
                        mobjADO.ParameterAdd("@FormNo", mstrFormNo)

                        'SQL実行
                        mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                          mobjSB.ToString, _
                                                          "EDITOR_LAYOUT_REGIST", _
                                                          mstrDBTime, ADV_INT_PROVIDER)
                    Else
                        'INSERT文を作成
                        mobjSB = New System.Text.StringBuilder
                        mobjSB.Append("insert into EDITOR_LAYOUT_REGIST (")
                        mobjSB.Append("EDITOR_REGIST_FormNum,")
                        mobjSB.Append("EDITOR_REGIST_Regain,")
                        mobjSB.Append("EDITOR_REGIST_LayoutFile")
                        mobjSB.Append(") values(")
                        mobjSB.Append("@FormNo,")
                        mobjSB.Append("1,")
                        mobjSB.Append("@Layout)")

                        mobjADO.ParameterAdd("@FormNo", mstrFormNo)
                        mobjADO.ParameterAdd("@Layout", mstrLayout)

                        'SQL実行
                        mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                              mobjSB.ToString, _
                                                              "EDITOR_LAYOUT_REGIST", _
                                                              mstrDBTime, ADV_INT_PROVIDER)
                    End If

                End If
            End If

            ' The commit happens only when every step above succeeded. Otherwise the transaction
            ' is rolled back, and the data layer's message is returned through rstrError.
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

        mCreateData = mblnRet

    End Function
#End Region

#Region "登録レイアウトファイルコピー処理"
    ''' <summary>
    ''' 登録レイアウトファイルコピー処理
    ''' </summary>
    ''' <param name="vstrFormNo">フォーム番号</param>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mCopyRegistLayoutFile(ByVal vstrFormNo As String, _
                                ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mobjDr As IDataReader
        Dim mstrSQLStr As String
        Dim mstrDBTime As String
        Dim mstrLayout As String
        Dim mobjSB As System.Text.StringBuilder
        Dim mblnRecodeRead As Boolean
        Dim mstrTran As String

        mstrDBTime = ""
        mstrLayout = Nothing

        ' Row 1 of the given form is the source. Its file name is written into row 2 further down.
        mstrSQLStr = "select EDITOR_REGIST_LayoutFile from EDITOR_LAYOUT_REGIST where " & _
                    "EDITOR_REGIST_FormNum = '" & Replace(vstrFormNo, "'", "''") & "' And EDITOR_REGIST_Regain = 1"

        'SQL実行(項目名指定)
        mblnRet = mobjADO.AdvDataReaderOpen(ADV_STR_DBCONNECT, _
                                          mstrSQLStr, _
                                          mstrDBTime, )

        If mblnRet = True Then
            mobjADO.AdvDataReaderGet(mobjDr)
            mblnRet = mobjDr.Read
            If mblnRet = True Then
                mstrLayout = Trim(mobjDr("EDITOR_REGIST_LayoutFile"))
            Else
                ' When row 1 is missing, the reader is closed and the method returns at once with
                ' a not-found message in rstrError, before any transaction is opened. mstrDBTime
                ' is not used for this case.
                mobjADO.AdvDataReaderClose()
                rstrError = "指定されたフォーム番号のレイアウトファイルは見つかりませんでした"
                Return False
            End If
            mobjADO.AdvDataReaderClose()

            mblnRecodeRead = False

            'ファイルコピーをマークしたデータの有無をチェック
            mblnRet = mCheckDataExist(mblnRecodeRead, mstrDBTime, vstrFormNo, 2)
            mobjSB = New System.Text.StringBuilder
            ' Whether row 2 already exists decides between INSERT and UPDATE. Every lookup and
            ' write here uses vstrFormNo, so this method does not depend on the FormNo field.
            If mblnRet = True Then
                mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)
                If mblnRet = True Then

                    ' No row 2 yet, so one is created carrying the file name read from row 1. The
                    ' branch below overwrites an existing row 2 instead.
                    If mblnRecodeRead = False Then
                        'INSERT文を作成
                        mobjSB = New System.Text.StringBuilder
                        mobjSB.Append("insert into EDITOR_LAYOUT_REGIST (")
                        mobjSB.Append("EDITOR_REGIST_FormNum,")
                        mobjSB.Append("EDITOR_REGIST_Regain,")
                        mobjSB.Append("EDITOR_REGIST_LayoutFile")
                        mobjSB.Append(") values(")
                        mobjSB.Append("@FormNo,")
                        mobjSB.Append("2,")
                        mobjSB.Append("@Layout)")

                        mobjADO.ParameterAdd("@FormNo", vstrFormNo)
                        mobjADO.ParameterAdd("@Layout", mstrLayout)

                        'SQL実行
                        mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                          mobjSB.ToString, _
                                                          "EDITOR_LAYOUT_REGIST", _
                                                          mstrDBTime, ADV_INT_PROVIDER)

                    Else
                        'UPDATE文を作成
                        mobjSB = New Text.StringBuilder
                        mobjSB.Append("Update EDITOR_LAYOUT_REGIST Set ")
                        mobjSB.Append("EDITOR_REGIST_LayoutFile = @Layout")
                        mobjSB.Append(" Where EDITOR_REGIST_FormNum = @FormNo")
                        mobjSB.Append(" And EDITOR_REGIST_Regain = 2")

                        mobjADO.ParameterAdd("@Layout", mstrLayout)
                        mobjADO.ParameterAdd("@FormNo", vstrFormNo)

                        'SQL実行
                        mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                          mobjSB.ToString, _
                                                          "EDITOR_LAYOUT_REGIST", _
                                                          mstrDBTime, ADV_INT_PROVIDER)
                    End If
                End If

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

        Return mblnRet

    End Function

#End Region

#Region "レイアウトデータ作成処理"
    ''' <summary>
    ''' フォームレイアウト更新処理
    ''' </summary>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mInsertData(ByRef rstrError As String) As Boolean
        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mstrDBTime As String
        Dim mblnRecodeRead As Boolean
        Dim mobjSB As System.Text.StringBuilder
        Dim mstrTran As String

        mstrDBTime = ""
        mblnRet = False

        ' Follows the same upsert pattern as mCreateData, but for the single row given by
        ' mintRegain. mCheckDataExist with that value decides INSERT versus UPDATE. Calling it
        ' twice with the same FormNo and Regain therefore updates rather than duplicates.
        mblnRet = mCheckDataExist(mblnRecodeRead, mstrDBTime, mstrFormNo, mintRegain)
        If mblnRet = True Then
            mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)
            If mblnRet = True Then
                mobjSB = New System.Text.StringBuilder
                If mblnRecodeRead = False Then
                    'INSERT文を作成
                    mobjSB.Append("insert into EDITOR_LAYOUT_REGIST (")
                    mobjSB.Append("EDITOR_REGIST_FormNum,")
                    mobjSB.Append("EDITOR_REGIST_Regain,")
                    mobjSB.Append("EDITOR_REGIST_LayoutFile")
                    mobjSB.Append(") values(")
                    mobjSB.Append("@FormNo,")
                    mobjSB.Append("@Regain,")
                    mobjSB.Append("@Layout)")

                    mobjADO.ParameterAdd("@FormNo", mstrFormNo)
                    ' Here Regain is bound as a parameter, while the other writers embed the
                    ' literal 0, 1 or 2 in the SQL text.
                    mobjADO.ParameterAdd("@Regain", mintRegain)
                    mobjADO.ParameterAdd("@Layout", mstrLayout)

                    'SQL実行
                    mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                          mobjSB.ToString, _
                                                          "EDITOR_LAYOUT_REGIST", _
                                                          mstrDBTime, ADV_INT_PROVIDER)
                Else
                    'UPDATE文を作成
                    mobjSB.Append("Update EDITOR_LAYOUT_REGIST Set ")
                    mobjSB.Append("EDITOR_REGIST_LayoutFile = @Layout")
                    mobjSB.Append(" Where EDITOR_REGIST_FormNum = @FormNo")
                    mobjSB.Append(" And EDITOR_REGIST_Regain = @Regain")

                    mobjADO.ParameterAdd("@Layout", mstrLayout)
                    mobjADO.ParameterAdd("@FormNo", mstrFormNo)
                    mobjADO.ParameterAdd("@Regain", mintRegain)

                    'SQL実行
                    mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                      mobjSB.ToString, _
                                                      "EDITOR_LAYOUT_REGIST", _
                                                      mstrDBTime, ADV_INT_PROVIDER
                                                          )
                End If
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

        mInsertData = mblnRet

    End Function
#End Region

#Region "フォームオブジェクト更新処理"
    ''' <summary>
    ''' フォームオブジェクト更新処理
    ''' </summary>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mUpdateLayoutData(ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mstrDBTime As String
        Dim mobjSB As New System.Text.StringBuilder
        Dim mstrTran As String

        mstrDBTime = ""
        mblnRet = False

        mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)
        If mblnRet = True Then

            'sql文作成
            mobjSB.Append("Update EDITOR_LAYOUT_REGIST SET ")
            mobjSB.Append("EDITOR_REGIST_LayoutFile = @Layout ")
            mobjSB.Append("Where EDITOR_REGIST_FormNum = @FormNo And EDITOR_REGIST_Regain")
            mobjSB.Append(" = @Regain")

            mobjADO.ParameterAdd("@Layout", mstrLayout)
            mobjADO.ParameterAdd("@FormNo", mstrFormNo)
            mobjADO.ParameterAdd("@Regain", mintRegain)

            'SQL実行
            mblnRet = mobjADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, _
                                                  mobjSB.ToString,
                                                  "EDITOR_LAYOUT_REGIST", mstrDBTime, ADV_INT_PROVIDER)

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

        mUpdateLayoutData = mblnRet
    End Function
#End Region

#Region "フォームデータ削除処理"
    ''' <summary>
    ''' フォームデータ削除処理
    ''' </summary>
    ''' <param name="rstrError">エラーが発生した場合のエラーメッセージ</param>
    ''' <returns>正常処理時、True</returns>
    Public Function mDeleteLayoutData(ByRef rstrError As String) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mstrDBTime As String
        Dim mstrSQLStr As String
        Dim mstrTran As String

        mstrDBTime = ""
        mblnRet = False

        mblnRet = mobjADO.AdvBeginTrans(ADV_STR_DBCONNECT, mstrDBTime)

        ' Deletes every Regain row for the form, not only the one Regain points at. Quotes are
        ' doubled, as in the other literal queries.
        If mblnRet = True Then
            'SQL文の作成(データ削除処理)
            'delete文
            mstrSQLStr = "Delete From EDITOR_LAYOUT_REGIST Where " & _
                            "EDITOR_REGIST_FormNum = '" & _
                            Replace(mstrFormNo, "'", "''") & "' "

            'SQL実行
            mblnRet = mobjADO.AdvTransDataSetOpen(mstrSQLStr, _
                                             "EDITOR_LAYOUT_REGIST", _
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

        mDeleteLayoutData = mblnRet

    End Function

#End Region

#Region "データの存在:チェック"
    ''' <summary>
    ''' データの存在チェックを行う
    ''' </summary>
    Public Function mCheckDataExist(ByRef rblnRecodeRead As Boolean, _
                                    ByRef rstrErrorMessage As String, _
                                    ByVal vstrFormNo As String, _
                                    ByVal vintRegain As Integer?) As Boolean

        Dim mblnRet As Boolean
        Dim mobjADO As New AdvDataAccess
        Dim mobjDr As IDataReader
        Dim mobjSB As New System.Text.StringBuilder

        ' rblnRecodeRead starts False, so a failed query also reports "no row". The returned value
        ' comes from the reader open, not from this initial True.
        mblnRet = True
        rblnRecodeRead = False

        '------------------------------
        'レイアウト登録データチェック
        '------------------------------
        mobjSB.Append("select EDITOR_REGIST_FormNum from EDITOR_LAYOUT_REGIST where EDITOR_REGIST_FormNum = '" & Replace(vstrFormNo, "'", "''") & "'")
        ' Passing Nothing drops the Regain filter, so a row of any Regain counts. For example,
        ' vintRegain = 2 appends "And EDITOR_REGIST_Regain = 2".
        If vintRegain.HasValue Then
            mobjSB.Append(" And EDITOR_REGIST_Regain = " & vintRegain.ToString)
        End If

        ' rstrErrorMessage is handed straight to the data layer, so callers receive the failure
        ' text in their own message variable. mCreateData and the other callers pass the variable
        ' they later copy into rstrError.
        mblnRet = mobjADO.AdvDataReaderOpen(ADV_STR_DBCONNECT, _
                                          mobjSB.ToString, _
                                          rstrErrorMessage)

        If mblnRet = True Then
            mobjADO.AdvDataReaderGet(mobjDr)
            ' True when at least one row matches. Only one Read is done, so the count of matches
            ' is never known.
            rblnRecodeRead = mobjDr.Read
            mobjADO.AdvDataReaderClose()
        End If

        Return mblnRet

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
    ''' <summary>
    ''' This is the file name that mCreateData, mInsertData and mUpdateLayoutData store.
    ''' mCopyRegistLayoutFile ignores it and uses the value it reads from row 1.
    ''' </summary>
    Public Property LayoutFile() As String
        Get
            Return mstrLayout
        End Get
        Set(ByVal value As String)
            mstrLayout = value
        End Set
    End Property
    Public Property Regain() As Integer
        Get
            Return mintRegain
        End Get
        Set(ByVal value As Integer)
            mintRegain = value
        End Set
    End Property
#End Region

End Class
