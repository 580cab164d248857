' Shared constants and global state for the form editor: output file paths, control-name prefixes,
' input length limits, display names for control kinds, and database type codes. It also holds
' module-level variables that screens fill in. Two read-only properties gather settings from the
' current form in pobjAdvForm. Each collects the controls of one type through clsMethod.GetControl
' and returns their settings as an array, or Nothing when the form has none. Both are recomputed
' on every read, so they reflect the form as it stands at that moment.
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.EV.AF.Form.JobNo
Imports AdvFormEditor.Logic.FormCommon
Imports afCommon.AdvCommonFunction

Module basAdvGeneDefine
    'ダウンロードファイルパス
    Public Const WFS_STR_DATA_FILE As String = "\DATA\ADVFORMASP2.DAT"              'フォームデータ出力
    Public Const WFS_STR_PRTDATA_FILE As String = "\DATA\ADVPRINTASP.DAT"           '印刷データファイル
    Public Const WFS_STR_PRTDATA_FILE2 As String = "\DATA\ADVPRINTASP2.DAT"         '印刷データファイル
    Public Const WFS_STR_PREVIEW_FILE As String = "\DATA\ADVPREVIEWASP.DAT"         'プレビューデータファイル
    Public Const WFS_STR_REGISTINFO_FILE As String = "\DATA\ADVREGISTINFO.DAT"      '登録データファイル
    Public Const WFS_STR_PDFDATA_FILE As String = "\DATA\ADVPDFASP.DAT"             'PDFデータファイル

    Public pshtTable As Short
    Public pastrTableName() As String
    Public gstrAppPath As String
    Public gblnDispMessageFlg As Boolean    'タブ選択時メッセージ表示可否
    ''' <summary>
    ''' The values 1 to 4 match ADV_INT_DB_SQLSERVER through ADV_INT_DB_DB2 below, so the enum and
    ''' the Short constants can be compared with each other.
    ''' </summary>
    Public Enum enumMasterDBType As Short
        SQLServer = 1
        Oracle = 2
        Access = 3
        DB2 = 4
    End Enum

    'マスタ参照定数
    Public pastrDataSource(2) As String
    Public pshtNumOfInput As Short
    Public pshtTableType As Short
    Public pstrMainTable As String
    Public pstrSubTable As String
    Public pshtLine As Short
    Public pstrTitle As String
    Public pstrTableList As String

    '印刷用
    Public pstrTargetHtmlFile As String = ""

    'ブロック選択チェック用
    Public pastrRadioItem() As String
    Public pshtNumOfRadio As Short

    Public pobjTagList As ArrayList                                         'TAGリスト               
    Public pobjTableList As ArrayList                                       'テーブルリスト
    Public pobjBranchList As List(Of clsAdvBranchKeyData)  '   ブランチリスト
    Public pobjConditionList As List(Of clsAdvConditionData)

    '定数定義
    'ブロック構成
    Public Const ADV_EDIT_CTYPE_MAIN As Short = 0
    Public Const ADV_EDIT_CTYPE_SUB As Short = 1

    '1コントロール行の最大文字数
    Public Const ADV_EDIT_CMAX_NORMAL As Short = 100        '１行の入力最大数(通常)
    Public Const ADV_EDIT_CMAX_TXTAREA As Short = 1000      '１行の入力最大数(テキストエリア)
    ''' <summary>
    ''' The value 10 fits exactly one date in the ADV_STR_DEF_TODAY pattern YYYY/MM/DD: 4 + 1 + 2 +
    ''' 1 + 2 = 10 characters.
    ''' </summary>
    Public Const ADV_EDIT_CMAX_DATE As Short = 10           '１行入力最大数(日付)
    Public Const ADV_EDIT_CMAX_KIAN As Short = 26           '１行入力(起案番号)
    Public Const ADV_EDIT_CMAX_ALL As Short = 8000
    Public Const ADV_EDIT_CMAX_KEISAN As Short = 13        '１行(計算ボックス)

    '印刷時にコントロールに設定を行う定数
    Public Const ADV_STR_DEF_TODAY As String = "YYYY/MM/DD"
    Public Const ADV_STR_DEF_CHECKED As String = "チェックあり"
    Public Const ADV_STR_DEF_UNCHECK As String = "チェックなし"

    'コントロールプレフィックス
    Public Const ADV_EDIT_CPRE_LABEL As String = "tdLabel"
    Public Const ADV_EDIT_CPRE_TEXT As String = "txt"
    Public Const ADV_EDIT_CPRE_TEXTAREA As String = "tar"
    Public Const ADV_EDIT_CPRE_DDL As String = "ddl"
    Public Const ADV_EDIT_CPRE_DATE As String = "date"
    Public Const ADV_EDIT_CPRE_CHECK As String = "chk"
    Public Const ADV_EDIT_CPRE_RADIO As String = "rdo"
    Public Const ADV_EDIT_CPRE_CALC As String = "calc"
    Public Const ADV_EDIT_CPRE_JOBNO As String = "apl"
    Public Const ADV_EDIT_CPRE_BTN As String = "cmd"
    Public Const ADV_EDIT_CPRE_DETAIL As String = "Col"
    Public Const ADV_EDIT_CPRE_DETLABEL As String = "tdCol"
    Public Const ADV_EDIT_CPRE_ROUTE As String = "rut"
    Public Const ADV_EDIT_CPRE_MASTERREFER As String = "mst"
    Public Const ADV_EDIT_CPRE_DETAILTALLY As String = "tal"
    Public Const ADV_EDIT_CPRE_DETAILCALC As String = "dcal"
    Public Const ADV_EDIT_CPRE_REFERENCE As String = "ref"
    'コントロール区切り文字
    Public Const ADV_STR_LINE_DEIMITER As String = "|"
    'マスタ参照参照ボタン用プレフィックス
    Public Const ADV_EDIT_CPRE_MASTERREFER_REFBUTTON As String = "mstBtn"
    Public Const ADV_EDIT_CPRE_MASTERREFER_CLEARBUTTON As String = "mstCLBtn"
    Public Const ADV_EDIT_CPRE_MASTERREFER_HIDDEN As String = "mstHdn"


    '使用可能コントロール名
    Public Const ADV_STR_NAMECTEXT As String = "テキストボックス"
    Public Const ADV_STR_NAMECDTEXT As String = "日付テキストボックス"
    Public Const ADV_STR_NAMECAREA As String = "テキストエリア"
    Public Const ADV_STR_NAMECRADIO As String = "ラジオボタン"
    Public Const ADV_STR_NAMECCHECK As String = "チェックボックス"
    Public Const ADV_STR_NAMECDROP As String = "ドロップダウンリスト"
    Public Const ADV_STR_NAMECCALC As String = "計算ボックス"
    Public Const ADV_STR_NAMECNUM As String = "起案番号ボックス"
    Public Const ADV_STR_NAMECROUTE As String = "乗換案内ボックス"
    'マスタ参照コントロール名
    Public Const ADV_STR_NAMECMASTER As String = "マスタ参照"

    '明細
    Public Const ADV_STR_TBL_DETAIL As String = "ADV_FORM_EDITOR_DETAIL"
    Public Const ADV_STR_CLMN_INDEX As String = "ADV_RECINDEX"
    Public Const ADV_STR_CLMN_SUM As String = "ADV_DETAIL_SUM"
    Public Const ADV_STR_CNAME_DETSUM As String = "txtDetailSum"

    '計算の桁数文字列
    Public Const ADV_STR_MAX_CALC As String = "99999999999999"

    'ラベルブロックのリンク（{0}：URL、{1}：テキスト）
    Public Const WFS_STR_HTML_LBL_LINK As String = "<a href=""{0}"">{1}</a>"
    'マスタ参照の初期値（テキスト幅、参照ボタン名）
    Public Const ADV_INT_MASTER_REFER_TEXT_SIZE As Integer = 150
    Public Const ADV_STR_MASTER_REFER_BUTTON_NAME As String = "参照"

    Public Const ADV_INT_DB_SQLSERVER As Short = 1
    Public Const ADV_INT_DB_ORACLE As Short = 2
    Public Const ADV_INT_DB_ACCESS As Short = 3
    Public Const ADV_INT_DB_DB2 As Short = 4

    ''' <summary>
    ''' These 0 and 1 codes tell apart where referenced master data comes from; they are a separate
    ''' scale from the 1-to-4 database type codes.
    ''' </summary>
    Public Const ADV_INT_REFDB_SQL As Short = 0 '参照DBがSQLの場合
    Public Const ADV_INT_REFDB_WIN As Short = 1  '参照DBがCSVの場合

    ''' <summary>
    ''' 参照DB接続設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <history>
    ''' 　作成           2012/02/06
    ''' </history>
    Public ReadOnly Property pobjMasterReferDBSetting() As clsAdvFrmMaster()
        Get
            'クラスクリア
            Dim refControl As Entity.Control.clsControl() = _
                        clsMethod.GetControl(pobjAdvForm.GetControls(False), _
                        enumControlType.MasterReferControl)
            'nothing check
            If refControl.Count = 0 Then
                ' A form with no master-refer control yields Nothing rather than an empty array.
                Return Nothing
            End If

            Dim refControl_R As Entity.Control.clsControl
            Dim refCtrl As Entity.Control.clsCtrlMasterRefer
            Dim masterArray() As clsAdvFrmMaster = Nothing
            For Each refControl_R In refControl
                refCtrl = CType(refControl_R.pobjCtrl, Entity.Control.clsCtrlMasterRefer)
                ' Controls without a setting are skipped. Because masterArray starts as Nothing, a
                ' form whose master-refer controls all lack settings also yields Nothing.
                If Not refCtrl.pobjMasterReferSetting Is Nothing Then
                    mArrayAdd(masterArray, refCtrl.pobjMasterReferSetting)
                End If
            Next
            Return masterArray
        End Get
    End Property

    ''' <summary>
    ''' 起案番号設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <history>
    ''' 　作成   2018/10/22
    ''' </history>
    Public ReadOnly Property paobjJobNoSetting() As clsAdvFrmJobNo()
        Get
            'クラスクリア
            Dim refControl As Entity.Control.clsControl() = _
                        clsMethod.GetControl(pobjAdvForm.GetControls(False), _
                        enumControlType.JobNoControl)
            'nothing check
            If refControl.Count = 0 Then
                Return Nothing
            End If

            Dim refControl_R As Entity.Control.clsControl
            Dim refCtrl As Entity.Control.clsCtrlJobNo
            Dim JobNoArray() As clsAdvFrmJobNo = Nothing
            For Each refControl_R In refControl
                refCtrl = CType(refControl_R.pobjCtrl, Entity.Control.clsCtrlJobNo)
                ' Unlike the master-refer property, settings are added without a Nothing check, so
                ' each job-number control contributes one element.
                mArrayAdd(JobNoArray, refCtrl.pobjJobNoSetting)
            Next
            Return JobNoArray
        End Get
    End Property

End Module
