' Saves an edited form definition to the database inside one transaction. The FORM_MST row is
' updated from the object's fields. Unless only the form is requested, the form's route rows,
' usage-range rows and publication rows are deleted and rebuilt. mUpdateData opens the
' transaction, runs the steps in a fixed order and then commits or rolls back. The three private
' insert helpers receive the same data access object, so their statements join that transaction
' and read the form number from mstrFormID. Text taken from fields passes through mEscapeSql
' before it is placed in SQL.
Option Strict Off
Option Explicit On 

Imports afCommon

''' <summary>
''' Takes its field values from clsAdvFormDataEdit and adds only the code that writes them back to
''' the database.
''' </summary>
Public Class clsAdvEditorFormDataEdit
    Inherits clsAdvFormDataEdit

    'SQL文字列値のエスケープ
    Private Function mEscapeSql(ByVal vstrValue As String) As String
        ' Doubles each single quote so the value can sit inside a quoted SQL literal: O'Neil
        ' becomes O''Neil, which SQL reads back as one quote. No other character is changed.
        ' Numeric fields are appended unquoted with ToString and are never passed through here.
        Return Replace(vstrValue, "'", "''")
    End Function

    'データを更新するファンクション
    Public Function mUpdateData(ByRef rstrError As String, Optional ByVal vstrFormID As String = "", Optional ByVal vblnFormOnly As Boolean = False) As Boolean

        ' Returns True only when every statement it runs and the final commit succeed. On failure,
        ' the message from the failing step is copied into rstrError. On success rstrError is left
        ' as the caller passed it.
        Dim objDataAccess As New AdvDataAccess '汎用SQL実行クラス
        Dim blnRet As Boolean
        Dim strSQL As String
        Dim strFormID As String
        Dim strERRID As String
        Dim strError As String

        ' An empty vstrFormID falls back to the form number already held by the object. The chosen
        ' number becomes the object's, so every statement below uses it.
        If vstrFormID = "" Then
            strFormID = mstrFormID
        Else
            strFormID = vstrFormID
        End If
        ' The helpers take the form number from mstrFormID rather than from a parameter, so this
        ' assignment must come before any of them runs.
        mstrFormID = strFormID

        ' With no form number at all, no transaction is opened and nothing is written. The fixed
        ' message set in the Else branch is returned through rstrError.
        If strFormID <> "" Then

            ' If the transaction cannot be started, every later step is skipped and neither
            ' rollback nor close is called. The error text from AdvBeginTrans reaches the caller
            ' through strERRID.
            blnRet = objDataAccess.AdvBeginTrans(ADV_STR_DBCONNECT, strERRID)

            If blnRet = True Then
                'フォームマスタ更新
                strSQL = "update FORM_MST set "
                ' Builds one UPDATE statement. Text columns are wrapped in quotes and escaped. The
                ' msht values are appended bare, so they must stay numeric. Every fragment ends
                ' with a comma except the FORM_SaveFlg one, so a new column added after it needs
                ' its own separator.
                strSQL = strSQL & "FORM_FormName = '" & mEscapeSql(mstrFormName) & "' , "                   'フォーム名
                strSQL = strSQL & "FORM_FormType = " & mshtFormType.ToString & ", "             'フォームタイプ
                strSQL = strSQL & "FORM_ASPFolder = '" & mEscapeSql(mstrASPFolder) & "' , "                 '格納フォルダ
                strSQL = strSQL & "FORM_ApprovalASP = '" & mEscapeSql(mstrApprovalASP) & "' , "             '決裁処理ファイル名
                strSQL = strSQL & "FORM_EntryASP = '" & mEscapeSql(mstrEntryASP) & "' , "                   '登録処理ファイル名
                strSQL = strSQL & "FORM_PriorityFlg = " & mshtPriorityFlg.ToString & ", "      '優先ルートフラグ
                strSQL = strSQL & "FORM_FixedDateFlg = " & mshtFixDateFlg.ToString & ", "      '期日固定フラグ
                strSQL = strSQL & "FORM_FixedDate1 = " & mshtFixDate1.ToString & ", "          '期日固定１
                strSQL = strSQL & "FORM_FixedDate2 = " & mshtFixDate2.ToString & ", "          '期日固定２
                strSQL = strSQL & "FORM_ContApply = " & mshtContApply.ToString & ", "           '２重起票
                strSQL = strSQL & "FORM_UsrValInfo = '" & mEscapeSql(mstrUsrValInfo) & "' , "               'ユーザー値
                strSQL = strSQL & "FORM_ValidStart = '" & mEscapeSql(mstrValidStart) & "' , "               '有効開始日
                strSQL = strSQL & "FORM_ValidEnd = '" & mEscapeSql(mstrValidEnd) & "' , "                   '有効終了日
                strSQL = strSQL & "FORM_Notes = '" & mEscapeSql(mstrNote) & "' , "                          '備考
                strSQL = strSQL & "FORM_TitleNo = " & mshtTitleID.ToString & ", "               'タイトル番号
                strSQL = strSQL & "FORM_DBType = " & mshtDataBaseType.ToString & ", "           'データベースタイプ
                strSQL = strSQL & "FORM_DBProvider = '" & mEscapeSql(mstrProvider) & "' , "                 'プロバイダー
                strSQL = strSQL & "FORM_DBServer = '" & mEscapeSql(mstrDSN) & "' , "                        'サーバー
                strSQL = strSQL & "FORM_DBUserName = '" & mEscapeSql(mstrDBUserName) & "' , "               'ユーザー名称
                strSQL = strSQL & "FORM_DBPassWord = '" & mEscapeSql(mstrDBPassword) & "' , "               'パスワード
                strSQL = strSQL & "FORM_TableName = '" & mEscapeSql(mstrDBTableName) & "' , "               'テーブル名称
                strSQL = strSQL & "FORM_AttachFlg = " & mshtAttachFlg.ToString & ", "          '添付ファイル使用
                strSQL = strSQL & "FORM_Order = '" & mEscapeSql(mstrOrder) & "' , "                         '並び順
                strSQL = strSQL & "FORM_AgentAppFlg = " & mshtAgentAppFlg.ToString & ", "      '代理申請
                strSQL = strSQL & "FORM_UseableFlg = " & mshtUsableFlg.ToString & ", "          '使用範囲指定
                strSQL = strSQL & "FORM_ChangeSecFlg = " & mshtChangeSecFlg.ToString & ", "     '申請者所属部署変更
                strSQL = strSQL & "FORM_RenewApplyFlg = " & mshtRenewApplyFlg.ToString & ", "  '再申請
                strSQL = strSQL & "FORM_SaveFlg = " & mshtTempSaveFlg.ToString                  '一時保存
                ' The row is matched on FORM_FormNum as a quoted text value. Being an UPDATE, this
                ' statement never creates the FORM_MST row.
                strSQL = strSQL & " where FORM_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                ' The result in blnRet gates every later step. From here on, each step runs only
                ' while blnRet is still True, so the first failure stops the chain.
                blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORM_MST", strERRID)

                ' When vblnFormOnly is True, only FORM_MST changes. The route, usage-range and
                ' publication rows are left exactly as stored.
                If vblnFormOnly = False Then

                    'ルートマスタ更新
                    If blnRet = True Then
                        ' Routes are replaced rather than merged. All rows for the form are
                        ' deleted, then mInsertRouteData rebuilds them from mstrRouteID, so a
                        ' route dropped from the list disappears.
                        strSQL = "delete from FORM_ROUTE where FORMR_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                        blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORM_ROUTE", strERRID)
                        If blnRet = True Then
                            'ルートマスタ新規追加
                            blnRet = mInsertRouteData(objDataAccess, strERRID)
                        End If
                    End If

                    '使用範囲指定更新
                    If blnRet = True Then
                        ' FORM_USER rows are always deleted, but they are rebuilt only when
                        ' mshtUsableFlg is 1. With any other value, the form ends up with no
                        ' FORM_USER rows.
                        strSQL = "delete from FORM_USER where FORMU_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                        blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", strERRID)
                        If blnRet = True And mshtUsableFlg = 1 Then
                            'ユーザーマスタ新規追加
                            blnRet = mInsertUsableData(objDataAccess, strERRID)
                        End If
                    End If

                    '公開範囲指定更新
                    If blnRet = True Then
                        ' The four publication tables are cleared one after another, each delete
                        ' running only if the previous one succeeded. mInsertOpenData runs only
                        ' after all four deletes succeed.
                        strSQL = "delete from FORMO_MST where FORMO_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                        blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_MST", strERRID)
                        If blnRet = True Then
                            strSQL = "delete from FORMO_SEARCH where FORMOS_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                            blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_SEARCH", strERRID)
                        End If
                        If blnRet = True Then
                            strSQL = "delete from FORMO_COLUMN where FORMOC_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                            blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_COLUMN", strERRID)
                        End If
                        If blnRet = True Then
                            strSQL = "delete from FORMO_AUTHORITY where FORMOA_FormNum = '" & mEscapeSql(mstrFormID) & "'"
                            blnRet = objDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", strERRID)
                        End If
                        If blnRet = True Then
                            blnRet = mInsertOpenData(objDataAccess, strERRID)
                        End If
                    End If

                End If

                ' A failed commit also makes the method return False, with the commit's own error
                ' text. On the rollback path, the rollback's error text goes to strError and is
                ' not reported. The caller sees the message of the step that failed.
                If blnRet = True Then
                    blnRet = objDataAccess.AdvCommitTrans(strERRID)
                Else
                    Call objDataAccess.AdvRollbackTrans(strError)
                End If
                ' Runs after both commit and rollback, so the transaction is closed whenever it
                ' was opened.
                Call objDataAccess.AdvTransClose()
            End If
        Else
            ' Fixed message saying that no form number was given.
            strERRID = "フォーム番号が指定されていません"
            blnRet = False
        End If

        If blnRet = False Then
            rstrError = strERRID
        End If

        Return (blnRet)

    End Function

    'ルートマスタ新規追加ファンクション
    Private Function mInsertRouteData(ByVal vobjDataAccess As AdvDataAccess, ByRef rstrError As String) As Boolean

        ' Inserts one FORM_ROUTE row for each route ID held in mstrRouteID, all within the
        ' caller's transaction. It returns False as soon as one insert fails, leaving the caller
        ' to roll back.
        Dim strRouteNum() As String '稟議ルート配列
        Dim strSQL As String
        Dim lngI As Long
        Dim blnRet As Boolean = True

        ' Without a data access object nothing is inserted, and a fixed message is returned
        ' through rstrError.
        If IsNothing(vobjDataAccess) = False Then

            ' Route IDs are separated by single quotes, so no piece can contain a quote. An empty
            ' mstrRouteID splits into one empty piece, which produces no rows and a True result.
            strRouteNum = Split(mstrRouteID, "'")

            For lngI = 0 To UBound(strRouteNum)

                ' Empty pieces are skipped, but they still advance lngI. So FORMR_Order is the
                ' piece's 1-based position in the split. Example: "'A'B'" splits into "", "A",
                ' "B", "", giving A order 2 and B order 3.
                If strRouteNum(lngI) <> "" Then
                    strSQL = "insert into FORM_ROUTE ("
                    strSQL = strSQL & "FORMR_FormNum,"
                    strSQL = strSQL & "FORMR_RouteNum,"
                    strSQL = strSQL & "FORMR_Order"
                    strSQL = strSQL & ") values("
                    strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                    strSQL = strSQL & "'" & mEscapeSql(strRouteNum(lngI)) & "',"
                    strSQL = strSQL & (lngI + 1).ToString & ")"
                    ' The first failed insert ends the loop. Rows already inserted are undone only
                    ' by the caller's rollback.
                    blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_ROUTE", rstrError)
                    If blnRet = False Then
                        Exit For
                    End If
                End If


            Next

        Else
            rstrError = "データアクセスオブジェクトがありません"
            blnRet = False
        End If

        Return (blnRet)

    End Function

    'ユーザーマスタ新規追加ファンクション
    Private Function mInsertUsableData(ByVal vobjDataAccess As AdvDataAccess, ByRef rstrError As String) As Boolean

        ' Writes the usage-range rows into FORM_USER, each marked by a FORMU_Attr code. Each user
        ' ID gets code 3, each section 1, the class number 6, each group 2, and the level 4 or 5.
        ' The custom slots get 101 to 105 and 201 to 205. Each block runs only while every earlier
        ' insert has succeeded.
        Dim strUserID() As String       'ユーザー配列
        Dim strSQL As String
        Dim lngI As Long
        Dim blnRet As Boolean = True

        If IsNothing(vobjDataAccess) = False Then

            'ユーザー番号分登録
            If mstrLimitUserID <> "" Then
                ' Pieces are inserted as they come, with no empty-piece check like the one for
                ' routes. For example, "U1'U2" gives rows for U1 and U2. PostNum, LeaderFlg and
                ' AttrFlg are written as 0.
                strUserID = Split(mstrLimitUserID, "'")
                For lngI = 0 To UBound(strUserID)
                    strSQL = "insert into FORM_USER ("
                    strSQL = strSQL & "FORMU_FormNum,"
                    strSQL = strSQL & "FORMU_Attr,"
                    strSQL = strSQL & "FORMU_ObjNum,"
                    strSQL = strSQL & "FORMU_PostNum,"
                    strSQL = strSQL & "FORMU_LeaderFlg,"
                    strSQL = strSQL & "FORMU_AttrFlg"
                    strSQL = strSQL & ") values("
                    strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                    ' The attribute code is written as quoted text ('3'), not as a number, and the
                    ' same holds for every code below.
                    strSQL = strSQL & "'" & (3).ToString & "',"
                    strSQL = strSQL & "'" & mEscapeSql(strUserID(lngI)) & "',0,0,0)"
                    blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
                    If blnRet = False Then
                        Exit For
                    End If
                Next
            End If

            '所属コード分
            If blnRet = True And mstrLimitSecID <> "" Then
                ' strUserID is reused here for section IDs. Every section row carries the same
                ' mshtSecLeaderFlg and mshtSecIncLowerFlg values in FORMU_LeaderFlg and
                ' FORMU_AttrFlg.
                strUserID = Split(mstrLimitSecID, "'")
                For lngI = 0 To UBound(strUserID)
                    strSQL = "insert into FORM_USER ("
                    strSQL = strSQL & "FORMU_FormNum,"
                    strSQL = strSQL & "FORMU_Attr,"
                    strSQL = strSQL & "FORMU_ObjNum,"
                    strSQL = strSQL & "FORMU_PostNum,"
                    strSQL = strSQL & "FORMU_LeaderFlg,"
                    strSQL = strSQL & "FORMU_AttrFlg"
                    strSQL = strSQL & ") values("
                    strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                    strSQL = strSQL & "'" & (1).ToString & "',"
                    strSQL = strSQL & "'" & mEscapeSql(strUserID(lngI)) & "',0,"
                    strSQL = strSQL & mshtSecLeaderFlg.ToString & ","
                    strSQL = strSQL & mshtSecIncLowerFlg.ToString & ")"
                    blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
                    If blnRet = False Then
                        Exit For
                    End If
                Next
            End If

            '分類コード分
            If blnRet = True And mshtLimitClassNo <> 0 Then
                ' A single row, written only when mshtLimitClassNo is non-zero. The class number
                ' goes into FORMU_PostNum and FORMU_ObjNum is an empty string. Example: class 7,
                ' leader flag 1 and attr 0 give values('F1','6','',7,1,0).
                strSQL = "insert into FORM_USER ("
                strSQL = strSQL & "FORMU_FormNum,"
                strSQL = strSQL & "FORMU_Attr,"
                strSQL = strSQL & "FORMU_ObjNum,"
                strSQL = strSQL & "FORMU_PostNum,"
                strSQL = strSQL & "FORMU_LeaderFlg,"
                strSQL = strSQL & "FORMU_AttrFlg"
                strSQL = strSQL & ") values("
                strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                strSQL = strSQL & "'" & (6).ToString & "',"
                strSQL = strSQL & "'',"
                strSQL = strSQL & mshtLimitClassNo.ToString & ","
                strSQL = strSQL & mshtClassLeadrtFlg.ToString & ","
                strSQL = strSQL & mshtLimitClassAttr.ToString & ")"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
            End If

            'グループコード分
            If blnRet = True And mstrLimitGrpID <> "" Then
                ' Group rows use code 2 and carry mshtGrpLeaderFlg in FORMU_LeaderFlg.
                ' FORMU_AttrFlg is always 0 for them.
                strUserID = Split(mstrLimitGrpID, "'")
                For lngI = 0 To UBound(strUserID)
                    strSQL = "insert into FORM_USER ("
                    strSQL = strSQL & "FORMU_FormNum,"
                    strSQL = strSQL & "FORMU_Attr,"
                    strSQL = strSQL & "FORMU_ObjNum,"
                    strSQL = strSQL & "FORMU_PostNum,"
                    strSQL = strSQL & "FORMU_LeaderFlg,"
                    strSQL = strSQL & "FORMU_AttrFlg"
                    strSQL = strSQL & ") values("
                    strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                    strSQL = strSQL & "'" & (2).ToString & "',"
                    strSQL = strSQL & "'" & mEscapeSql(strUserID(lngI)) & "',0,"
                    strSQL = strSQL & mshtGrpLeaderFlg.ToString & ",0)"
                    blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
                    If blnRet = False Then
                        Exit For
                    End If
                Next
            End If

            '役職コード・レベルコード用

            If blnRet = True And mshtLimitLevelNo > 0 Then
                ' Written only for a level number above zero, so zero and negative values add no
                ' row. Code 4 is used when mshtLimitLevelFlg is 0 and code 5 otherwise.
                ' FORMU_ObjNum is the fixed text '1' and the level number goes into FORMU_PostNum.
                strSQL = "insert into FORM_USER ("
                strSQL = strSQL & "FORMU_FormNum,"
                strSQL = strSQL & "FORMU_Attr,"
                strSQL = strSQL & "FORMU_ObjNum,"
                strSQL = strSQL & "FORMU_PostNum,"
                strSQL = strSQL & "FORMU_LeaderFlg,"
                strSQL = strSQL & "FORMU_AttrFlg"
                strSQL = strSQL & ") values("
                strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                If mshtLimitLevelFlg = 0 Then
                    strSQL = strSQL & "'" & (4).ToString & "',"
                Else
                    strSQL = strSQL & "'" & (5).ToString & "',"
                End If
                strSQL = strSQL & "'1',"
                strSQL = strSQL & mshtLimitLevelNo.ToString & ",0,0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
            End If

            'ユーザーマスタにカスタム情報を登録
            If blnRet Then
                ' Only slots 1 to 5 of mastrUserCustom are read, so the array must reach index 5.
                ' Each filled slot gets code 100 plus its slot number; for example, slot 2 gives
                ' '102'.
                For lngI = 1 To 5
                    If mastrUserCustom(lngI) <> "" Then
                        strSQL = "insert into FORM_USER ("
                        strSQL = strSQL & "FORMU_FormNum,"
                        strSQL = strSQL & "FORMU_Attr,"
                        strSQL = strSQL & "FORMU_ObjNum,"
                        strSQL = strSQL & "FORMU_PostNum,"
                        strSQL = strSQL & "FORMU_LeaderFlg,"
                        strSQL = strSQL & "FORMU_AttrFlg"
                        strSQL = strSQL & ") values("
                        strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                        strSQL = strSQL & "'" & (100 + lngI).ToString & "',"
                        strSQL = strSQL & "'" & mEscapeSql(mastrUserCustom(lngI)) & "',0,0,0)"
                        blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
                        If blnRet = False Then
                            Exit For
                        End If
                    End If
                Next
            End If

            'ユーザーマスタに組織カスタム情報を登録
            If blnRet Then
                ' Same scheme for the section custom values, with codes 201 to 205. This runs only
                ' if all user custom inserts succeeded.
                For lngI = 1 To 5
                    If mastrSectionCustom(lngI) <> "" Then
                        strSQL = "insert into FORM_USER ("
                        strSQL = strSQL & "FORMU_FormNum,"
                        strSQL = strSQL & "FORMU_Attr,"
                        strSQL = strSQL & "FORMU_ObjNum,"
                        strSQL = strSQL & "FORMU_PostNum,"
                        strSQL = strSQL & "FORMU_LeaderFlg,"
                        strSQL = strSQL & "FORMU_AttrFlg"
                        strSQL = strSQL & ") values("
                        strSQL = strSQL & "'" & mEscapeSql(mstrFormID) & "',"
                        strSQL = strSQL & "'" & (200 + lngI).ToString & "',"
                        strSQL = strSQL & "'" & mEscapeSql(mastrSectionCustom(lngI)) & "',0,0,0)"
                        blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORM_USER", rstrError)
                        If blnRet = False Then
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            rstrError = "データアクセスオブジェクトがありません"
            blnRet = False
        End If

        Return (blnRet)

    End Function

    '公開範囲指定追加ファンクション
    Private Function mInsertOpenData(ByVal vobjDataAccess As AdvDataAccess, ByRef rstrError As String) As Boolean

        ' Rebuilds the publication settings: one FORMO_MST row, the search and display column
        ' lists, and, when the limit flag is set, the FORMO_AUTHORITY rows. Unlike the other
        ' helpers, it returns False at the first failed insert, leaving that step's message in
        ' rstrError.
        Dim strSQL As String            'SQL文字列
        Dim strSQLHead As String        'SQL先頭文字列
        Dim lngI As Long                'カウンタ
        Dim blnRet As Boolean           '返り値

        ' Without a data access object nothing is inserted, and a fixed message is returned
        ' through rstrError.
        If IsNothing(vobjDataAccess) = True Then
            rstrError = "データアクセスオブジェクトがありません"
            Return (False)
        End If

        ' The FORMO_MST row is always written, whatever the open flags hold. The four flags go in
        ' as bare numbers, while mstrOpenFrom and mstrOpenTo go in as quoted, escaped text.
        strSQL = "insert into FORMO_MST (FORMO_FormNum,FORMO_OpenFlg,FORMO_OpenLv,FORMO_OpenDetailFlg,FORMO_OpenLimitFlg,FORMO_OpenFrom,FORMO_OpenTo) values('" & mEscapeSql(mstrFormID) & "',"
        strSQL = strSQL & mshtOpenFlg.ToString & ","
        strSQL = strSQL & mshtOpenLv.ToString & ","
        strSQL = strSQL & mshtOpenDetailFlg.ToString & ","
        strSQL = strSQL & mshtOpenLimitFlg.ToString & ",'"
        strSQL = strSQL & mEscapeSql(mstrOpenFrom) & "','"
        strSQL = strSQL & mEscapeSql(mstrOpenTo) & "')"
        blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_MST", rstrError)
        If blnRet = False Then Return (False)

        ' strSQLHead holds the fixed column list and the quoted form number. Each pass appends
        ' only that item's order and values.
        strSQLHead = "insert into FORMO_SEARCH (FORMOS_FormNum,FORMOS_Order,FORMOS_TableName,FORMOS_ColumnName,FORMOS_DispName,FORMOS_InputType,FORMOS_LikeSearch,FORMOS_ExpSearch,FORMOS_ScopeSearch,FORMOS_InputFormat,FORMOS_Notes,FORMOS_RefDBType,FORMOS_RefDBProvider,FORMOS_RefDBServer,FORMOS_RefDBUserName,FORMOS_RefDBPassword,FORMOS_RefTableName,FORMOS_RefKeyColumnName,FORMOS_RefColumnName) values('" & mEscapeSql(mstrFormID) & "',"
        ' The collection is read from Item(1) up to Count, and FORMOS_Order is that 1-based
        ' position. An empty collection inserts no search rows.
        For lngI = 1 To mobjOpenSearchCol.Count
            strSQL = strSQLHead & lngI.ToString & ",'"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).TableName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).ColumnName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).DispName) & "',"
            ' InputType, LikeSearch, ExpSearch, ScopeSearch and RefDBType are appended unquoted,
            ' so they must render as numbers. All the other item values are quoted and escaped.
            strSQL = strSQL & mobjOpenSearchCol.Item(lngI).InputType.ToString & ","
            strSQL = strSQL & mobjOpenSearchCol.Item(lngI).LikeSearch.ToString & ","
            strSQL = strSQL & mobjOpenSearchCol.Item(lngI).ExpSearch.ToString & ","
            strSQL = strSQL & mobjOpenSearchCol.Item(lngI).ScopeSearch.ToString & ",'"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).InputFormat) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).Notes) & "',"
            strSQL = strSQL & mobjOpenSearchCol.Item(lngI).RefDBType.ToString & ",'"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefDBProvider) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefDBServer) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefDBUserName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefDBPassword) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefTableName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefKeyColumnName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenSearchCol.Item(lngI).RefColumnName) & "')"
            blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_SEARCH", rstrError)
            If blnRet = False Then Return (False)
        Next

        strSQLHead = "insert into FORMO_COLUMN (FORMOC_FormNum,FORMOC_Order,FORMOC_TableName,FORMOC_ColumnName,FORMOC_DispName,FORMOC_DispMaxLen,FORMOC_DispFormat,FORMOC_DispYenFlg,FORMOC_RefDBType,FORMOC_RefDBProvider,FORMOC_RefDBServer,FORMOC_RefDBUserName,FORMOC_RefDBPassword,FORMOC_RefTableName,FORMOC_RefKeyColumnName,FORMOC_RefColumnName) values('" & mEscapeSql(mstrFormID) & "',"
        ' Display columns follow the same pattern as the search columns. FORMOC_Order is the
        ' item's 1-based position in mobjOpenDispCol; DispMaxLen, DispYenFlg and RefDBType are
        ' written unquoted.
        For lngI = 1 To mobjOpenDispCol.Count
            strSQL = strSQLHead & lngI.ToString & ",'"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).TableName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).ColumnName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).DispName) & "',"
            strSQL = strSQL & mobjOpenDispCol.Item(lngI).DispMaxLen.ToString & ",'"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).DispFormat) & "',"
            strSQL = strSQL & mobjOpenDispCol.Item(lngI).DispYenFlg.ToString & ","
            strSQL = strSQL & mobjOpenDispCol.Item(lngI).RefDBType.ToString & ",'"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefDBProvider) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefDBServer) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefDBUserName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefDBPassword) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefTableName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefKeyColumnName) & "','"
            strSQL = strSQL & mEscapeSql(mobjOpenDispCol.Item(lngI).RefColumnName) & "')"
            blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_COLUMN", rstrError)
            If blnRet = False Then Return (False)
        Next

        ' Authority rows are written only when mshtOpenLimitFlg is exactly 1. For any other value,
        ' FORMO_AUTHORITY stays empty after the caller's delete.
        If mshtOpenLimitFlg = 1 Then
            'ユーザーマスタに入力

            strSQLHead = "insert into FORMO_AUTHORITY (FORMOA_FormNum,FORMOA_Attr,FORMOA_ObjNum,FORMOA_PostNum,FORMOA_LeaderFlg,FORMOA_AttrFlg) values('" & mEscapeSql(mstrFormID) & "',"
            ' Code 1000 takes a single space in FORMOA_ObjNum and zeros in the other three
            ' columns.
            If mshtOpenAllUserUsableFlg <> 0 Then
                '誰でも登録

                strSQL = strSQLHead & "'" & (1000).ToString & "',' ',0,0,0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            End If

            ' Reads entries 1 through OpenUserCount of mastrOpenUserID, so the count must not
            ' exceed the array's upper bound. Each user gets code 3.
            For lngI = 1 To Me.OpenUserCount
                strSQL = strSQLHead & "'" & (3).ToString & "','"
                strSQL = strSQL & mEscapeSql(mastrOpenUserID(lngI)) & "',0,0,0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            Next
            ' Code 1001 carries mshtOpenSameSecLeaderFlg in FORMOA_LeaderFlg and a single space as
            ' the object number.
            If mshtOpenSameSecFlg <> 0 Then
                '同一所属登録
                strSQL = strSQLHead & "'" & (1001).ToString & "',' ',0,"
                strSQL = strSQL & mshtOpenSameSecLeaderFlg.ToString & ",0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            End If
            ' Code 1002 is built the same way as 1001, but with mshtOpenUpperSecLeaderFlg as its
            ' leader flag.
            If mshtOpenUpperSecFlg <> 0 Then
                '上位所属を含む
                strSQL = strSQLHead & "'" & (1002).ToString & "',' ',0,"
                strSQL = strSQL & mshtOpenUpperSecLeaderFlg.ToString & ",0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            End If
            ' Section rows use code 1. Every row shares mshtOpenSecLeaderFlg and
            ' mshtOpenSecIncLowerFlg, written into the leader and attribute columns.
            For lngI = 1 To Me.OpenSecCount
                strSQL = strSQLHead & "'" & (1).ToString & "','"
                strSQL = strSQL & mEscapeSql(mastrOpenSecID(lngI)) & "',0,"
                strSQL = strSQL & mshtOpenSecLeaderFlg.ToString & ","
                strSQL = strSQL & mshtOpenSecIncLowerFlg.ToString & ")"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            Next
            ' A non-zero class number gives one code 6 row. The class goes into FORMOA_PostNum,
            ' with the class leader flag and attribute after it.
            If mshtOpenSecClassNo <> 0 Then
                '分類コード登録
                strSQL = strSQLHead & "'" & (6).ToString & "',' ',"
                strSQL = strSQL & mshtOpenSecClassNo.ToString & ","
                strSQL = strSQL & mshtOpenSecClassLeaderFlg.ToString & ","
                strSQL = strSQL & mshtOpenSecClassAttr.ToString & ")"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            End If
            ' Group rows use code 2, with mshtOpenGrpLeaderFlg as the leader flag and 0 as the
            ' attribute flag.
            For lngI = 1 To Me.OpenGrpCount
                strSQL = strSQLHead & "'" & (2).ToString & "','"
                strSQL = strSQL & mEscapeSql(mastrOpenGrpID(lngI)) & "',0,"
                strSQL = strSQL & mshtOpenGrpLeaderFlg.ToString & ",0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            Next
            ' Any non-zero post number, negative included, adds one row. Code 4 is used when
            ' mshtOpenPostIncUpperFlg is 0 and code 5 otherwise. The object number is a single
            ' space, where the FORM_USER level row uses '1'.
            If mshtOpenPostNo <> 0 Then
                '役職コード・レベルコード登録
                If mshtOpenPostIncUpperFlg = 0 Then
                    strSQL = strSQLHead & "'" & (4).ToString & "',"
                Else
                    strSQL = strSQLHead & "'" & (5).ToString & "',"
                End If
                strSQL = strSQL & "' ',"
                strSQL = strSQL & mshtOpenPostNo.ToString & ",0,0)"
                blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                If blnRet = False Then Return (False)
            End If
            ' Filled slots 1 to 5 of mastrOpenUserCustom get codes 101 to 105, matching the scheme
            ' used in FORM_USER.
            For lngI = 1 To 5
                If mastrOpenUserCustom(lngI) <> "" Then
                    strSQL = strSQLHead & "'" & (100 + lngI).ToString & "','"
                    strSQL = strSQL & mEscapeSql(mastrOpenUserCustom(lngI)) & "',0,0,0)"
                    blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                    If blnRet = False Then Return (False)
                End If
            Next
            ' Filled slots 1 to 5 of mastrOpenSecCustom get codes 201 to 205.
            For lngI = 1 To 5
                If mastrOpenSecCustom(lngI) <> "" Then
                    strSQL = strSQLHead & "'" & (200 + lngI).ToString & "','"
                    strSQL = strSQL & mEscapeSql(mastrOpenSecCustom(lngI)) & "',0,0,0)"
                    blnRet = vobjDataAccess.AdvTransDataSetOpen(strSQL, "FORMO_AUTHORITY", rstrError)
                    If blnRet = False Then Return (False)
                End If
            Next
        End If

        ' Reached only when every insert succeeded, including the case where the limit flag
        ' skipped all authority rows.
        Return (True)
    End Function


End Class
