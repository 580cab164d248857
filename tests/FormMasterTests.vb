Imports System.IO
Imports System.Xml.Serialization
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
Imports FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess

''' <summary>
''' Checks the master-form helpers through their visible output. Connection strings are checked for
''' each database kind and sign-in mode. A master object is sent through XML serialization, and the
''' test checks that the plain password stays out of the XML yet can be read back. The search panel
''' and its check script are rendered into one page and matched as HTML, and the master-refer script
''' is checked for a known job and an unknown one. Last come byte-limited truncation and applicant
''' lookups over jobs and users, including the exceptions for unknown ones.
''' </summary>
Public Class FormMasterTests
    <Fact>
    Public Sub ConnectStringPerDatabaseAndAuth()
        ' The server argument " S " comes out as "S", so surrounding spaces are trimmed, and SQL
        ' sign-in writes uid, pwd and the catalog.
        Assert.Equal("Provider=SQLOLEDB;server=S;uid=U;pwd=P;Initial Catalog=D;", mGetConnectString(enumDBType.SQLServer, " S ", "U", "P", "D", enumRefDBAuthType.AuthSQL))
        ' With Windows sign-in and an empty database name, only server and SSPI are written, and
        ' the user and password passed in are left out.
        Assert.Equal("Provider=SQLOLEDB;server=S;Integrated Security=SSPI;", mGetConnectString(enumDBType.SQLServer, "S", "U", "P", "", enumRefDBAuthType.AuthWindows))
        ' Oracle ignores the database argument and uses the server as the data source.
        Assert.Equal("Provider=OraOLEDB.ORACLE;DATA Source=S;User ID=U;Password=P;", mGetConnectString(enumDBType.Oracle, "S", "U", "P", "D", enumRefDBAuthType.AuthSQL))
        ' DB2 swaps the roles: the database becomes Data Source, the server becomes Location, and
        ' there is no trailing semicolon.
        Assert.Equal("Provider=IBMDADB2;Data Source=D;Location=S;UID=U;PWD=P", mGetConnectString(enumDBType.DB2, "S", "U", "P", "D", enumRefDBAuthType.AuthSQL))
    End Sub

    <Fact>
    Public Sub PasswordThroughXmlStaysEncrypted()
        ' The password mixes double-byte and ASCII characters, so the round trip also shows that
        ' the encoding keeps non-ASCII text intact.
        Dim objMaster As New clsAdvFrmMaster(Nothing, Nothing, False, enumMasterSearchCondition.SearchAnd, enumTableViewType.Table, "M_ITEM", _
                                             enumDBType.SQLServer, "127.0.0.1", "sa", "秘密pass", "DB", "", True, "", enumRefDBAuthType.AuthSQL)
        Dim objSerializer As New XmlSerializer(GetType(clsAdvFrmMaster))
        Dim objWriter As New StringWriter
        objSerializer.Serialize(objWriter, objMaster)
        Assert.DoesNotContain("秘密pass", objWriter.ToString)

        ' Deserialize returns Object, so this assignment relies on implicit narrowing.
        Dim objRead As clsAdvFrmMaster = objSerializer.Deserialize(New StringReader(objWriter.ToString))
        ' The object read back must still decode to the exact original password.
        Assert.Equal("秘密pass", objRead.DecodePassword)
        ' The connection string built after reading matches the SQL-sign-in format of the first
        ' test, with the decoded password in place.
        Assert.Equal("Provider=SQLOLEDB;server=127.0.0.1;uid=sa;pwd=秘密pass;Initial Catalog=DB;", objRead.pstrConnectionString)
    End Sub

    <Fact>
    Public Sub SearchPanelAndItsCheckScript()
        ' The fifth constructor argument False marks the second item as not displayed, and the
        ' last two strings are the initial from and to values.
        Dim objMaster As New clsAdvFrmMaster With {.paobjMasterSearch = {
            New clsAdvFrmMasterSearch("名称", enumMasterSearchType.CharType, enumMasterSearchOption.VagueOption, enumMasterSearchOption.VagueOption, True, "NAME", "abc", ""),
            New clsAdvFrmMasterSearch("非表示", enumMasterSearchType.CharType, enumMasterSearchOption.NotOption, enumMasterSearchOption.NotOption, False, "HIDE", "", ""),
            New clsAdvFrmMasterSearch("金額", enumMasterSearchType.NumberType, enumMasterSearchOption.RangeOption, enumMasterSearchOption.RangeOption, True, "AMOUNT", "1", "9"),
            New clsAdvFrmMasterSearch("日付", enumMasterSearchType.DateType, enumMasterSearchOption.NotOption, enumMasterSearchOption.NotOption, True, "DT", "", "")}}
        ' Only the first control of the page is rendered, so the search table and the registered
        ' check script must both end up inside it.
        Dim objPage = mCreatePage()
        objPage.Controls(0).Controls.Add(objMaster.mGetSearchTable())
        mCreateSearchCheckScript(objPage)
        Dim strHtml As String = mRender(objPage.Controls(0))
        ' 表示項目だけが連番のIDを持ち、ラベルと見出しは言語(ja)のリソースから
        Assert.DoesNotContain("HIDE", strHtml)
        ' Worked numbering: NAME gets 1, the hidden HIDE gets no number, so AMOUNT gets 2 and DT
        ' gets 3; the vague option adds a checked box.
        Assert.Contains("<td class=""label_left"">名称</td><td class=""label_right""><input name=""NAME1"" id=""NAME1"" type=""text"" class=""wf_InputM"" value=""abc"" />" &
                        "<input name=""CheckNAME1"" id=""CheckNAME1"" type=""checkbox"" checked=""checked"" /><Label id=""LabelNAME1"" for=""CheckNAME1"">あいまい検索</Label></td>", strHtml)
        ' A range item renders a From and a To box joined by a tilde label, holding "1" and "9".
        Assert.Contains("<input name=""FromAMOUNT2"" id=""FromAMOUNT2"" type=""text"" class=""wf_Input_150"" value=""1"" /><Label>～</Label>" &
                        "<input name=""ToAMOUNT2"" id=""ToAMOUNT2"" type=""text"" class=""wf_Input_150"" value=""9"" />", strHtml)
        ' A date item checks its input on blur and gets a calendar button whose target ID is
        ' HTML-encoded inside the onclick.
        Assert.Contains("<input name=""DT3"" id=""DT3"" type=""text"" class=""wf_Input_date"" onblur=""javascript:mCheckInputDate();"" value="""" />", strHtml)
        Assert.Contains("type=""button"" advCheckType=""date"" onclick=""javascript:mOpenCalendar(&#39;DT3&#39;);"" value=""参照"" />", strHtml)
        ' The object is built without a search condition, yet the And radio is the checked one.
        Assert.Contains("<td colspan=""2"" class=""label_right""><table><tr><td width=""100%""></td>" &
                        "<td><input value=""rdoSearchAnd"" id=""rdoSearchAnd"" type=""radio"" checked=""checked"" name=""rdoSearchCondition"" />", strHtml)
        ' The search button returns early when mInputErrorCheck returns false, so a search never
        ' starts on invalid input.
        Assert.Contains("<input name=""btnSearch"" id=""btnSearch"" type=""button"" value=""検索"" onclick=""javascript:try{if(mInputErrorCheck() == false) return false; mSearchButtonClick();}catch(e){}"" />", strHtml)
        ' ボタンが呼ぶチェック関数
        Assert.Contains("function mInputErrorCheck()", strHtml)
        Assert.Contains("strData = mGetFigureString(strData, 47, false);", strHtml)
        Assert.Contains("alert(WFS_STR_MSG_WRONGDATE);", strHtml)
        Assert.Contains("input.value = mExchangeDateMMDD(strData);", strHtml)
    End Sub

    <Fact>
    Public Sub OpenMasterReferScriptCarriesTheJobsFormNumber()
        Dim objPage = mCreatePage()
        ' Job 1 has a form number, so the script builds the refer page URL, with the form number
        ' already URL-encoded in the query.
        mCreatemOpenMasterReferScript(1, objPage)
        Dim strHtml As String = mRender(objPage.Controls(0))
        Assert.Contains("function mOpenMasterRefer(vstrOpenType, vstrKeyCtrlName, vstrDisplayCtrlName, vstrCtrlID)", strHtml)
        Assert.Contains("strPath = strPath + ""?CTRL="" + vstrCtrlID + ""&FORMID="" + ""F+01%26"";", strHtml)
        Assert.Contains("width = ""800"";", strHtml)
        Assert.Contains("function mClearMasterRefer(vstrKeyCtrlName, vstrDisplayCtrlName)", strHtml)
        ' No alert is emitted when the form number is found.
        Assert.DoesNotContain("alert(", strHtml)
    End Sub

    <Fact>
    Public Sub OpenMasterReferScriptAlertsForAnUnknownJob()
        Dim objPage = mCreatePage()
        ' Job 99 has no form number, so the function only alerts on load and the script carries no
        ' refer page path.
        mCreatemOpenMasterReferScript(99, objPage)
        Dim strHtml As String = mRender(objPage.Controls(0))
        Assert.Contains("alert(""フォーム番号の取得でエラーが発生した為、マスタ参照画面を呼び出すことはできません"");", strHtml)
        Assert.Contains("window.attachEvent(""onload"", mOpenMasterRefer);", strHtml)
        Assert.DoesNotContain("AdvFrmMaster.aspx", strHtml)
    End Sub

    <Fact>
    Public Sub LeftBCutsAtADoubleByteBoundaryWithinTheBytes()
        ' Three bytes hold one double-byte character and half of the next; the half character is
        ' dropped rather than split.
        Assert.Equal("あ", clsMethod.LeftB("あいう", 3))
    End Sub

    <Fact>
    Public Sub ApplyUserInfoFromTheJobAndTheDirectory()
        ' ジョブ1：代理なし、変更前部署D0　ジョブ2：代理U2(D2)、変更前部署なし
        Assert.Equal("山田 太郎", GetApplyUserInfoByEnum(enumApplyInitialType.UserName, 1, Nothing, enumApplyAgentType.Applicant, enumApplySectionChange.Another))
        ' A byte limit of 4 keeps only the first two double-byte characters of the full name.
        Assert.Equal("山田", GetApplyUserInfoByEnum(enumApplyInitialType.UserName, 1, 4, enumApplyAgentType.Applicant, enumApplySectionChange.Another))
        ' Job 1 has no agent, so asking for the agent yields the applicant's number, U1.
        Assert.Equal("U1", GetApplyUserInfoByEnum(enumApplyInitialType.UserNo, 1, Nothing, enumApplyAgentType.Agent, enumApplySectionChange.Another))
        Assert.Equal("sato", GetApplyUserInfoByEnum(enumApplyInitialType.LogonName, 2, Nothing, enumApplyAgentType.Agent, enumApplySectionChange.Another))
        Assert.Equal("旧総務部", GetApplyUserInfoByEnum(enumApplyInitialType.SectionName, 1, Nothing, enumApplyAgentType.Applicant, enumApplySectionChange.Original))
        ' Job 2 has no previous section, so asking for the original section falls back to the
        ' current one, D1.
        Assert.Equal("D1", GetApplyUserInfoByEnum(enumApplyInitialType.SectionNo, 2, Nothing, enumApplyAgentType.Applicant, enumApplySectionChange.Original))
        Assert.Equal("D1", GetApplyUserInfoByEnum(enumApplyInitialType.SectionNo, 1, Nothing, enumApplyAgentType.Agent, enumApplySectionChange.Another))
        ' Job 1 does have a previous section, so Original returns D0 even when the agent is asked
        ' for.
        Assert.Equal("D0", GetApplyUserInfoByEnum(enumApplyInitialType.SectionNo, 1, Nothing, enumApplyAgentType.Agent, enumApplySectionChange.Original))
        Assert.Equal("経理部", GetApplyUserInfoByEnum(enumApplyInitialType.SectionName, 2, Nothing, enumApplyAgentType.Agent, enumApplySectionChange.Original))
    End Sub

    <Fact>
    Public Sub ApplyUserInfoFailsForAnUnknownUserOrJob()
        ' Job 3's user cannot be resolved, so the lookup throws with the user-information message.
        Assert.Equal("ユーザー情報が取得できませんでした", Assert.ThrowsAny(Of Exception)(Function() GetApplyUserInfoByEnum(enumApplyInitialType.UserName, 3, Nothing, enumApplyAgentType.Applicant, enumApplySectionChange.Another)).Message)
        ' An unknown job throws instead, and its message carries the job number.
        Assert.Equal("ジョブ99が見つかりません", Assert.ThrowsAny(Of Exception)(Function() GetApplyUserInfoByEnum(enumApplyInitialType.UserName, 99, Nothing, enumApplyAgentType.Applicant, enumApplySectionChange.Another)).Message)
    End Sub
End Class
