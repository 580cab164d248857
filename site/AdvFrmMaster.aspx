<%@ Page Language="VB" %>
<%@ Import Namespace="FENDADEX.EV.AF.Form.Master" %>
<%@ Import Namespace="FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster" %>
<script runat="server">
    ' マスタ参照の検索画面の例：検索条件の入力域と、検索(POST)時の一覧
    ' (一覧を読めない場合はエラーメッセージと空の一覧)
    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim objMaster As New clsAdvFrmMaster( _
            {New clsAdvFrmMasterItem(enumMasterItemType.Key, "コード", "25%", True, True, "CODE", "", enumMasterItemDisplayType.None, 1), _
             New clsAdvFrmMasterItem(enumMasterItemType.Display, "名称", "75%", True, True, "NAME", "", enumMasterItemDisplayType.None, 2)}, _
            {New clsAdvFrmMasterSearch("コード", enumMasterSearchType.CharType, enumMasterSearchOption.NotOption, enumMasterSearchOption.NotOption, True, "CODE", "", ""), _
             New clsAdvFrmMasterSearch("名称", enumMasterSearchType.CharType, enumMasterSearchOption.VagueOption, enumMasterSearchOption.VagueOption, True, "NAME", "", ""), _
             New clsAdvFrmMasterSearch("単価", enumMasterSearchType.NumberType, enumMasterSearchOption.RangeOption, enumMasterSearchOption.RangeOption, True, "PRICE", "", ""), _
             New clsAdvFrmMasterSearch("登録日", enumMasterSearchType.DateType, enumMasterSearchOption.NotOption, enumMasterSearchOption.NotOption, True, "REGDATE", "", "")}, _
            False, enumMasterSearchCondition.SearchAnd, enumTableViewType.Table, "M_ITEM", enumDBType.SQLServer, _
            "127.0.0.1", "sa", "", "MASTER", "", True, "", enumRefDBAuthType.AuthSQL)
        plcSearch.Controls.Add(objMaster.mGetSearchTable())
        clsAdvFrmMaster.mCreateSearchCheckScript(Me)
        If Request.HttpMethod <> "POST" Then Return

        Dim strMessage As String = ""
        Dim objList As HtmlTable
        Try
            If Not objMaster.mCheckSearchCondition(strMessage) Then Throw New Exception(strMessage)
            objMaster.mSetSearchCondition()
            objList = objMaster.mGetMasterTable(Nothing, 1, "", True, 0)
        Catch ex As Exception
            lblMessage.InnerText = ex.Message
            objList = clsAdvFrmMaster.mCreateErrorNullHtmlTable(objMaster.paobjMasterItem, 5)
        End Try
        plcList.Controls.Add(objList)
    End Sub
</script>
<html>
<head><title>Master</title></head>
<body>
<form id="frmMaster" runat="server">
<asp:PlaceHolder id="plcSearch" runat="server" />
<span id="lblMessage" runat="server"></span>
<asp:PlaceHolder id="plcList" runat="server" />
</form>
<script type="text/javascript">function mSearchButtonClick() { document.forms[0].submit(); }</script>
</body>
</html>
