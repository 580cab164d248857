' Reads attributes of the applicant, proxy applicant, sections, users and groups for workflow
' forms and returns each one as a single string. The applicant paths first load a job record
' through clsAdvFormFunction and pick a user number or section number from it, depending on the
' agent type and section-change mode. They then convert the requested enumApplyInitialType into a
' user or division attribute type and pass it to GetUserInfo or GetDivisionInfo. Those lookups,
' and GetGroupInfo, each build a user access facade from the "wf_connection_string_jinji" and
' "wf_provider_name_jinji" preferences and query by number. Results can be cut to a column length
' with clsMethod.LeftB.
Imports FENDADEX.EV.User.Common
Imports FENDADEX.EV.AF.UserAccessFacade
Imports FENDADEX.EV.Portal.Config
Imports FENDADEX.EV.Config.Preferences

''' <summary>
''' Every member is Shared and the class keeps no fields, so each call builds its own
''' clsAdvFormFunction or facade and shares no state with other calls.
''' </summary>
Public Class clsWFSystemDataAccess

    ''' <summary>
    ''' システムデータへのアクセス
    ''' </summary>

    ''' <summary>
    ''' ユーザ情報取得Enum
    ''' </summary>
    Public Enum enumGetUserInfoType
        ''' <summary>
        ''' GetUserInfo selects a user property with these values. mChangeUserGetType never returns
        ''' AppointmentLevel, so that value is reached only when GetUserInfo is called directly.
        ''' </summary>
        UserName = 1         '氏名
        LogonID = 2          'ログインID
        SealName = 3         '印鑑名
        EMailAddress = 4     'E-Mailアドレス
        AppointmentName = 5  '役職
        AppointmentLevel = 6 '役職ランク
        CustomAttribute1 = 7 'カスタム１
        CustomAttribute2 = 8 'カスタム２
        CustomAttribute3 = 9 'カスタム３
        CustomAttribute4 = 10 'カスタム４
        CustomAttribute5 = 11 'カスタム５
    End Enum
    ''' <summary>
    ''' 部署情報取得Enum
    ''' </summary>
    Public Enum enumGetDivisionInfoType
        ''' <summary>
        ''' GetDivisionInfo selects a division property with these values, and
        ''' mChangeDivisionGetType produces them from the Section* input types.
        ''' </summary>
        DivisionName = 1     '部署名
        CustomAttribute1 = 2 'カスタム１
        CustomAttribute2 = 3 'カスタム２
        CustomAttribute3 = 4 'カスタム３
        CustomAttribute4 = 5 'カスタム４
        CustomAttribute5 = 6 'カスタム５
    End Enum

    ''' <summary>
    ''' グループ情報取得Enum
    ''' </summary>
    Public Enum enumGetGroupInfoType
        ''' <summary>
        ''' GroupName is the only value GetGroupInfo handles; any other value throws.
        ''' </summary>
        GroupName = 1     'グループ名
    End Enum

    ''' <summary>
    ''' フォーム関数取得Enum
    ''' </summary>
    Public Enum enumFormFunction
        ''' <summary>
        ''' GetFormFunctionShinseiInfo uses these values to return one field of the loaded job
        ''' record as is, with no directory lookup.
        ''' </summary>
        ShinseiDate = 1      '申請日
        ShinseisyaID = 2     '申請者のユーザー番号
        ShinseisyaName = 3   '申請者の氏名
        ShinseisyaSecID = 4  '申請者の部署番号
        ShinseisyaSecName = 5 '申請者の部署名
    End Enum

    ''' <summary>
    ''' 申請者部署の変更
    ''' </summary>
    Public Enum enumApplySectionChange
        ''' <summary>
        ''' With Another, the applicant's current pstrShinseisyaSecID is used. With Original,
        ''' pstrShinseisyaOrgSecID is preferred and the current section is the fallback when it is
        ''' empty.
        ''' </summary>
        Another = 1
        Original = 2
    End Enum

    ''' <summary>
    ''' 申請者、代理申請者選択
    ''' </summary>
    Public Enum enumApplyAgentType
        ''' <summary>
        ''' With Agent, the proxy applicant's user or section number is preferred, and the
        ''' applicant's value is used when the proxy value is empty.
        ''' </summary>
        Applicant = 1
        Agent = 2
    End Enum

    ''' <summary>
    ''' 入力タイプ
    ''' </summary>
    Public Enum enumApplyInitialType
        ''' <summary>
        ''' Values 1 to 10 and 13 (SealName) take the user branch of GetApplyUserInfoByEnum. Values
        ''' 11, 12 and 14 to 18 take the section branch.
        ''' </summary>
        UserNo = 1
        UserName = 2
        LogonName = 3
        MailAddress = 4
        AppointmentName = 5
        UserCustom1 = 6
        UserCustom2 = 7
        UserCustom3 = 8
        UserCustom4 = 9
        UserCustom5 = 10
        SectionNo = 11
        SectionName = 12
        SealName = 13
        SectionCustom1 = 14
        SectionCustom2 = 15
        SectionCustom3 = 16
        SectionCustom4 = 17
        SectionCustom5 = 18
    End Enum

    ''' <summary>
    ''' 申請者情報を取得する
    ''' </summary>
    ''' <param name="vintGetType">申請者情報の取得方法</param>
    ''' <param name="vintApplySectionChange">部署コードに申請者部署を取得するとき、申請者の異動後部署を取得するか申請者の変更前部署を取得するか。</param>
    Public Shared Function GetApplyUserInfo(ByVal vintGetType As Integer, ByVal vintJobNumber As Integer, ByVal vintColumnMaxLength As Nullable(Of Integer), ByVal vintApplyAgentType As Integer, ByVal vintApplySectionChange As Integer) As String

        ' The Integer arguments are converted implicitly to the enum parameter types, so 12
        ' arrives as SectionName and 2 as Agent. An integer that matches no member still passes
        ' through and is handled by each Select Case's fallback.
        Return GetApplyUserInfoByEnum( _
                                 vintGetType, _
                                 vintJobNumber, _
                                 vintColumnMaxLength, _
                                 vintApplyAgentType, _
                                 vintApplySectionChange)

    End Function
    ''' <summary>
    ''' 部署情報を取得する
    ''' </summary>
    ''' <param name="vintGetType">取得タイプ</param>
    Public Shared Function GetSectionInfo(ByVal vintGetType As Integer, ByVal vstrSecNo As String, ByVal vintColumnMaxLength As Nullable(Of Integer)) As String

        ' Same Integer-to-enum pass-through as GetApplyUserInfo, with no job record involved.
        Return GetSectionInfoByEnum( _
                                 vintGetType, _
                                 vstrSecNo, _
                                 vintColumnMaxLength)

    End Function
    Public Shared Function GetSectionInfoByEnum(ByVal venumGetType As enumApplyInitialType, ByVal vstrSecNo As String, ByVal vintColumnMaxLength As Nullable(Of Integer)) As String

        Dim lstrValue As String
        ' A SectionNo request returns the given number unchanged, without checking that it exists
        ' in the directory.
        If venumGetType = enumApplyInitialType.SectionNo Then
            lstrValue = vstrSecNo
        Else
            ' Only Section* types can be converted here; a user-side type such as UserName makes
            ' mChangeDivisionGetType throw.
            lstrValue = GetDivisionInfo(vstrSecNo, mChangeDivisionGetType(venumGetType))
        End If

        ' With Nothing the full value is returned. Otherwise, for example, 10 passes the value to
        ' clsMethod.LeftB with a limit of 10.
        If vintColumnMaxLength IsNot Nothing Then
            lstrValue = clsMethod.LeftB(lstrValue, vintColumnMaxLength)
        End If

        Return lstrValue

    End Function
    ''' <summary>
    ''' フォーム情報を取得する
    ''' </summary>
    ''' <param name="vintGetType">取得タイプ</param>
    Public Shared Function GetApplyUserInfoByEnum(ByVal venumGetType As enumApplyInitialType, _
                                                    ByVal vintJobNumber As Integer, _
                                                    ByVal vintColumnMaxLength As Nullable(Of Integer), _
                                                    ByVal venumApplyAgentType As enumApplyAgentType, _
                                                    ByVal venumApplySectionChange As enumApplySectionChange) _
                                                    As String

        ' This call and GetFormFunctionShinseiInfo each make a new clsAdvFormFunction, so the job
        ' record is loaded again on every call.
        Dim lobjForm As New clsAdvFormFunction

        Dim lstrSecNo As String
        Dim lstrUserNo As String

        Dim lstrRet As String = ""
        Dim lstrMsg As String = ""

        ' mGetShinseiInfo must succeed before any pstr* property is read; its failure message
        ' becomes the exception text.
        If Not lobjForm.mGetShinseiInfo(vintJobNumber, lstrMsg) Then
            Throw New Exception(lstrMsg)
        End If

        Select Case venumGetType
            Case enumApplyInitialType.SectionNo, _
                 enumApplyInitialType.SectionName, _
                 enumApplyInitialType.SectionCustom1, _
                 enumApplyInitialType.SectionCustom2, _
                 enumApplyInitialType.SectionCustom3, _
                 enumApplyInitialType.SectionCustom4, _
                 enumApplyInitialType.SectionCustom5

                ' If the agent type or section-change value matches no case, this empty string
                ' stays, so SectionNo returns "" and GetDivisionInfo returns "" without querying.
                lstrSecNo = ""
                Select Case venumApplyAgentType
                    Case enumApplyAgentType.Applicant

                        Select Case venumApplySectionChange
                            Case enumApplySectionChange.Another
                                ' Another always means the applicant's current section, even when
                                ' a pre-change section is recorded.
                                lstrSecNo = lobjForm.pstrShinseisyaSecID
                            Case enumApplySectionChange.Original

                                ' If pstrShinseisyaOrgSecID is "300" the result is "300"; if it is
                                ' empty and pstrShinseisyaSecID is "100" the result is "100".
                                lstrSecNo = IIf(String.IsNullOrEmpty(lobjForm.pstrShinseisyaOrgSecID), lobjForm.pstrShinseisyaSecID, lobjForm.pstrShinseisyaOrgSecID)

                        End Select

                    Case enumApplyAgentType.Agent
                        Select Case venumApplySectionChange
                            Case enumApplySectionChange.Another
                                ' For a proxy, the proxy's section wins when set; an empty proxy
                                ' section falls back to the applicant's current section.
                                lstrSecNo = IIf(String.IsNullOrEmpty(lobjForm.pstrDairiShinseisyaSecID), lobjForm.pstrShinseisyaSecID, lobjForm.pstrDairiShinseisyaSecID)
                            Case enumApplySectionChange.Original

                                ' The pre-change section takes priority over both others. Example:
                                ' OrgSecID "", DairiShinseisyaSecID "200", ShinseisyaSecID "100"
                                ' gives "200"; if OrgSecID were "300" the result would be "300".
                                lstrSecNo = IIf(String.IsNullOrEmpty(lobjForm.pstrShinseisyaOrgSecID), IIf(String.IsNullOrEmpty(lobjForm.pstrDairiShinseisyaSecID), lobjForm.pstrShinseisyaSecID, lobjForm.pstrDairiShinseisyaSecID), lobjForm.pstrShinseisyaOrgSecID)

                        End Select
                End Select

                ' SectionNo is answered from the chosen number itself; every other section type
                ' needs a directory lookup.
                If venumGetType = enumApplyInitialType.SectionNo Then
                    lstrRet = lstrSecNo
                Else
                    lstrRet = GetDivisionInfo(lstrSecNo, mChangeDivisionGetType(venumGetType))
                End If

            ' Covers UserNo, SealName and every user-side type. It also catches any integer
            ' outside the enum, which then throws in mChangeUserGetType.
            Case Else

                lstrUserNo = ""

                Select Case venumApplyAgentType

                    Case enumApplyAgentType.Applicant

                        ' For the applicant, there is no fallback: an empty pstrShinseisyaID leads
                        ' to "" from GetUserInfo.
                        lstrUserNo = lobjForm.pstrShinseisyaID


                    Case enumApplyAgentType.Agent

                        ' Example: DairiShinseisyaID "" and ShinseisyaID "U01" gives "U01". With
                        ' DairiShinseisyaID "U02" the proxy "U02" is used.
                        lstrUserNo = IIf(String.IsNullOrEmpty(lobjForm.pstrDairiShinseisyaID), lobjForm.pstrShinseisyaID, lobjForm.pstrDairiShinseisyaID)


                End Select


                ' UserNo returns the picked number directly, like SectionNo on the section side.
                If venumGetType = enumApplyInitialType.UserNo Then
                    lstrRet = lstrUserNo
                Else
                    lstrRet = GetUserInfo(lstrUserNo, mChangeUserGetType(venumGetType))
                End If


        End Select

        ' The length limit is applied after the lookup, so it also applies to plain UserNo and
        ' SectionNo results.
        If vintColumnMaxLength IsNot Nothing Then
            lstrRet = clsMethod.LeftB(lstrRet, vintColumnMaxLength)
        End If

        Return lstrRet

    End Function

    ''' <summary>
    ''' フォーム　対象者情報を取得する
    ''' </summary>
    ''' <param name="vintJobNumber">情報共有レコードNO</param>
    ''' <param name="venumFormFunction">取得する形式</param>
    Public Shared Function GetFormFunctionShinseiInfo(ByVal vintJobNumber As Integer, ByVal venumFormFunction As enumFormFunction) As String
        ' Loads the job record the same way as GetApplyUserInfoByEnum. Unlike that method, it does
        ' not consider the proxy applicant or the pre-change section.
        Dim lobjForm As New clsAdvFormFunction

        Dim lstrRet As String = ""
        Dim lstrMsg As String = ""

        If Not lobjForm.mGetShinseiInfo(vintJobNumber, lstrMsg) Then
            Throw New Exception(lstrMsg)
        End If

        ' Each case returns the stored record field unchanged, with no length limit.
        Select Case venumFormFunction
            Case enumFormFunction.ShinseiDate
                Return lobjForm.pstrShinseiDate
            Case enumFormFunction.ShinseisyaID
                Return lobjForm.pstrShinseisyaID
            Case enumFormFunction.ShinseisyaName
                Return lobjForm.pstrShinseisyaName
            Case enumFormFunction.ShinseisyaSecID
                Return lobjForm.pstrShinseisyaSecID
            Case enumFormFunction.ShinseisyaSecName
                Return lobjForm.pstrShinseisyaSecName
            ' A value outside enumFormFunction yields "" instead of an exception.
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Maps only user-side input types. UserNo never arrives here because the caller answers it
    ''' directly. Section types or out-of-range values throw with the value in the message.
    ''' </summary>
    Private Shared Function mChangeUserGetType(ByVal venumApplyInitialType As enumApplyInitialType) As enumGetUserInfoType
        Select Case venumApplyInitialType
            Case enumApplyInitialType.UserName
                Return enumGetUserInfoType.UserName
            Case enumApplyInitialType.LogonName
                Return enumGetUserInfoType.LogonID
            Case enumApplyInitialType.SealName
                Return enumGetUserInfoType.SealName
            Case enumApplyInitialType.AppointmentName
                Return enumGetUserInfoType.AppointmentName
            Case enumApplyInitialType.MailAddress
                Return enumGetUserInfoType.EMailAddress
            Case enumApplyInitialType.UserCustom1
                Return enumGetUserInfoType.CustomAttribute1
            Case enumApplyInitialType.UserCustom2
                Return enumGetUserInfoType.CustomAttribute2
            Case enumApplyInitialType.UserCustom3
                Return enumGetUserInfoType.CustomAttribute3
            Case enumApplyInitialType.UserCustom4
                Return enumGetUserInfoType.CustomAttribute4
            Case enumApplyInitialType.UserCustom5
                Return enumGetUserInfoType.CustomAttribute5
            Case Else
                ' String.Format renders the enum's name, or its number when the value has no name.
                Throw New Exception(String.Format("{0}は変換できません", venumApplyInitialType))
        End Select

    End Function
    ''' <summary>
    ''' ユーザー情報を取得する。
    ''' </summary>
    ''' <param name="userNo">ユーザー番号</param>
    ''' <param name="userGetInfoType">取得する情報タイプ</param>
    ''' <returns>ユーザー情報</returns>
    Public Shared Function GetUserInfo(ByVal userNo As String, Optional ByVal userGetInfoType As enumGetUserInfoType = enumGetUserInfoType.UserName) As String
        'ユーザー番号が""or nullなら""を返す
        Dim userInfo As String = ""
        ' Every failure below, including the not-found checks, is rethrown to the caller; nothing
        ' is swallowed.
        Try
            ' An empty or Nothing user number returns "" before the preferences are read, so no
            ' connection is attempted.
            If String.IsNullOrEmpty(userNo) Then
                Return ""
            End If

            'DB接続情報取得
            Dim connection As String = EVPreference.Current.GetPreference("wf_connection_string_jinji")


            'dll上定義されているProviderタイプを取得
            Dim lenumProviderType As basAdvCommon.enumProviderType
            ' ToUpper makes the match case-insensitive, so "Oracle" and "ORACLE" both select
            ' OraOLEDB. The facade receives the chosen member's name as text through ToString.
            Select Case EVPreference.Current.GetPreference("wf_provider_name_jinji").ToUpper()
                Case "SQLSERVER"
                    lenumProviderType = basAdvCommon.enumProviderType.SQLOLEDB
                Case "DB2"
                    lenumProviderType = basAdvCommon.enumProviderType.IBMDA400
                Case "ORACLE"
                    lenumProviderType = basAdvCommon.enumProviderType.OraOLEDB
            End Select

            'ユーザーアクセスファザードの作成
            Dim accessFacade As New UserAccessFacade.AFUserAccessFacade(connection, lenumProviderType.ToString)

            'ユーザークエリーオブジェクトにユーザー番号を設定
            Dim query As New EVUserQuery
            ' The query looks up a single user number with an equality condition.
            query.ConditionColumn = EVUserQueryColumn.User_No
            query.ConditionOperator = EVConditionOperator.Eq
            query.ConditionValue = userNo
            Dim users As List(Of IUser) = accessFacade.GetUsers(query, False)

            'ユーザー情報があるかチェック
            If users IsNot Nothing Then
                ' A null list and an empty list both throw the same not-found message, so a caller
                ' cannot tell them apart. When several rows match, only the first is used.
                If users.Count > 0 Then
                    'ユーザー情報の一件目を取り出す
                    Dim user As EVUser = users(0)
                    '希望情報を返す
                    Select Case userGetInfoType
                        Case enumGetUserInfoType.UserName
                            userInfo = user.Name
                        Case enumGetUserInfoType.LogonID
                            userInfo = user.LogonID
                        Case enumGetUserInfoType.SealName
                            userInfo = user.SealName
                        Case enumGetUserInfoType.EMailAddress
                            userInfo = user.EMailAddress
                        Case enumGetUserInfoType.AppointmentName
                            userInfo = user.AppointmentName
                        Case enumGetUserInfoType.AppointmentLevel
                            ' AppointmentLevel is the only non-string property here and is
                            ' converted with ToString.
                            userInfo = user.AppointmentLevel.ToString
                        Case enumGetUserInfoType.CustomAttribute1
                            userInfo = user.CustomAttribute1
                        Case enumGetUserInfoType.CustomAttribute2
                            userInfo = user.CustomAttribute2
                        Case enumGetUserInfoType.CustomAttribute3
                            userInfo = user.CustomAttribute3
                        Case enumGetUserInfoType.CustomAttribute4
                            userInfo = user.CustomAttribute4
                        Case enumGetUserInfoType.CustomAttribute5
                            userInfo = user.CustomAttribute5
                        ' Reached only by a value outside enumGetUserInfoType, since every named
                        ' member has a case above.
                        Case Else
                            Throw New Exception(String.Format("userGetInfoTypeの{0}は実装されていません", userGetInfoType.ToString))
                    End Select
                Else
                    'ユーザー情報がない場合
                    Throw New Exception("ユーザー情報が取得できませんでした")
                End If

            Else
                'ユーザー情報がない場合
                Throw New Exception("ユーザー情報が取得できませんでした")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        ' Reached only when a property was read, so the result is whatever that property held.
        Return userInfo

    End Function
    ''' <summary>
    ''' The division counterpart of mChangeUserGetType. SectionNo is absent because both callers
    ''' answer it before converting, and user-side types throw here.
    ''' </summary>
    Private Shared Function mChangeDivisionGetType(ByVal venumApplyInitialType As enumApplyInitialType) As enumGetDivisionInfoType
        Select Case venumApplyInitialType
            Case enumApplyInitialType.SectionName
                Return enumGetDivisionInfoType.DivisionName
            Case enumApplyInitialType.SectionCustom1
                Return enumGetDivisionInfoType.CustomAttribute1
            Case enumApplyInitialType.SectionCustom2
                Return enumGetDivisionInfoType.CustomAttribute2
            Case enumApplyInitialType.SectionCustom3
                Return enumGetDivisionInfoType.CustomAttribute3
            Case enumApplyInitialType.SectionCustom4
                Return enumGetDivisionInfoType.CustomAttribute4
            Case enumApplyInitialType.SectionCustom5
                Return enumGetDivisionInfoType.CustomAttribute5

            Case Else
                Throw New Exception(String.Format("{0}は変換できません", venumApplyInitialType))
        End Select

    End Function

    ''' <summary>
    ''' 部署情報を取得する
    ''' </summary>
    ''' <param name="divisionNo">部署番号</param>
    ''' <param name="divisionGetInfoType">取得する情報タイプ</param>
    ''' <returns>部署情報</returns>
    Public Shared Function GetDivisionInfo(ByVal divisionNo As String, Optional ByVal divisionGetInfoType As enumGetDivisionInfoType = enumGetDivisionInfoType.DivisionName) As String
        '部署番号が""or nullなら""を返す
        Dim divisionInfo As String = ""
        Try
            ' An empty division number returns "" without a query. This is the path an unmatched
            ' agent or section-change value leads to.
            If String.IsNullOrEmpty(divisionNo) Then
                Return ""
            End If

            'DB接続情報取得
            Dim connection As String = EVPreference.Current.GetPreference("wf_connection_string_jinji")

            'dll上定義されているProviderタイプを取得
            Dim lenumProviderType As basAdvCommon.enumProviderType
            ' The provider selection is the same as in GetUserInfo, so both lookups read the same
            ' directory connection preferences.
            Select Case EVPreference.Current.GetPreference("wf_provider_name_jinji").ToUpper()
                Case "SQLSERVER"
                    lenumProviderType = basAdvCommon.enumProviderType.SQLOLEDB
                Case "DB2"
                    lenumProviderType = basAdvCommon.enumProviderType.IBMDA400
                Case "ORACLE"
                    lenumProviderType = basAdvCommon.enumProviderType.OraOLEDB
            End Select

            'ユーザーアクセスファザードの作成
            Dim accessFacade As New UserAccessFacade.AFUserAccessFacade(connection, lenumProviderType.ToString)

            '部署クエリーオブジェクトに部署番号を設定
            Dim divisionQuery As New EVDivisionQuery
            ' The query looks up the division number with an equality condition, in the same shape
            ' as the user query.
            divisionQuery.ConditionColumn = EVDivisionQueryColumn.Division_No
            divisionQuery.ConditionOperator = EVConditionOperator.Eq
            divisionQuery.ConditionValue = divisionNo
            Dim divisions As List(Of IDivision) = accessFacade.GetDivisions(divisionQuery, False)

            '部署情報があるかチェック
            If divisions IsNot Nothing Then
                ' As with users, a Nothing list and an empty list both raise the same not-found
                ' exception, and only the first division is read.
                If divisions.Count > 0 Then
                    '部署情報の一件目を取り出す
                    Dim division As EVDivision = divisions(0)
                    '希望情報を返す
                    Select Case divisionGetInfoType
                        Case enumGetDivisionInfoType.DivisionName
                            divisionInfo = division.Name
                        Case enumGetDivisionInfoType.CustomAttribute1
                            divisionInfo = division.CustomAttribute1
                        Case enumGetDivisionInfoType.CustomAttribute2
                            divisionInfo = division.CustomAttribute2
                        Case enumGetDivisionInfoType.CustomAttribute3
                            divisionInfo = division.CustomAttribute3
                        Case enumGetDivisionInfoType.CustomAttribute4
                            divisionInfo = division.CustomAttribute4
                        Case enumGetDivisionInfoType.CustomAttribute5
                            divisionInfo = division.CustomAttribute5
                        ' Every enumGetDivisionInfoType member has a case, so only an out-of-range
                        ' value gets here.
                        Case Else
                            Throw New Exception(String.Format("DivisionGetInfoTypeの{0}は実装されていません", divisionGetInfoType.ToString))
                    End Select
                Else
                    '部署情報がない場合
                    Throw New Exception("部署情報が取得できませんでした")
                End If

            Else
                '部署情報がない場合
                Throw New Exception("部署情報が取得できませんでした")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return divisionInfo

    End Function

    ''' <summary>
    ''' グループ情報を取得する
    ''' </summary>
    ''' <param name="groupNo">グループ番号</param>
    ''' <param name="groupGetInfoType">取得する情報タイプ</param>
    ''' <returns>グループ情報</returns>
    Public Shared Function GetGroupInfo(ByVal groupNo As String, Optional ByVal groupGetInfoType As enumGetGroupInfoType = enumGetGroupInfoType.GroupName) As String
        'グループ番号が""or nullなら""を返す
        Dim groupInfo As String = ""
        Try
            ' An empty group number returns "" without touching preferences or the facade.
            If String.IsNullOrEmpty(groupNo) Then
                Return ""
            End If

            'DB接続情報取得
            Dim connection As String = EVPreference.Current.GetPreference("wf_connection_string_jinji")

            'dll上定義されているProviderタイプを取得
            Dim lenumProviderType As basAdvCommon.enumProviderType
            ' This is the same provider mapping as the user and division lookups.
            Select Case EVPreference.Current.GetPreference("wf_provider_name_jinji").ToUpper()
                Case "SQLSERVER"
                    lenumProviderType = basAdvCommon.enumProviderType.SQLOLEDB
                Case "DB2"
                    lenumProviderType = basAdvCommon.enumProviderType.IBMDA400
                Case "ORACLE"
                    lenumProviderType = basAdvCommon.enumProviderType.OraOLEDB
            End Select

            'ユーザーアクセスファザードの作成
            Dim accessFacade As New UserAccessFacade.AFUserAccessFacade(connection, lenumProviderType.ToString)

            'グループクエリーオブジェクトにグループ番号を設定
            Dim groupQuery As New EVGroupQuery
            ' The query looks up the group number with an equality condition.
            groupQuery.ConditionColumn = EVGroupQueryColumn.Group_No
            groupQuery.ConditionOperator = EVConditionOperator.Eq
            groupQuery.ConditionValue = groupNo
            Dim groups As List(Of IGroup) = accessFacade.GetGroups(groupQuery, False)

            'グループ情報があるかチェック
            If groups IsNot Nothing Then
                ' A Nothing list or an empty list throws the group not-found message; otherwise
                ' the first group is read.
                If groups.Count > 0 Then
                    'グループ情報の一件目を取り出す
                    Dim group As EVGroup = groups(0)
                    '希望情報を返す
                    Select Case groupGetInfoType
                        Case enumGetGroupInfoType.GroupName
                            groupInfo = group.Name
                        ' Any value other than GroupName, including out-of-range numbers, throws
                        ' here.
                        Case Else
                            Throw New Exception(String.Format("groupGetInfoTypeの{0}は実装されていません", groupGetInfoType.ToString))
                    End Select
                Else
                    'グループ情報がない場合
                    Throw New Exception("グループ情報が取得できませんでした")
                End If

            Else
                'グループ情報がない場合
                Throw New Exception("グループ情報が取得できませんでした")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return groupInfo
    End Function

    ''' <summary>
    ''' 現在設定されている言語コードを取得する
    ''' </summary>
    Public Shared Function mGetLanguageCode() As String
        ' Creates a new Theme on each call and returns its MyLanguageCode. No value is cached in
        ' this class.
        Dim obj As New FENDADEX.EV.Portal.Config.Theme
        Return obj.MyLanguageCode
    End Function

    ''' <summary>
    ''' 現在設定されている色の名称を取得する
    ''' </summary>
    Public Shared Function mGetMyColorName() As String
        ' Same pattern as mGetLanguageCode: a new Theme each call, returning its MyColorName.
        Dim obj As New FENDADEX.EV.Portal.Config.Theme
        Return obj.MyColorName
    End Function

End Class
