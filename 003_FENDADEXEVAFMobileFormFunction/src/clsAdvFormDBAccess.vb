' Drives one form page from an XML settings file that sits next to the page. mGetDeSerializeData
' reads the settings, and most of the work after that loops over paobjDBAssociation in array
' order. mLoadFormData fetches saved values through the web service and gives each association its
' own DataTable. mInit sets per-stage read-only flags, builds and registers the client check
' function mFormCheckData, and then registers the calculation scripts. mGetApplyDataXML joins the
' fragment from every association into the apply XML. mInit stores the apply flag that
' mSetReadOnlyState reads later, so mInit has to run first.
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.Data
Imports System.IO
Imports System.Xml.Serialization
Imports System.Web.Security
Imports FENDADEX.MobileConnector.Workflow
''' <summary>
''' フォームDB連動設定
''' </summary>
<Serializable()> _
Public Class clsAdvFormDBAccess
    ''' <summary>
    ''' DB連動設定
    ''' </summary>
    Private _paobjDBAssociation As clsAdvDBAssociation()
    ''' <summary>
    ''' DB連動設定
    ''' </summary>
    Public Property paobjDBAssociation() As clsAdvDBAssociation()
        Get
            Return _paobjDBAssociation
        End Get
        Set(ByVal value As clsAdvDBAssociation())
            _paobjDBAssociation = value
        End Set
    End Property
    ''' <summary>
    ''' view or edit
    ''' </summary>
    Private _pblnIsApply As Boolean
    ''' <summary>
    ''' Html計算設定
    ''' </summary>
    Private _paobjCalculateSetting As clsAdvCalculateBase()
    ''' <summary>
    ''' Html計算設定
    ''' </summary>
    <XmlArrayItem(GetType(clsAdvCalculateAccount)), _
     XmlArrayItem(GetType(clsAdvCalculateSubtotal)), _
     XmlArrayItem(GetType(clsAdvCalculateSummary))> _
    Public Property paobjCalculateSetting() As clsAdvCalculateBase()
        Get
            ' XmlArrayItem names the three concrete subclasses, so XmlSerializer can read and
            ' write their elements inside this base-typed array.
            Return _paobjCalculateSetting
        End Get
        Set(ByVal value As clsAdvCalculateBase())
            _paobjCalculateSetting = value
        End Set
    End Property

    Public Sub New()
        ' Nothing is an accepted state here: mRegistCalculateScript then registers only the base
        ' calculation functions.
        _paobjCalculateSetting = Nothing
    End Sub

    ''' <summary>
    ''' シリアライズオブジェクトの読み込み
    ''' </summary>
    ''' <param name="vobjRequest">リクエスト</param>
    ''' <returns>clsAdvFormDBAccess</returns>
    Public Shared Function mGetDeSerializeData(ByVal vobjRequest As HttpRequest) As clsAdvFormDBAccess
        Dim strPhysicalPath As String
        strPhysicalPath = vobjRequest.PhysicalPath
        Dim strFileName As String
        ' The settings file path is the requested page's physical path plus a suffix, so
        ' Apply.aspx maps to Apply.aspx.Form.config in the same folder. A missing or unreadable
        ' file throws out of this method.
        strFileName = strPhysicalPath & ".Form.config"
        Return clsMethod.mDeSerializeObjectXMLFile(Of clsAdvFormDBAccess)(strFileName)
    End Function

#Region "DBデータロード"
    ''' <summary>
    ''' DBデータロード（Main)
    ''' </summary>
    ''' <param name="vintJobNumber">ジョブナンバー</param>
    ''' <param name="vstrUserNum">ユーザーナンバー</param>
    ''' <param name="vstrStageLabel">ステージラベル</param>
    ''' <param name="robjPage">ページ</param>
    ''' <param name="rstrErrorMessage">エラー内容</param>
    ''' <returns>正常終了：true、エラー：false</returns>
    Public Function mLoadFormData(ByVal vintJobNumber As Integer, _
                                ByVal vstrUserNum As String, _
                                ByVal vstrStageLabel As String, _
                                ByRef robjPage As System.Web.UI.Page, _
                                ByRef rstrErrorMessage As String) As Boolean
        ' Any exception inside the Try, including a Nothing paobjDBAssociation or a web-service
        ' failure, is turned into rstrErrorMessage and a False return.
        Dim blnRet As Boolean = True
        Dim robjDataSet As DataSet = New DataSet()
        Dim robjDataTable As DataTable
        Dim robjReader As System.IO.StringReader = Nothing
        Try

            Dim robjWs As clsAdvWsManager = New clsAdvWsManager(True)
            Dim strParamXml As String = ""
            Dim strReturnXml As String = ""
            ' The request XML carries the user, stage label and job number, and the service call
            ' uses the login ID and password held by the manager.
            strParamXml = clsMethod.mGetFormDataGetXML(vintJobNumber, vstrUserNum, vstrStageLabel)
            strReturnXml = robjWs.pobjWs.GetFormData(robjWs.pstrWSLoginID, robjWs.pstrWSPassWord, strParamXml)
            ' DataSetに変換
            robjReader = New System.IO.StringReader(strReturnXml)
            ' ReadXml builds tables from the structure of the reply, and each association then
            ' looks up its own table by pstrTableName.
            robjDataSet.ReadXml(robjReader)
            robjReader.Close()
            robjReader = Nothing
            
            ' フォームに展開
            Dim robjDB As clsAdvDBAssociation
            For Each robjDB In Me.paobjDBAssociation
                ' A table name missing from the reply gives Nothing here, and that Nothing is
                ' passed to mLoadDataTable as it is.
                robjDataTable = robjDataSet.Tables(robjDB.pstrTableName)
                robjDB.mLoadDataTable(robjDataTable, robjPage)
            Next
        Catch ex As Exception
            rstrErrorMessage = ex.Message
            blnRet = False
        End Try
        Return blnRet
    End Function
#End Region
#Region "DB申請処理"
    ''' <summary>
    ''' DB申請処理
    ''' </summary>
    ''' <param name="vobjPage">ページ</param>
    ''' <returns>申請XML</returns>
    Public Function mGetApplyDataXML(ByVal vobjPage As Page) As String
        ' Fragments are joined in configuration order. An exception ends the loop and is passed
        ' on to the caller.
        Dim blnRet As Boolean = True
        Dim robjWork As New StringBuilder
        Dim robjDB As clsAdvDBAssociation
        Try
            For Each robjDB In Me.paobjDBAssociation
                robjWork.Append(robjDB.mGetApplyData(vobjPage))
            Next
        Catch ex As Exception
            blnRet = False
            Throw
        End Try
        ' The fragments are joined with no separator and no enclosing element added here.
        Return robjWork.ToString
    End Function
#End Region
    ''' <summary>
    ''' Webフォームの各種設定を行うsample
    ''' </summary>
    ''' <param name="robjPage">画面</param>
    ''' <param name="vstrStageName">活性条件ステージ</param>
    ''' <param name="vblnIsApply">編集された状態 true：申請時のフォームを開いた時 false：通常時</param>
    ''' <param name="rstrErrorMessage">エラーメッセージ</param>
    ''' <returns>真偽値</returns>
    Public Function mInit(ByRef robjPage As Page, ByVal vstrStageName As String, ByVal vblnIsApply As Boolean, ByRef rstrErrorMessage As String) As Boolean
        Dim blnRet As Boolean = True
        ' The flag is kept on the instance because mSetReadOnlyState reads it later. If that
        ' method is called before mInit, it sees the default False.
        Me._pblnIsApply = vblnIsApply
        Try
            ' Gathers every input stage named by any association. A Nothing result adds nothing,
            ' and duplicates are removed below.
            Dim aryDistinctStage As List(Of String) = New List(Of String)
            For Each robjDB As clsAdvDBAssociation In Me.paobjDBAssociation
                Dim strCtrlInputStage() As String = robjDB.GetCtrlInputStage()
                If strCtrlInputStage IsNot Nothing Then
                    aryDistinctStage.AddRange(robjDB.GetCtrlInputStage())
                End If
            Next

            'かぶりのないstage取得
            Dim aryDistinct As IEnumerable(Of String)
            aryDistinct = aryDistinctStage.Distinct()

            ' 読み取り制限
            For Each strStage As String In aryDistinct.ToArray()
                For Each robjDB As clsAdvDBAssociation In Me.paobjDBAssociation
                    robjDB.SetCtrlIsReadOnly(strStage, vstrStageName, Me._pblnIsApply)
                Next
            Next


            ' Tabs only lay out the generated source while it is built. They are all removed
            ' before registration, so the output carries no indentation.
            Dim strTab As String = vbTab
            Dim robjBuilder As StringBuilder = New StringBuilder

            ' Repeterチェック用関数作成
            For Each robjDB As clsAdvDBAssociation In Me.paobjDBAssociation
                ' チェックスクリプト生成
                ' メインjsにて制御
                ' Page初期設定
                robjDB.Init(robjPage)

                robjBuilder.AppendLine(robjDB.CreateDetailBlankCheckFunction(strTab, robjPage).ToString())

            Next
            ' チェック関数作成
            robjBuilder.AppendLine(strTab & "function mFormCheckData(vintMode)")
            robjBuilder.AppendLine(strTab & "{")
            robjBuilder.AppendLine(strTab & vbTab & "var blnRet;")
            robjBuilder.AppendLine(strTab & vbTab & "var strMeg;")
            robjBuilder.AppendLine(strTab & vbTab & "var strName;")
            robjBuilder.AppendLine(strTab & vbTab & "var ctlError;")
            robjBuilder.AppendLine(strTab & vbTab & "var ctlRow = null;")
            robjBuilder.AppendLine(strTab & vbTab & "var ctlImg = null;")
            robjBuilder.AppendLine(strTab & vbTab & "blnRet = false;")
            robjBuilder.AppendLine(strTab & vbTab & "try{")
            ' Check scripts from each association are inserted inside the try block in association
            ' order.
            For Each robjDB As clsAdvDBAssociation In Me.paobjDBAssociation
                robjBuilder.AppendLine(robjDB.CreateCheckScript(strTab & vbTab, robjPage).ToString())
            Next
            robjBuilder.AppendLine(strTab & vbTab & "ctlRow = null;")
            robjBuilder.AppendLine(strTab & vbTab & "ctlImg = null;")
            robjBuilder.AppendLine(strTab & vbTab & "blnRet = true;")
            robjBuilder.AppendLine(strTab & vbTab & "return blnRet;")
            robjBuilder.AppendLine(strTab & vbTab & "}finally{")
            ' On failure, the finally block expands the row in ctlRow through ChangeRowDisplay. It
            ' then focuses ctlError if it is a drop-down, a writable text box or a textarea;
            ' otherwise it scrolls so the control sits 30 pixels below the top after 90 ms.
            robjBuilder.AppendLine(strTab & vbTab & vbTab & "if (!blnRet){")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "alert(strMeg);")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "if (ctlRow != null) {")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & vbTab & "ChangeRowDisplay(ctlRow, ctlImg, true);")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "}")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "if ( ctlError.type == ""select-one"" || ( ctlError.type == ""text"" && !ctlError.readOnly) || ctlError.type == ""textarea""){")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "ctlError.focus();")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & vbTab & "}else{")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "window.setTimeout(""window.scrollTo(0, "" + (ctlError.offsetTop - 30) + "")"", 90);")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & vbTab & "}")
            robjBuilder.AppendLine(strTab & vbTab & vbTab & "}")
            robjBuilder.AppendLine(strTab & vbTab & "}")
            robjBuilder.AppendLine(strTab & "}")

            ' The key check registers the check script at most once per page, even if mInit runs
            ' again. The final True makes the page wrap the script in script tags.
            If robjPage.ClientScript.IsStartupScriptRegistered("CheckScript") = False Then
                robjPage.ClientScript.RegisterStartupScript(robjPage.GetType(), "CheckScript", robjBuilder.ToString().Replace(vbTab, ""), True)
            End If

            ' Calculation scripts are registered last, after Init has been called on every
            ' association.
            Me.mRegistCalculateScript(robjPage)

        Catch ex As Exception
            rstrErrorMessage = ex.Message
            blnRet = False
        End Try
        Return blnRet
    End Function
    ''' <summary>
    ''' 書込み状態に変更
    ''' </summary>
    ''' <param name="robjPage">ページ</param>
    Public Sub mSetReadWriteState(ByRef robjPage As Page)
        Dim robjDB As clsAdvDBAssociation
        ' These two state setters have no Try, unlike mLoadFormData and mInit, so an exception
        ' from any association reaches the caller.
        For Each robjDB In Me.paobjDBAssociation
            robjDB.mSetReadWriteState(robjPage)
        Next
    End Sub
    ''' <summary>
    ''' 読取り状態に変更
    ''' </summary>
    ''' <param name="robjPage">ページ</param>
    Public Sub mSetReadOnlyState(ByRef robjPage As Page)
        Dim robjDB As clsAdvDBAssociation
        For Each robjDB In Me.paobjDBAssociation
            robjDB.mSetReadOnlyState(robjPage, Me._pblnIsApply)
        Next
    End Sub
    ''' <summary>
    ''' 計算スクリプトの登録
    ''' </summary>
    ''' <param name="robjPage">ページ</param>
    Public Sub mRegistCalculateScript(ByRef robjPage As Page)
        Dim blnIsculculate As Boolean = False
        ' A Nothing or empty settings array skips this block and leaves blnIsculculate False, so
        ' only the base functions are registered below.
        If Me.paobjCalculateSetting IsNot Nothing AndAlso paobjCalculateSetting.Length > 0 Then
            blnIsculculate = True
            Dim robjInitBuilder As New StringBuilder
            Dim robjBuilder As New StringBuilder
            robjBuilder.AppendLine("function mLoadCalculate()")
            robjBuilder.AppendLine("{")
            'BaseFunctionの登録
            clsAdvCalculateBase.RegistCalculateScriptBase(robjInitBuilder)
            '計算式ロード
            Dim aryCalculateSetting As List(Of clsAdvCalculateBase) = New List(Of clsAdvCalculateBase)
            ' Settings are reordered by type: accounts first, then subtotals, then summaries,
            ' keeping config order within each type. A setting of any other type is dropped.
            aryCalculateSetting.AddRange((From obj As clsAdvCalculateBase In paobjCalculateSetting Where obj.penumGetCalcType = clsDefinition.enumCalcType.AccountType).ToList)
            aryCalculateSetting.AddRange((From obj As clsAdvCalculateBase In paobjCalculateSetting Where obj.penumGetCalcType = clsDefinition.enumCalcType.SubtotalType).ToList)
            aryCalculateSetting.AddRange((From obj As clsAdvCalculateBase In paobjCalculateSetting Where obj.penumGetCalcType = clsDefinition.enumCalcType.SummaryType).ToList)

            For Each robjCalculateSetting As clsAdvCalculateBase In aryCalculateSetting
                Dim robjCtrlColumn As clsAdvCtrlColumn = Nothing
                Dim strHtmlID As String = robjCalculateSetting.pstrHTMLID
                'フォーム上に存在するか
                For Each robjDB As clsAdvDBAssociation In Me.paobjDBAssociation
                    If robjDB.paobjItem IsNot Nothing Then
                        For Each robjCtrl As clsAdvCtrlColumn In robjDB.paobjItem
                            If robjCtrl.pastrCtrlName IsNot Nothing Then
                                If (From ID As String In robjCtrl.pastrCtrlName Where ID = strHtmlID).Any Then
                                    robjCtrlColumn = robjCtrl
                                End If
                            End If
                        Next
                    End If
                Next

                If robjCtrlColumn IsNot Nothing Then
                    '参照フォーム上に存在するか
                    Dim aryReference() As String = Nothing
                    For Each robjCalculateSettingChild As clsAdvCalculateBase In paobjCalculateSetting
                        If robjCalculateSetting IsNot robjCalculateSettingChild Then
                            If robjCalculateSettingChild.pastrGetHTMLControlID IsNot Nothing Then
                                If (From row As String In robjCalculateSettingChild.pastrGetHTMLControlID Where row = strHtmlID).Any Then
                                    clsMethod.mArrayAdd(aryReference, robjCalculateSettingChild.pstrFunctionName)
                                End If
                            End If
                        End If
                    Next
                    'Function登録
                    robjCalculateSetting.RegistCalculateScript(robjInitBuilder, aryReference)
                    ' A read-only column still gets its function registered, but no call to it is
                    ' added inside mLoadCalculate.
                    If robjCtrlColumn.pblnIsReadOnly = False Then
                        robjCalculateSetting.RegistCalculateLoadScript(robjBuilder, aryReference)
                    End If
                End If
            Next
            robjBuilder.AppendLine("}")
            ' Each builder is registered under its own key at most once per page, with tabs
            ' removed.
            If robjPage.ClientScript.IsStartupScriptRegistered("CalculateScript") = False Then
                robjPage.ClientScript.RegisterStartupScript(robjPage.GetType(), "CalculateScript", robjInitBuilder.ToString().Replace(vbTab, ""), True)
            End If
            If robjPage.ClientScript.IsStartupScriptRegistered("CalculateLoadScript") = False Then
                robjPage.ClientScript.RegisterStartupScript(robjPage.GetType(), "CalculateLoadScript", robjBuilder.ToString().Replace(vbTab, ""), True)
            End If
        End If
        ' Registers the base functions alone, under the same CalculateScript key, so a page
        ' without settings still has them.
        If blnIsculculate = False Then
            Dim robjInitBuilder As New StringBuilder
            'BaseFunctionの登録
            clsAdvCalculateBase.RegistCalculateScriptBase(robjInitBuilder)
            If robjPage.ClientScript.IsStartupScriptRegistered("CalculateScript") = False Then
                robjPage.ClientScript.RegisterStartupScript(robjPage.GetType(), "CalculateScript", robjInitBuilder.ToString().Replace(vbTab, ""), True)
            End If
        End If
    End Sub
End Class
