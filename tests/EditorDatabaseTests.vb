Imports afCommon
Imports afCommon.AdvCommonDefine
Imports AdvFormEditor
Imports System.Windows.Forms

''' <summary>
''' The editor's database classes over SqlClient and the SQL Server stand-in (tests/App.config). Each test uses its own
''' form numbers and table names and first removes what an earlier run left.
''' </summary>
Public Class EditorDatabaseTests
    ''' <summary>Runs SQL through afCommon's AdvDataAccess, with the values as @p0, @p1, ...</summary>
    Private Shared Sub mExec(ByVal vstrSQL As String, ParamArray vaobjValue() As Object)
        ' A fresh AdvDataAccess is used per call, so no parameters, reader or transaction carry
        ' over from one statement to the next.
        Dim objADO As New AdvDataAccess
        Dim strError As String = Nothing
        ' Value i is bound as "@p" & i, so the SQL must name its placeholders @p0, @p1, ... in the
        ' order the values are given.
        For intI As Integer = 0 To vaobjValue.Length - 1
            objADO.ParameterAdd("@p" & intI, vaobjValue(intI))
        Next
        ' The table-name argument is left empty because only the statement's success is checked;
        ' on failure the ByRef message becomes the assertion text.
        Assert.True(objADO.AdvParamDataSetOpen(ADV_STR_DBCONNECT, vstrSQL, "", strError), strError)
    End Sub

    ''' <summary>The rows of a query on one form number (@p0), columns joined by "|" and rows by ";"</summary>
    Private Shared Function mRows(ByVal vstrSQL As String, ByVal vstrFormNo As String) As String
        Dim objADO As New AdvDataAccess
        Dim objDr As IDataReader = Nothing
        Dim strError As String = Nothing
        Dim objRows As New List(Of String)
        objADO.ParameterAdd("@p0", vstrFormNo)
        Assert.True(objADO.AdvParamDataReaderOpen(ADV_STR_DBCONNECT, vstrSQL, strError), strError)
        objADO.AdvDataReaderGet(objDr)
        ' Every column is turned into text with CStr, so a query here should not return a NULL
        ' column, which CStr cannot convert from DBNull.Value. For example, rows (R1, 1) and (R2,
        ' 2) give "R1|1;R2|2", and no rows give "".
        Do While objDr.Read()
            objRows.Add(String.Join("|", Enumerable.Range(0, objDr.FieldCount).Select(Function(i) CStr(objDr(i)))))
        Loop
        ' No transaction is open, so closing the reader also closes the connection the open made.
        objADO.AdvDataReaderClose()
        Return String.Join(";", objRows)
    End Function

    ''' <summary>Removes a form's rows from the tables the tests write</summary>
    Private Shared Sub mDeleteForm(ByVal vstrFormNo As String)
        ' Clears all five tables the tests write for that form number, so each test starts from
        ' the same state whatever an earlier or failed run left.
        mExec("delete from EDITOR_LAYOUT_REGIST where EDITOR_REGIST_FormNum = @p0", vstrFormNo)
        mExec("delete from EDITOR_HISTORY_DATA where EDITOR_HISTORY_FormNo = @p0", vstrFormNo)
        mExec("delete from FORM_MST where FORM_FormNum = @p0", vstrFormNo)
        mExec("delete from FORM_ROUTE where FORMR_FormNum = @p0", vstrFormNo)
        mExec("delete from FORM_USER where FORMU_FormNum = @p0", vstrFormNo)
    End Sub

    <Fact>
    Public Sub LayoutCreatedIsReadBackAndAFormWithoutOneIsNotFound()
        Dim objLayout As New clsAdvEditLayoutRegistData With {.FormNo = "T4L1", .LayoutFile = "<clsForm>申請</clsForm>"}
        Dim strError As String = Nothing
        Dim strLayout As String = Nothing
        mDeleteForm("T4L1")
        ' 1 回目は実行用・履歴用を追加し、2 回目は両方を更新する
        Assert.True(objLayout.mCreateData(strError), strError)
        objLayout.LayoutFile = "<clsForm>申請 2</clsForm>"
        Assert.True(objLayout.mCreateData(strError), strError)
        ' Regain 0 and 1 both give the second layout, so the second save replaced both rows
        ' instead of adding more.
        For intRegain As Integer = 0 To 1
            Assert.True(objLayout.mGetRegistLayoutFile("T4L1", intRegain, strLayout, strError), strError)
            Assert.Equal("<clsForm>申請 2</clsForm>", strLayout)
        Next
        ' T4L0 is never written by these tests, so it stands for a form without a layout; the
        ' failure message is checked word for word.
        Assert.False(objLayout.mGetRegistLayoutFile("T4L0", 0, strLayout, strError))
        Assert.Equal("指定されたフォーム番号のレイアウトファイルは見つかりませんでした", strError)
    End Sub

    <Fact>
    Public Sub LayoutCopyUpdateAndDeleteChangeLaterReads()
        Dim objLayout As New clsAdvEditLayoutRegistData With {.FormNo = "T4L2", .LayoutFile = "A"}
        Dim strError As String = Nothing
        Dim strLayout As String = Nothing
        mDeleteForm("T4L2")
        Assert.True(objLayout.mCreateData(strError), strError)
        ' 履歴用 (1) をコピー (2) へ: 1 回目は追加、更新後の 2 回目は上書き
        Assert.True(objLayout.mCopyRegistLayoutFile("T4L2", strError), strError)
        Assert.True(objLayout.mGetRegistLayoutFile("T4L2", 2, strLayout, strError), strError)
        Assert.Equal("A", strLayout)
        ' Only the Regain 1 row is updated: the read at Regain 0 below still gives "A", while the
        ' copy to 2 picks up "B".
        objLayout.Regain = 1
        objLayout.LayoutFile = "B"
        Assert.True(objLayout.mUpdateLayoutData(strError), strError)
        Assert.True(objLayout.mCopyRegistLayoutFile("T4L2", strError), strError)
        Assert.True(objLayout.mGetRegistLayoutFile("T4L2", 2, strLayout, strError), strError)
        Assert.Equal("B", strLayout)
        Assert.True(objLayout.mGetRegistLayoutFile("T4L2", 0, strLayout, strError), strError)
        Assert.Equal("A", strLayout)
        ' 削除はすべての Regain の行を消す
        Assert.True(objLayout.mDeleteLayoutData(strError), strError)
        Assert.False(objLayout.mGetRegistLayoutFile("T4L2", 0, strLayout, strError))
        Assert.False(objLayout.mGetRegistLayoutFile("T4L2", 2, strLayout, strError))
    End Sub

    <Fact>
    Public Sub HistoryIsInsertedUpdatedOnlyByANewerDateAndListed()
        ' RegDate is text in "yyyy/MM/dd HH:mm" form, and the later registrations are judged
        ' against it.
        Dim objHistory As New clsAdvEditHistoryData With {.FormNo = "T4H1", .Table = "T4_H1", .Aspx = "T4H1.aspx", .RegDate = "2024/05/01 10:00"}
        Dim blnInsert As Boolean
        Dim strError As String = Nothing
        Dim objList As ArrayList = Nothing
        mDeleteForm("T4H1")
        mExec("insert into FORM_MST (FORM_FormNum, FORM_FormName) values (@p0, @p1)", "T4H1", "履歴の申請")
        ' mDeleteForm removed any history row, so the first registration must report an insert.
        Assert.True(objHistory.mRegistFormData(blnInsert, strError), strError)
        Assert.True(blnInsert)
        ' 古い日付では変わらず、新しい日付で更新される
        objHistory.Table = "T4_OLD"
        objHistory.RegDate = "2024/04/30 10:00"
        Assert.True(objHistory.mRegistFormData(blnInsert, strError), strError)
        Assert.False(blnInsert)
        Assert.Equal("T4_H1", mRows("select EDITOR_HISTORY_Table from EDITOR_HISTORY_DATA where EDITOR_HISTORY_FormNo = @p0", "T4H1"))
        objHistory.Table = "T4_NEW"
        objHistory.RegDate = "2024/06/01 09:30"
        Assert.True(objHistory.mRegistFormData(blnInsert, strError), strError)
        Assert.False(blnInsert)

        Assert.True(objHistory.mGetFormRegistHistory(objList, strError), strError)
        ' Single fails on zero or several T4H1 entries, so this also shows that the updates did
        ' not add a second history row.
        Dim objItem As clsAdvGeneHistory = objList.Cast(Of clsAdvGeneHistory).Single(Function(p) p.pstrFormNo = "T4H1")
        Assert.Equal({"履歴の申請", "T4_NEW", "T4H1.aspx"}, {objItem.pstrFormName, objItem.pstrTable, objItem.pstrFileName})
        ' The date is compared after parsing, so the stored text may take any format that parses
        ' to 1 June 2024 09:30.
        Assert.Equal(#6/1/2024 9:30:00 AM#, Date.Parse(objItem.pstrRegDate))
    End Sub

    <Fact>
    Public Sub FormRegisteredFromTheWindowIsListedOpenedAndDeleted()
        mDeleteForm("T10W")
        mExec("insert into FORM_MST (FORM_FormNum, FORM_FormName) values (@p0, @p1)", "T10W", "窓の申請")
        Using frmMain As New frmAdvEditMain
            frmMain.Show()
            ' Puts the form number into the window's text box so that the menu commands act on
            ' T10W.
            frmMain.Controls.Find("txtFormNo", True)(0).Text = "T10W"
            ' A label block gives the registered layout something that can be checked after it is
            ' reopened.
            pobjFormController.AddBlock(clsDefinition.enumBlockType.LabelBlock)
            Dim mnuFile = DirectCast(frmMain.MainMenuStrip.Items("mnuFile"), ToolStripMenuItem).DropDownItems
            ' 登録、一覧、新規作成の後に登録済みのレイアウトを開く
            Dim astrMessage = MobileGenerationTests.mMessages(Sub() Array.ForEach({"mnuRegist", "mnuRegistList", "mnuNew", "mnuRegistOpen"}, Sub(p) mnuFile(p).PerformClick()))
            Assert.Equal(2, astrMessage.Length)
            Assert.Equal(ADV_ERR_CREATE, astrMessage(0))
            Assert.Contains(vbLf & "T10W　窓の申請　", astrMessage(1))
            ' After New, block 1 is the label block again, so it came from the layout that
            ' mnuRegistOpen loaded.
            Assert.Equal(clsDefinition.enumBlockType.LabelBlock, pobjAdvForm.pobjBlock(1).penumBlockType)
            ' 削除の後は開けない
            astrMessage = MobileGenerationTests.mMessages(Sub() Array.ForEach({"mnuRegistDel", "mnuRegistOpen"}, Sub(p) mnuFile(p).PerformClick()))
            ' Deleting shows no message; the open afterwards gives the not-found text wrapped in
            ' ADV_ERR_UPDEDITLOAD, and the history row is gone as well.
            Assert.Equal({String.Format(ADV_ERR_UPDEDITLOAD, "指定されたフォーム番号のレイアウトファイルは見つかりませんでした")}, astrMessage)
            Assert.Equal("", mRows("select EDITOR_HISTORY_FormNo from EDITOR_HISTORY_DATA where EDITOR_HISTORY_FormNo = @p0", "T10W"))
        End Using
    End Sub

    <Fact>
    Public Sub TableIsCreatedFromItsSqlAndDropped()
        Dim objTable As New clsAdvTableCreate
        Dim strError As String = Nothing
        ' A table left by an earlier run is dropped first, so the create below starts from
        ' nothing.
        If clsAdvTableCreate.mChkTableExist("T4_TABLE") Then objTable.mDropTable("T4_TABLE", strError)
        Assert.False(clsAdvTableCreate.mChkTableExist("T4_TABLE"))
        ' The generated SQL for an empty control list is run as it stands, with no parameters.
        mExec(clsAdvTableCreate.mGetCreateTableSQL("T4_TABLE", New List(Of Entity.Control.clsControl)))
        Assert.True(clsAdvTableCreate.mChkTableExist("T4_TABLE"))
        Assert.True(objTable.mDropTable("T4_TABLE", strError), strError)
        Assert.False(clsAdvTableCreate.mChkTableExist("T4_TABLE"))
    End Sub

    <Fact>
    Public Sub FormExistsAndItsTablesCountAsUsedByOtherForms()
        Dim strError As String = Nothing
        mDeleteForm("T4C1")
        ' FORM_TableName holds a comma-separated list, and T4_SUB is its second entry.
        mExec("insert into FORM_MST (FORM_FormNum, FORM_TableName) values (@p0, @p1)", "T4C1", "T4_MAIN,T4_SUB")
        ' Spaces around the form number do not stop it from being found.
        Assert.True(mCheckFormExist(" T4C1 ", strError))
        Assert.False(mCheckFormExist("T4C0", strError))
        ' The second argument is the form to leave out, and table names match without regard to
        ' case. "t4_sub" is found in T4C1's list when T4C0 is left out (1), but not when T4C1
        ' itself is left out (0), and a table no form lists gives 0.
        Assert.Equal(1S, mCheckDBTableUsed("t4_sub", "T4C0", strError))
        Assert.Equal(0S, mCheckDBTableUsed("T4_SUB", "T4C1", strError))
        Assert.Equal(0S, mCheckDBTableUsed("T4_OTHER", "T4C0", strError))
    End Sub

    <Fact>
    Public Sub UpdateDataRewritesTheFormWithItsRoutesAndUsers()
        Dim strError As String = Nothing
        mDeleteForm("T4U1")
        mExec("insert into FORM_MST (FORM_FormNum, FORM_FormName) values (@p0, @p1)", "T4U1", "旧")
        mExec("insert into FORM_ROUTE (FORMR_FormNum, FORMR_RouteNum, FORMR_Order) values (@p0, 'R9', 1)", "T4U1")
        mExec("insert into FORM_USER (FORMU_FormNum, FORMU_Attr, FORMU_ObjNum) values (@p0, '3', 'U9')", "T4U1")
        Dim objEdit As New clsAdvEditorFormDataEdit With {.mstrFormID = "T4U1", .mstrFormName = "経費's申請", .mshtFormType = 1, .mstrDBTableName = "T4_U1",
                                                          .mstrRouteID = "R1'R2", .mshtUsableFlg = 1, .mstrLimitUserID = "U1", .mstrLimitSecID = "D1'D2",
                                                          .mshtSecLeaderFlg = 1, .mastrUserCustom = {"", "", "C2", "", "", ""}}
        Assert.True(objEdit.mUpdateData(strError), strError)
        ' The apostrophe in the name is stored unchanged, and the type and table name are stored
        ' as given.
        Assert.Equal("経費's申請|1|T4_U1", mRows("select FORM_FormName, FORM_FormType, FORM_TableName from FORM_MST where FORM_FormNum = @p0", "T4U1"))
        ' Route IDs are split at the single quote: "R1'R2" becomes R1 at order 1 and R2 at order
        ' 2, and the old R9 row is gone.
        Assert.Equal("R1|1;R2|2", mRows("select FORMR_RouteNum, FORMR_Order from FORM_ROUTE where FORMR_FormNum = @p0 order by FORMR_Order", "T4U1"))
        ' "D1'D2" splits the same way into two attribute 1 rows that carry leader flag 1. The
        ' third custom entry C2 becomes attribute 102 and U1 becomes attribute 3, both with flag
        ' 0. Empty custom entries add no row and U9 is removed, and the expected order 1, 102, 3
        ' shows Attr sorting as text.
        Assert.Equal("1|D1|1;1|D2|1;102|C2|0;3|U1|0", mRows("select FORMU_Attr, FORMU_ObjNum, FORMU_LeaderFlg from FORM_USER where FORMU_FormNum = @p0 order by FORMU_Attr, FORMU_ObjNum", "T4U1"))
        ' 引数のフォーム番号は番号のないオブジェクトでも、フォームとルートの書換えに使われる
        objEdit = New clsAdvEditorFormDataEdit With {.mstrFormName = "新", .mstrRouteID = "R3"}
        ' The argument T4U1 is used although the object has no mstrFormID, and the single joined
        ' row shows that R3 replaced both earlier routes.
        Assert.True(objEdit.mUpdateData(strError, "T4U1"), strError)
        Assert.Equal("新|R3", mRows("select FORM_FormName, FORMR_RouteNum from FORM_MST join FORM_ROUTE on FORMR_FormNum = FORM_FormNum where FORM_FormNum = @p0", "T4U1"))
        ' ルートのないフォームも保存できる
        objEdit = New clsAdvEditorFormDataEdit With {.mstrFormName = "新"}
        ' A form with no route ID at all still saves.
        Assert.True(objEdit.mUpdateData(strError, "T4U1"), strError)
    End Sub

    <Fact>
    Public Sub UpdateFailingPartWayIsRolledBack()
        Dim strError As String = Nothing
        mDeleteForm("T4R1")
        mExec("insert into FORM_MST (FORM_FormNum, FORM_FormName) values (@p0, @p1)", "T4R1", "旧")
        mExec("insert into FORM_ROUTE (FORMR_FormNum, FORMR_RouteNum, FORMR_Order) values (@p0, 'R9', 1)", "T4R1")
        ' 公開範囲 (FORMO_MST) の登録が失敗する。FORM_MST の更新と FORM_ROUTE の書換えの後なので、どちらも取り消される
        mExec("create trigger if not exists T4R1_FAIL before insert on FORMO_MST when new.FORMO_FormNum = 'T4R1' begin select raise(abort, 'T4R1'); end")
        Dim objEdit As New clsAdvEditorFormDataEdit With {.mstrFormID = "T4R1", .mstrFormName = "新", .mstrRouteID = "R1"}
        ' The failure must come back as False with a message, not as an exception.
        Assert.False(objEdit.mUpdateData(strError))
        Assert.Equal("旧", mRows("select FORM_FormName from FORM_MST where FORM_FormNum = @p0", "T4R1"))
        Assert.Equal("R9", mRows("select FORMR_RouteNum from FORM_ROUTE where FORMR_FormNum = @p0", "T4R1"))
    End Sub
End Class
