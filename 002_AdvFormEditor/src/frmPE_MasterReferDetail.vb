' Edits one master-reference lookup setting in a dialog: the database product and authentication,
' a table or view, which column is the key and which the display value, and the per-column display
' and search options. At load, GetProperty restores the controls from pobjFrmMaster and connects
' to list the tables. Picking a table reads its column schema and rebuilds the display grid and
' the search grid, with one row per usable column. The key and display combos own the roles in the
' display grid and apply them through displayRowSetting, while the two title boxes write captions
' into both grids. Saving re-runs both combo handlers, builds a new clsAdvFrmMaster from the grids
' in CreateMasterObject, and checks it; only on success does it store the object in pobjFrmMaster,
' set pblnOK and close.
Imports afCommon

Public Class frmPE_MasterReferDetail

    ''' <summary>
    ''' Texts of the Type cell in the display grid. The grid stores these exact strings, and
    ''' SetPropertyDisplay, GetPropertyDisplay, the two column combos and displayRowSetting all
    ''' compare or write them, so a changed text changes every comparison together. KEYDISPLAY marks
    ''' a single column that is both key and display value; it becomes two master items when saved.
    ''' </summary>
    Public Const ADV_EDIT_MASTERREFER_KEY As String = "キー"
    Public Const ADV_EDIT_MASTERREFER_DISPLAY As String = "表示値"
    Public Const ADV_EDIT_MASTERREFER_OTHER As String = "その他"
    Public Const ADV_EDIT_MASTERREFER_NONE As String = "非表示"
    Public Const ADV_EDIT_MASTERREFER_KEYDISPLAY As String = "キー＋表示値"

    ''' <summary>
    ''' Texts of the search option cells. SEARCH_NONE has the same text as WFS_STR_NOT_SEL, which is
    ''' the constant the grid and the conversions use for the no-option choice. The last three are
    ''' the DataType cell texts for enumMasterSearchType, and any text other than the char and date
    ''' ones is read back as the number type.
    ''' </summary>
    Public Const ADV_EDIT_MASTERREFER_SEARCH_NONE As String = "指定なし"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_VAGUE As String = "あいまい検索"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_RANGE As String = "範囲検索"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE As String = "日付-完全一致"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE As String = "日付-範囲検索"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_CHAR As String = "文字型"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_NUMBER As String = "数値型"
    Public Const ADV_EDIT_MASTERREFER_SEARCH_DATE As String = "日付型"

    ''' <summary>
    ''' Yes and no texts for the Visible and Nowrap combo cells. Conversion to Boolean compares
    ''' against YES only, so any other cell value, blank included, counts as False.
    ''' </summary>
    Public Const ADV_EDIT_MASTERREFER_YES As String = "する"
    Public Const ADV_EDIT_MASTERREFER_NO As String = "しない"

    ''' <summary>
    ''' Caption written into the display column's search row when the user picks a display column.
    ''' </summary>
    Public Const ADV_EDIT_MASTERREFER_VALUE As String = "値"

    ''' <summary>
    ''' Member names, through ToString, are the column names of dgvSearch, and every lookup in that
    ''' grid goes by name. So the member order need not follow the grid's column order; Visible is
    ''' the third grid column, for example.
    ''' </summary>
    Enum enumSearchName
        ColumnName
        DataType
        ItemName
        OptionLayout
        OptionSelect
        Visible
        Value1
        Value2
    End Enum

    ''' <summary>
    ''' Member names, through ToString, name the dgvDisplay columns, but the numeric values matter
    ''' too. SetPropertyDisplay indexes the Visible and Nowrap cells by enum value (4 and 5), and
    ''' the combo handlers read the Type cell as index 1. These members must therefore keep the
    ''' positions of the columns added in mCreateDataGridViewDisplay. ToolTipColumnName has no grid
    ''' column.
    ''' </summary>
    Enum enumDisplayName
        ColumnName
        Type
        ItemName
        Size
        Visible
        Nowrap
        ToolTipColumnName
        Number
    End Enum


    ''' <summary>
    ''' Text of the no-option choice in both search option combos; SetPropertySearch compares
    ''' against it and GetPropertySearch writes it.
    ''' </summary>
    Private Const WFS_STR_NOT_SEL As String = "指定なし"
    ''' <summary>
    ''' Result flag the caller reads after the dialog closes; only a save whose check passes sets it
    ''' to True.
    ''' </summary>
    Private _pblnOK As Boolean
    ''' <summary>
    ''' Input: the setting to edit, or Nothing for a new one, read by GetProperty at load. Output:
    ''' replaced by a newly built object when a save succeeds.
    ''' </summary>
    Private _pobjFrmMaster As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster = Nothing
    Private _pstrTitle As String        'メニュータイトル

    ''' <summary>
    ''' Schema and name pairs of the listed tables, rebuilt on every mGetTables call. Only the
    ''' branch that is neither Oracle nor Db2 adds entries, so for those two products it stays
    ''' Nothing. mSetColumnList and CreateMasterObject look up the selected table in it.
    ''' </summary>
    Private mobjTableSchema() As clsAdvMasterTableSchema

    Private pblnDetailSetting As Boolean = False

#Region "プロパティ"

    ''' <summary>
    ''' メニュータイトルのプロパティ
    ''' </summary>
    Public Property pstrTitle() As String
        Get
            Return _pstrTitle

        End Get
        Set(ByVal value As String)
            _pstrTitle = value
            ' Setting the title also shows it in the label, so the caller can set it before
            ' showing the form.
            Me.lblTagName.Text = value
        End Set
    End Property

    Private ReadOnly Property mstrConnectString() As String
        Get
            ' Rebuilt from the controls on every read. The product is SqlServer when rdoSQL is
            ' checked, else Db2 when rdoDB2 is checked, else Oracle. The auth type is AuthWindows
            ' only when rdoAuthWindows is checked. A read therefore reflects whatever the controls
            ' hold at that moment.
            Return FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.mGetConnectStringAuth(CType(IIf(Me.rdoSQL.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.SqlServer, IIf(Me.rdoDB2.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.Db2, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.Oracle)), FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType), Me.txtDBName.Text, Me.txtUserName.Text, Me.txtPassword.Text, Me.txtDataBase.Text, CType(IIf(Me.rdoAuthWindows.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthWindows, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthSQL), FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType))
        End Get
    End Property

    ''' <summary>
    ''' 処理結果のプロパティ
    ''' </summary>
    Public Property pblnOK() As Boolean
        Get
            Return _pblnOK
        End Get
        Set(ByVal value As Boolean)
            _pblnOK = value
        End Set
    End Property

    ''' <summary>
    ''' オブジェクトのプロパティ
    ''' </summary>
    Public Property pobjFrmMaster() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
        Get
            Return _pobjFrmMaster
        End Get
        Set(ByVal value As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster)
            _pobjFrmMaster = value
        End Set
    End Property

#End Region


    '''-----------------------------------------------------------------------
    ''' <summary>
    '''     FormのLoad処理</summary>
    ''' <param name="sender">
    '''     イベントソース</param>
    ''' <param name="e">
    '''     イベントデータ</param>
    '''-----------------------------------------------------------------------
    Private Sub frmPE_MasterRefer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Save stays disabled until mSetColumnList has loaded at least one usable column. The grid
        ' columns are created before GetProperty because loading the table list can raise the
        ' table combo's SelectedIndexChanged, which adds rows to both grids.
        Me.btnSave.Enabled = False
        mCreateDataGridViewDisplay()
        mCreateDataGridSearchDisplay()
        GetProperty()

    End Sub

    ''' <summary>
    ''' マスタ情報から画面　
    ''' </summary>
    Private Sub GetProperty()

        Dim strTable() As String = Nothing
        ' With an existing setting, the connection controls are restored, a live connection lists
        ' the tables, and the saved item and search settings are laid over the freshly built grid
        ' rows. Without one, defaults are set and no connection is made.
        If Not Me._pobjFrmMaster Is Nothing Then

            Select Case Me._pobjFrmMaster.penumDBSoftware
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.SqlServer
                    rdoSQL.Checked = True
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.Db2
                    rdoDB2.Checked = True
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.Oracle
                    rdoOracle.Checked = True
            End Select

            ' These enabled states are provisional; mDBProductChange at the end of this method
            ' overrides them for the non-SqlServer products.
            Select Case Me._pobjFrmMaster.penumRefDBAuthType
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthWindows
                    rdoAuthWindows.Checked = True
                    txtUserName.Enabled = False
                    txtPassword.Enabled = False
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthSQL
                    rdoAuthSQL.Checked = True
                    txtUserName.Enabled = True
                    txtPassword.Enabled = True
            End Select


            txtDBName.Text = Me._pobjFrmMaster.pstrServerName
            txtUserName.Text = Me._pobjFrmMaster.pstrLogonID
            ' The password box receives the master object's DecodePassword value, and
            ' CreateMasterObject later passes the box text back as the password argument.
            txtPassword.Text = Me._pobjFrmMaster.DecodePassword
            txtDataBase.Text = Me._pobjFrmMaster.pstrDataBaseName
            Select Case Me._pobjFrmMaster.penumTableViewType
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType.TABLE
                    rdoTypeTable.Checked = True
                Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType.VIEW
                    rdoTypeView.Checked = True
            End Select

            ' Selecting the saved table name can raise the table combo's SelectedIndexChanged,
            ' which rebuilds both grids with default rows and picks default key and display
            ' columns. The saved settings are applied only afterwards, so this order must stay.
            Dim sucees As Boolean = True
            Try
                Call mGetTables(Me.mstrConnectString, strTable, Nothing)
                cmbTableName.DataSource = strTable
                cmbTableName.Text = pobjFrmMaster.pstrTableName

            Catch ex As Exception
                sucees = False
                ' On a connection failure the message is shown, and the saved item and search
                ' settings are not applied to the grids.
                basAdvEditCommon.basWfs_CommonErrMsg("データベースの接続で失敗しました：" & ex.Message)

            End Try

            ' GetPropertyDisplay sets the key and display combos and title boxes as it meets the
            ' saved columns, which can run their change handlers again.
            If sucees Then GetPropertyDisplay(Me._pobjFrmMaster.paobjMasterItem)
            If sucees Then GetPropertySearch(Me._pobjFrmMaster.paobjMasterSearch)
            ' Runs even after a failed connection, so the display title box state matches the
            ' combos.
            mChangeColumn()

        Else
            ' Defaults for a new setting: SqlServer, table listing, SQL authentication and the
            ' constant key and display titles. The table list stays empty until the table button
            ' is pressed.
            rdoSQL.Checked = True
            rdoTypeTable.Checked = True
            txtKeyColumnTitle.Text = ADV_EDIT_MASTERREFER_KEY
            txtDspColumnTitle.Text = ADV_EDIT_MASTERREFER_DISPLAY
            rdoAuthSQL.Checked = True
        End If
        ' Runs last in both branches so that the server label, database box, credential boxes and
        ' auth group match the chosen product.
        mDBProductChange()
    End Sub

    ''' <summary>
    ''' マスタ設定を画面へ表示（　項目）
    ''' </summary>
    Private Sub GetPropertyDisplay(ByVal vaobjMasterItem() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem)
        ' Each row is matched by column name to the saved items. A column saved as key plus
        ' display value appears twice, because SetPropertyDisplay writes a KEY and a Display item
        ' for it. So more than one match restores the KEYDISPLAY role and puts the column into
        ' both combos. The loop walks an array copy of the rows, which a sort by the combo
        ' handlers cannot change.
        For Each row As DataGridViewRow In dgvDisplay.Rows.Cast(Of DataGridViewRow)().ToArray()
            Dim Query = From clsItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem In vaobjMasterItem _
                        Where clsItem.pstrColumnName = DirectCast(row.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value, String)

            Dim aobjItem() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem = Query.ToArray

            ' Rows with no saved item keep the defaults from mInsertDataGridViewDisplay or from
            ' the combo handlers.
            If Not aobjItem Is Nothing AndAlso aobjItem.Count > 0 Then

                Dim clsItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem
                If aobjItem.Count > 1 Then
                    'キーの場合
                    Dim Query2 = From clsItem2 As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem In aobjItem _
                                Where clsItem2.penumType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Display
                    ' The first matching item supplies the caption, nowrap, order and size set
                    ' below, and visibility is set to yes whatever the saved flags say.
                    clsItem = Query.ToArray(0)
                    Me.cmbKeyColumn.Text = clsItem.pstrColumnName
                    Me.cmbDspColumn.Text = clsItem.pstrColumnName
                    Me.txtKeyColumnTitle.Text = clsItem.pstrItemName
                    Me.txtDspColumnTitle.Text = clsItem.pstrItemName
                    row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY
                    row.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_YES
                Else

                    ' A single item maps its type to the Type text. KEY and Display items also
                    ' refill their combo and title box, while OTHER and NONE only set the cell.
                    Select Case aobjItem(0).penumType
                        Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.KEY
                            Me.cmbKeyColumn.Text = aobjItem(0).pstrColumnName
                            Me.txtKeyColumnTitle.Text = aobjItem(0).pstrItemName
                            row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEY
                        Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Display
                            Me.cmbDspColumn.Text = aobjItem(0).pstrColumnName
                            Me.txtDspColumnTitle.Text = aobjItem(0).pstrItemName
                            row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_DISPLAY
                        Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.OTHER
                            row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_OTHER
                        Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.NONE
                            row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_NONE
                    End Select
                    clsItem = aobjItem(0)
                    ' The saved Boolean becomes the YES or NO text that SetPropertyDisplay later
                    ' compares against.
                    row.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString).Value = IIf(clsItem.pblnVisible, ADV_EDIT_MASTERREFER_YES, ADV_EDIT_MASTERREFER_NO)
                End If

                row.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value = clsItem.pstrItemName
                row.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap.ToString).Value = IIf(clsItem.pblnNowrap, ADV_EDIT_MASTERREFER_YES, ADV_EDIT_MASTERREFER_NO)
                ' The order value goes into the hidden Number column, which is the grid's sort
                ' key.
                row.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value = clsItem.pintNumber
                row.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value = clsItem.pstrSize

            End If
        Next
    End Sub

    ''' <summary>
    ''' マスタ設定を画面へ表示（　検索設定）
    ''' </summary>
    Private Sub GetPropertySearch(ByVal vaobjMasterSearch() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch)

        ' Only the first saved search entry with the row's column name is used. Rows without one
        ' keep the defaults from mInsertDataGridViewSearch and from the display combo handler.
        ' SetPropertySearch saves entries only for the key and display columns, so those are the
        ' rows that normally get restored.
        For Each row As DataGridViewRow In dgvSearch.Rows

            Dim Query = From clsItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch In vaobjMasterSearch _
                        Where clsItem.pstrSearchColumn = DirectCast(row.Cells(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString).Value, String)

            Dim aobjItem() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch = Query.ToArray

            If Not aobjItem Is Nothing AndAlso aobjItem.Count > 0 Then

                Dim clsItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch = aobjItem(0)
                ' CharType gives the character text, DateType the date text, and any other search
                ' type the number text.
                row.Cells(frmPE_MasterReferDetail.enumSearchName.DataType.ToString).Value = IIf(clsItem.penumSearchType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchType.CharType, ADV_EDIT_MASTERREFER_SEARCH_CHAR, IIf(clsItem.penumSearchType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchType.DateType, ADV_EDIT_MASTERREFER_SEARCH_DATE, ADV_EDIT_MASTERREFER_SEARCH_NUMBER))
                row.Cells(frmPE_MasterReferDetail.enumSearchName.ItemName.ToString).Value = clsItem.pstrSearchItemName
                ' The layout option fills OptionLayout and the search option fills OptionSelect,
                ' with the same five-way mapping that SetPropertySearch reverses. An unmapped
                ' value leaves the cell as it was.
                Select Case clsItem.penumSearchOptionLayout
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.NotOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString).Value = frmPE_MasterReferDetail.WFS_STR_NOT_SEL
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.RangeOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_RANGE
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.VagueOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_VAGUE
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateNotOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateRangeOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE
                End Select
                Select Case clsItem.penumSearchOption
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.NotOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString).Value = frmPE_MasterReferDetail.WFS_STR_NOT_SEL
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.RangeOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_RANGE
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.VagueOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_VAGUE
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateNotOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE
                    Case FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateRangeOption
                        row.Cells(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE
                End Select

                row.Cells(frmPE_MasterReferDetail.enumSearchName.Value1.ToString).Value = clsItem.pstrSearchValue1
                row.Cells(frmPE_MasterReferDetail.enumSearchName.Value2.ToString).Value = clsItem.pstrSearchValue2
                row.Cells(frmPE_MasterReferDetail.enumSearchName.Visible.ToString).Value = IIf(clsItem.pblnVisible, ADV_EDIT_MASTERREFER_YES, ADV_EDIT_MASTERREFER_NO)

            End If
        Next
    End Sub

    ''' <summary>
    ''' マスタオブジェクトを作成する
    ''' </summary>
    Private Function CreateMasterObject() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
        'マスタアイテムの登録
        Dim aobjMasterItem() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem = Me.SetPropertyDisplay
        ' Both arrays are read from the grids as they stand, so the combo handlers must have run
        ' first, as btnSave_Click does. Either array is Nothing when no row qualifies.
        Dim aobjMasterSearch() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch = SetPropertySearch()
        ' The key column starts as the combo text but is replaced by the first KEY item's column.
        ' A KEYDISPLAY row also yields a KEY item, so the grid's role assignment decides the key.
        Dim keyColumn As String = cmbKeyColumn.Text
        Dim Query = From clsItem1 As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem In aobjMasterItem _
                    Where clsItem1.penumType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.KEY
        Dim aobjKeyItem() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem = Query.ToArray

        If Not aobjKeyItem Is Nothing AndAlso aobjKeyItem.Length > 0 Then
            keyColumn = CStr(aobjKeyItem(0).pstrColumnName)
        End If

        ' Connection settings use the same product and auth mapping as mstrConnectString, and the
        ' password is passed as the box text. The table's schema entry is looked up by name in
        ' mobjTableSchema. The False, SearchAnd and True arguments are fixed for every object this
        ' form builds.
        Dim objMasterDetail As New FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster(aobjMasterItem, aobjMasterSearch, False, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchCondition.SearchAnd _
             , CType(IIf(rdoTypeTable.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType.TABLE, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType.VIEW), FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType), Me.cmbTableName.Text _
             , CType(IIf(Me.rdoSQL.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.SqlServer, IIf(Me.rdoDB2.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.Db2, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType.Oracle)), FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumDBType), Me.txtDBName.Text, Me.txtUserName.Text, Me.txtPassword.Text, Me.txtDataBase.Text _
             , keyColumn, True _
             , clsAdvMasterTableSchema.mGetSchemaByTableName(Me.mobjTableSchema, Me.cmbTableName.Text), CType(IIf(rdoAuthWindows.Checked, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthWindows, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthSQL), FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType))

        Return objMasterDetail
    End Function

    ''' <summary>
    ''' データグリッドからマスタアイテムへ設定
    ''' </summary>
    Private Function SetPropertyDisplay() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem()

        ' Rows whose Type is NONE are dropped. Every other row yields one item, except KEYDISPLAY,
        ' which yields a KEY item followed by a Display item for the same column. Example: rows
        ' A=KEY, B=DISPLAY, C=NONE give [KEY A, Display B], and a single row A=KEYDISPLAY also
        ' gives two, [KEY A, Display A].
        Dim objItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem()

        'マスタアイテムの登録
        Dim Query = From row As DataGridViewRow In dgvDisplay.Rows _
        Where DirectCast(row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value, String) <> ADV_EDIT_MASTERREFER_NONE

        Dim aobjGridRow() As DataGridViewRow = Query.ToArray

        ' Counts items written, not rows, because a KEYDISPLAY row advances it twice.
        Dim intIdx As Integer = 0
        For Each vobjRow As DataGridViewRow In aobjGridRow
            'キーの場合は、2件登録する

            ReDim Preserve objItem(intIdx)
            ' Every item is created with the None display type.
            Dim enumDsp As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemDisplayType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemDisplayType.None
            ' The Type cell holds one of the combo texts, and NONE rows were filtered out above,
            ' so these four cases cover the remaining combo choices.
            Select Case vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value
                Case ADV_EDIT_MASTERREFER_KEY
                    ' Visible and Nowrap become True only when the cell equals YES. The hidden
                    ' Number cell goes through Integer.Parse, so a non-numeric order value throws,
                    ' and btnSave_Click's handler logs it.
                    objItem(intIdx) = New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem( _
                       FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.KEY, CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value), IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value), Nothing, enumDsp,
                        Integer.Parse(CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value)))

                Case ADV_EDIT_MASTERREFER_DISPLAY
                    objItem(intIdx) = New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem( _
                       FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Display, CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value), IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value), Nothing, enumDsp,
                        Integer.Parse(CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value)))

                Case ADV_EDIT_MASTERREFER_KEYDISPLAY
                    ' The KEY half of a key-plus-display column is always saved invisible. The
                    ' column is therefore shown once, through the Display half, which carries the
                    ' row's visible flag.
                    objItem(intIdx) = New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem( _
                       FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.KEY, CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value), False _
                       , IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value), Nothing, enumDsp,
                        Integer.Parse(CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value)))

                    intIdx += 1

                    ' Grows the array a second time for the Display half, before the shared
                    ' increment below.
                    ReDim Preserve objItem(intIdx)

                    objItem(intIdx) = New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem( _
                   FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Display, CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value) _
                    , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value), IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                    , IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                    , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value), Nothing, enumDsp,
                     Integer.Parse(CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value)))
                Case ADV_EDIT_MASTERREFER_OTHER
                    objItem(intIdx) = New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem( _
                       FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.OTHER, CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value), IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap).Value = ADV_EDIT_MASTERREFER_YES, True, False) _
                       , CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value), Nothing, enumDsp,
                        Integer.Parse(CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value)))

            End Select
            intIdx += 1
        Next

        ' Nothing when every row is NONE.
        Return objItem
    End Function

    ''' <summary>
    ''' データグリッドから検索項目へ設定
    ''' </summary>
    Private Function SetPropertySearch() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch()

        ' Only rows for the current key or display column yield a search entry, in grid order.
        ' When both combos name the same column, that column yields one entry. Example: key CD and
        ' display NAME give two entries, and every other search row is left out. The array stays
        ' Nothing when neither column has a row.
        Dim objMasterSearch() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch

        'マスタアイテムの登録

        Dim Query = From row As DataGridViewRow In dgvSearch.Rows _
                   Select row

        Dim aobjGridRow() As DataGridViewRow = Query.ToArray

        Dim intIdx As Integer = 0
        For Each vobjRow As DataGridViewRow In aobjGridRow
            If vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString).Value = Me.cmbDspColumn.Text Or vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString).Value = Me.cmbKeyColumn.Text Then

                ReDim Preserve objMasterSearch(intIdx)

                Dim objSearchOp1 As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption
                Dim objSearchOp2 As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption

                ' The OptionSelect cell becomes the first option passed to the constructor and the
                ' OptionLayout cell the second, the reverse of the grid's column order.
                ' GetPropertySearch reads penumSearchOption back into OptionSelect and
                ' penumSearchOptionLayout into OptionLayout, so the two must stay paired.
                Select Case vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString).Value
                    Case WFS_STR_NOT_SEL
                        objSearchOp2 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.NotOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_RANGE
                        objSearchOp2 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.RangeOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_VAGUE
                        objSearchOp2 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.VagueOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE
                        objSearchOp2 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateNotOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE
                        objSearchOp2 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateRangeOption
                End Select
                Select Case vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString).Value
                    Case WFS_STR_NOT_SEL
                        objSearchOp1 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.NotOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_RANGE
                        objSearchOp1 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.RangeOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_VAGUE
                        objSearchOp1 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.VagueOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE
                        objSearchOp1 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateNotOption
                    Case ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE
                        objSearchOp1 = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchOption.StringDateRangeOption
                End Select

                objMasterSearch(intIdx) = New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterSearch _
                   (CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.ItemName.ToString).Value) _
                    , CType(IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.DataType.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_CHAR, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchType.CharType, IIf(vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.DataType.ToString).Value = ADV_EDIT_MASTERREFER_SEARCH_DATE, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchType.DateType, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchType.NumberType)), FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterSearchType), objSearchOp2, objSearchOp1 _
                    , True, CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString).Value), CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.Value1.ToString).Value), CStr(vobjRow.Cells(frmPE_MasterReferDetail.enumSearchName.Value2.ToString).Value))

                intIdx += 1
            End If
        Next

        Return objMasterSearch
    End Function

    ''' <summary>
    ''' Runs mCheckColumnMasterTable on the built object and turns any exception into False. The
    ''' message names a connection error or unusable characters in column names, followed by the
    ''' exception text. rstrMes is written only on failure.
    ''' </summary>
    Private Function InputCheck(ByVal vobjMaster As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster, ByRef rstrMes As String) As Boolean

        Dim rblnResult As Boolean = True
        Try
            vobjMaster.mCheckColumnMasterTable()
        Catch ex As Exception
            rblnResult = False
            rstrMes = "データベースへの接続でエラーが発生しました。" & "カラム名に使用できない文字が含まれている可能性があります。" & vbNewLine & "エラーメッセージ：" & ex.Message
        End Try
        Return rblnResult
    End Function

    ''' <summary>
    '''     保存ボタンクリック－OK</summary>
    ''' <param name="sender">
    '''     イベントソース</param>
    ''' <param name="e">
    '''     イベントデータ</param>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim objMaster As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
            Dim strMes As String = ""
            ' Running both combo handlers re-applies the key and display roles to the grids, so a
            ' Type cell changed by hand cannot disagree with the combos. A row whose role changes
            ' gets displayRowSetting's size, nowrap, visibility and order; a row that keeps its role
            ' keeps them as edited, and so do the search rows. Captions are then refilled from the
            ' title boxes.
            cmbKeyColumn_SelectedIndexChanged(Nothing, Nothing)
            cmbDspColumn_SelectedIndexChanged(Nothing, Nothing)

            ' The object is built fully before it is checked, and pobjFrmMaster is replaced only
            ' when the check passes. A failed check leaves the caller's object and pblnOK as they
            ' were and keeps the form open.
            objMaster = CreateMasterObject()

            If InputCheck(objMaster, strMes) Then
                Me.pobjFrmMaster = objMaster

                Me._pblnOK = True
                Me.Close()
            Else
                Call basAdvEditCommon.basWfs_CommonErrMsg(strMes)
            End If
        Catch ex As Exception
            ' Other exceptions, such as a non-numeric order value in SetPropertyDisplay, are
            ' logged with the stack trace, and the form stays open.
            Call basAdvEditCommon.basWfs_CommonErrMsgLog(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    '''     閉じるボタンクリック</summary>
    ''' <param name="sender">
    '''     イベントソース</param>
    ''' <param name="e">
    '''     イベントデータ</param>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing here leaves pblnOK and pobjFrmMaster untouched, so the caller sees no change.
        Call Me.Close()
    End Sub

    ''' <summary>
    '''     テーブル情報取得ボタンクリック処理</summary>
    ''' <param name="sender">
    '''     イベントソース</param>
    ''' <param name="e">
    '''     イベントデータ</param>
    Private Sub btnGetTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetTable.Click

        Dim strTable() As String = Nothing

        Try
            ' Only SqlServer with Windows authentication requires the server and database boxes
            ' before connecting; other combinations connect with whatever the boxes hold. Exit Try
            ' leaves the block at once and skips the second fetch below.
            If (Me.rdoSQL.Checked And Me.rdoAuthWindows.Checked) Then
                If (Me.txtDBName.Text.Trim = "") Then
                    basAdvEditCommon.basWfs_CommonErrMsg("サーバー名が入力されていません")
                    Exit Try
                End If
                If (Me.txtDataBase.Text.Trim = "") Then
                    basAdvEditCommon.basWfs_CommonErrMsg("データベース名が入力されていません")
                    Exit Try
                End If

                ' Loading the list can raise the table combo's SelectedIndexChanged, which
                ' rebuilds the grids for the first table.
                Call mGetTables(Me.mstrConnectString, strTable, Nothing)
                cmbTableName.DataSource = strTable
                Exit Try
            End If

            Call mGetTables(Me.mstrConnectString, strTable, Nothing)
            cmbTableName.DataSource = strTable

        Catch ex As Exception

            ' mGetTables closes the connection and disables Save before rethrowing, so the error
            ' ends here as a message only.
            basAdvEditCommon.basWfs_CommonErrMsg(ex.Message)
        End Try
    End Sub


    ''' <summary>
    '''     テーブル名を取得</summary>
    ''' <param name="vstrConnectString">
    '''     (I/ )データベース接続文字列</param>
    ''' <param name="rastrTableName">
    '''     (I/O)テーブル名</param>
    ''' <param name="rshtNum">
    '''     (I/O)取得したテーブル数</param>
    '''-----------------------------------------------------------------------
    Private Sub mGetTables(ByVal vstrConnectString As String _
                         , ByRef rastrTableName() As String, Optional ByRef rshtNum As Short = -1)

        ' Lists tables or views through the OleDb Tables schema rowset. Its restriction array is
        ' catalog, schema, name, type, so only the fourth entry filters, by TABLE or VIEW from the
        ' radio; item 1 of a schema row is the schema and item 2 the name. Oracle keeps rows whose
        ' schema equals the user name, and Db2 drops the listed system schemas. The remaining
        ' product keeps every row and records each schema and name in mobjTableSchema. rshtNum
        ' receives the count kept.
        Dim objCnn As OleDb.OleDbConnection
        Dim objRow As DataRow
        Dim objTable As DataTable
        ' Starts at -1 because the last branch increments before writing; the Oracle and Db2
        ' branches reset it to 0 and increment after writing.
        Dim shtIdx As Short = -1

        Try
            'テーブル情報クリア
            mobjTableSchema = Nothing
            ' objCnn is assigned only here. If the constructor or Open throws, the catch blocks
            ' pass the unassigned or closed connection to mCloseConnection, which tolerates both.
            objCnn = New OleDb.OleDbConnection(vstrConnectString)
            objCnn.Open()

            If rdoTypeTable.Checked Then
                objTable = objCnn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            Else
                objTable = objCnn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "VIEW"})
            End If

            ' CShort throws OverflowException above 32767 schema rows; the general catch closes
            ' the connection and rethrows.
            rshtNum = CShort(objTable.Rows.Count())
            If rshtNum > 0 Then

                If rdoOracle.Checked Then
                    shtIdx = 0
                    For Each objRow In objTable.Rows

                        ' A row matches when its trimmed schema equals the trimmed user name.
                        If objRow.ItemArray(1).ToString.Trim = txtUserName.Text.Trim Then
                            ReDim Preserve rastrTableName(shtIdx)
                            rastrTableName(shtIdx) = CStr(objRow.ItemArray(2))
                            shtIdx = CShort(shtIdx + 1)
                        End If
                    Next

                    ' The count becomes the number kept. When no Oracle row matched, a one-element
                    ' array with an empty slot is returned, so the combo gets a one-item list.
                    rshtNum = shtIdx
                    If rshtNum = 0 Then
                        ReDim rastrTableName(0)
                    End If

                ElseIf rdoDB2.Checked Then
                    shtIdx = 0
                    For Each objRow In objTable.Rows
                        ' Rows from these six system schemas are skipped; the tables of every
                        ' other schema are listed.
                        If objRow.ItemArray(1) <> "SYSTOOLS" And objRow.ItemArray(1) <> "ADMINISTRATOR" And objRow.ItemArray(1) <> "SYSIBM" And objRow.ItemArray(1) <> "SYSCAT" And objRow.ItemArray(1) <> "SYSIBMADM" And objRow.ItemArray(1) <> "SYSSTAT" Then
                            ReDim Preserve rastrTableName(shtIdx)
                            rastrTableName(shtIdx) = CStr(objRow.ItemArray(2))
                            shtIdx = CShort(shtIdx + 1)
                        End If
                    Next
                    rshtNum = shtIdx
                Else
                    ' Sized to the full count because every row is kept. With 3 rows the array
                    ' gets indexes 0 to 2, and shtIdx runs -1, then 0, 1, 2 as each row is
                    ' written.
                    ReDim rastrTableName(rshtNum - 1)

                    For Each objRow In objTable.Rows
                        shtIdx = CShort(shtIdx + 1)
                        rastrTableName(shtIdx) = CStr(objRow.ItemArray(2))
                        'テーブル定義取得
                        Call AdvCommonFunction.mArrayAdd(Me.mobjTableSchema, New clsAdvMasterTableSchema(CStr(objRow.ItemArray(1)), CStr(objRow.ItemArray(2))))
                    Next
                End If
            Else
                ' An empty listing clears both column combos and disables Save, since no table can
                ' be chosen.
                ReDim rastrTableName(0)
                cmbKeyColumn.Items.Clear()
                cmbDspColumn.Items.Clear()
                Me.btnSave.Enabled = False
            End If

            ' Closed before the message box, so the connection is not held open while the message
            ' waits.
            mCloseConnection(objCnn)

            ' Also fires when the Oracle or Db2 filter kept nothing, since rshtNum was overwritten
            ' with the kept count.
            If rshtNum = 0 Then
                basAdvEditCommon.basWfs_CommonErrMsg("テーブルが１件も取得できませんでした")
            End If

        Catch ex As System.Data.OleDb.OleDbException
            mCloseConnection(objCnn)
            Me.btnSave.Enabled = False
            Throw ex
        Catch ex As Exception
            mCloseConnection(objCnn)
            Me.btnSave.Enabled = False
            Throw ex
        End Try
    End Sub

    ''' <summary>
    '''     データベースのCloseを行う</summary>
    ''' <param name="robjConnection">
    '''     (I/ )コネクションインスタンス</param>
    '''-----------------------------------------------------------------------
    Private Sub mCloseConnection(ByRef robjConnection As OleDb.OleDbConnection)
        ' Accepts Nothing and closed connections, so the catch blocks may call it whether or not
        ' the connection was ever created or opened.
        If Not robjConnection Is Nothing Then
            If robjConnection.State = ConnectionState.Open Then
                robjConnection.Close()
            End If
        End If
    End Sub

    ''' <summary>
    '''     テーブル名の変更 テーブルの項目を検索する</summary>
    ''' <param name="sender">
    '''     イベントソース</param>
    ''' <param name="e">
    '''     イベントデータ</param>
    Private Sub cmbTableName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTableName.SelectedIndexChanged
        ' Also runs when the DataSource changes, including the reset to Nothing in
        ' TypeTableRadioChange, where mSetColumnList only clears the grids.
        mSetColumnList(cmbTableName.Text)
    End Sub


    ''' <summary>
    '''     選択されたテーブルのカラム情報を検索し コンボボックスに設定する</summary>
    ''' <param name="vstrTableName">
    '''     (I/ )テーブル名</param>
    '''-----------------------------------------------------------------------
    Private Sub mSetColumnList(ByVal vstrTableName As String)
        Dim blnSuccess As Boolean = True
        Dim objCnn As OleDb.OleDbConnection = Nothing
        Dim objTable As DataTable = Nothing

        ' Both grids are cleared first, so any change of table discards the user's edits to rows
        ' and roles.
        Me.dgvDisplay.Rows.Clear()
        Me.dgvSearch.Rows.Clear()

        ' Without a data source, as after a table/view switch, the method stops silently after
        ' clearing. With a data source but a blank name, it reports the missing table.
        If (Not cmbTableName.DataSource Is Nothing) Then
            If (vstrTableName.Trim <> "") Then

                Try
                    objCnn = New OleDb.OleDbConnection(Me.mstrConnectString)
                    objCnn.Open()

                    Dim objAdapter As System.Data.OleDb.OleDbDataAdapter
                    Dim objDs As System.Data.DataSet = New System.Data.DataSet
                    objAdapter = New System.Data.OleDb.OleDbDataAdapter
                    ' FillSchema reads only the column schema of the result, not its rows, into a
                    ' DataTable named after the table. The FROM text comes from mGetSelectFrom for
                    ' the chosen name and is passed through mSQLEscapeReplace.
                    objAdapter.SelectCommand = New System.Data.OleDb.OleDbCommand("Select * from " & AdvCommonFunction.mSQLEscapeReplace(clsAdvMasterTableSchema.mGetSelectFrom(Me.mobjTableSchema, vstrTableName)), objCnn)
                    objAdapter.FillSchema(objDs, SchemaType.Mapped, vstrTableName)

                    objTable = objDs.Tables(vstrTableName)

                Catch ex As Exception
                    blnSuccess = False
                    mCloseConnection(objCnn)
                End Try
                If blnSuccess Then
                    If Not objCnn Is Nothing Then
                        If (objCnn.State = ConnectionState.Open) Then
                            objCnn.Close()
                        End If
                    End If
                End If
                If (Not objTable Is Nothing) Then

                    Me.cmbKeyColumn.Items.Clear()
                    Me.cmbDspColumn.Items.Clear()


                    If (objTable.Columns.Count > 0) Then
                        Dim shtIdx As Short

                        ' Only columns whose type full name contains String, Date, Double, Int32,
                        ' Int64, Decimal, Int16 or Single, or is exactly System.Byte, are offered.
                        ' System.DateTime passes through Date, while a byte array fails the exact
                        ' System.Byte match. Each kept column gets one entry in both combos and
                        ' one row in each grid, in schema order, so combo items and grid rows
                        ' share that order.
                        For shtIdx = 0 To CShort(objTable.Columns.Count() - 1)
                            If objTable.Columns(shtIdx).DataType.FullName.IndexOf("String") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Date") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Double") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Int32") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Int64") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Decimal") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Int16") > -1 _
                            Or objTable.Columns(shtIdx).DataType.FullName = "System.Byte" _
                            Or objTable.Columns(shtIdx).DataType.FullName.IndexOf("Single") > -1 Then
                                Me.cmbKeyColumn.Items.Add(objTable.Columns(shtIdx).ColumnName)
                                Me.cmbDspColumn.Items.Add(objTable.Columns(shtIdx).ColumnName)
                                Call Me.mInsertDataGridViewDisplay(dgvDisplay, objTable.Columns(shtIdx).ColumnName)
                                Call Me.mInsertDataGridViewSearch(dgvSearch, objTable.Columns(shtIdx).ColumnName, objTable.Columns(shtIdx).DataType.FullName)
                            End If
                        Next
                    End If
                    ' When no column passes the filter, Save stays disabled. Otherwise setting the
                    ' index raises the combo handlers, which assign the roles in the grid.
                    If Me.cmbKeyColumn.Items.Count = 0 Then
                        basAdvEditCommon.basWfs_CommonErrMsg("カラム情報の取得に失敗しました")
                        Me.btnSave.Enabled = False
                    Else
                        ' Example: columns CD and NAME give key CD and display NAME. A table with
                        ' one usable column X gets X in both combos, which the handlers turn into
                        ' a single KEYDISPLAY row.
                        Me.cmbKeyColumn.SelectedIndex = 0

                        If Me.cmbDspColumn.Items.Count > 1 Then
                            Me.cmbDspColumn.SelectedIndex = 1
                        Else
                            Me.cmbDspColumn.SelectedIndex = 0
                        End If
                        Me.btnSave.Enabled = True
                    End If

                Else
                    basAdvEditCommon.basWfs_CommonErrMsg("カラム情報の取得に失敗しました")
                    Me.btnSave.Enabled = False
                End If
            Else
                basAdvEditCommon.basWfs_CommonErrMsg("テーブル名が指定されていません")
                Me.btnSave.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' データグリッドビュー（表示）　作成
    ''' </summary>
    Public Sub mCreateDataGridViewDisplay()
        ' Columns are added in the same order as the cells built by mInsertDataGridViewDisplay,
        ' and that order also fixes the positions enumDisplayName relies on: Type 1, Visible 4,
        ' Nowrap 5. Users cannot add or delete rows; rows come only from mSetColumnList.
        With dgvDisplay

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False

            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString, "カラム名")

            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.Type.ToString, "種別")

            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString, "見出し")
            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.Size.ToString, "サイズ")

            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString, "表示")
            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.Nowrap.ToString, "改行禁止")

            .Columns.Add(frmPE_MasterReferDetail.enumDisplayName.Number.ToString, "順番")
            ' The order column is hidden. Its values, set by displayRowSetting or restored from
            ' the saved items, are the sort key the combo handlers use.
            .Columns(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Visible = False
        End With

    End Sub

    ''' <summary>
    ''' データグリッドビュー（表示）　行追加
    ''' </summary>
    Public Sub mInsertDataGridViewDisplay(ByRef rdgvDisplay As DataGridView, ByVal vstrColumnName As String)

        ' A new row starts unused: Type NONE, visible and nowrap NO, blank caption and size, and
        ' order 9999. SetPropertyDisplay skips such a row, and the sort by order keeps it after
        ' the key and display rows, which have orders 1 and 2.
        Dim dgvcbSarchOption As DataGridViewComboBoxCell
        Dim dgvRow As New DataGridViewRow()
        Dim dgtcTextBox As DataGridViewTextBoxCell

        dgtcTextBox = New DataGridViewTextBoxCell()
        dgtcTextBox.Value = vstrColumnName
        dgvRow.Cells.Add(dgtcTextBox)
        dgtcTextBox.ReadOnly = True

        dgvcbSarchOption = New DataGridViewComboBoxCell()
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_KEY)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_DISPLAY)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_KEYDISPLAY)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_OTHER)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_NONE)
        dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_NONE
        dgvRow.Cells.Add(dgvcbSarchOption)

        dgtcTextBox = New DataGridViewTextBoxCell()
        dgtcTextBox.Value = ""
        dgvRow.Cells.Add(dgtcTextBox)

        dgtcTextBox = New DataGridViewTextBoxCell()
        dgtcTextBox.Value = ""
        dgvRow.Cells.Add(dgtcTextBox)

        dgvcbSarchOption = New DataGridViewComboBoxCell()
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_YES)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_NO)
        dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_NO
        dgvRow.Cells.Add(dgvcbSarchOption)

        dgvcbSarchOption = New DataGridViewComboBoxCell()
        ' The nowrap combo lists NO before YES, the reverse of the visible combo; only the list
        ' order differs.
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_NO)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_YES)
        dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_NO
        dgvRow.Cells.Add(dgvcbSarchOption)

        dgtcTextBox = New DataGridViewTextBoxCell()
        ' Stored as an Integer, like the orders written by displayRowSetting.
        dgtcTextBox.Value = 9999
        dgvRow.Cells.Add(dgtcTextBox)

        rdgvDisplay.Rows.Add(dgvRow)

    End Sub

    ''' <summary>
    ''' データグリッドビュー（検索）　作成
    ''' </summary>
    Public Sub mCreateDataGridSearchDisplay()
        ' Columns are added in the same order as the cells built in mInsertDataGridViewSearch; all
        ' lookups use the column names from enumSearchName.
        With Me.dgvSearch
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False

            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString, "カラム名")
            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.DataType.ToString, "データ型")
            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.Visible.ToString, "表示")
            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.ItemName.ToString, "見出し")
            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.OptionLayout.ToString, "検索オプション")
            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.OptionSelect.ToString, "初期検索条件オプション")

            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.Value1.ToString, "初期検索[From]")
            .Columns.Add(frmPE_MasterReferDetail.enumSearchName.Value2.ToString, "初期検索[To]")
        End With
    End Sub

    ''' <summary>
    ''' データグリッドビュー（検索）　設定
    ''' </summary>
    ''' <param name="rdgvSearch">DataGridView</param>
    ''' <param name="vstrColumnName">カラム名</param>
    ''' <param name="vstrDataType">データ型</param>
    Public Sub mInsertDataGridViewSearch(ByRef rdgvSearch As DataGridView, ByVal vstrColumnName As String, ByVal vstrDataType As String)

        Dim txtSearchOption As DataGridViewTextBoxCell
        Dim dgvcbSarchOption As DataGridViewComboBoxCell
        Dim dgvRow As New DataGridViewRow()

        txtSearchOption = New DataGridViewTextBoxCell()
        txtSearchOption.Value = vstrColumnName
        dgvRow.Cells.Add(txtSearchOption)
        txtSearchOption.ReadOnly = True


        txtSearchOption = New DataGridViewTextBoxCell()
        ' A full name containing String, or exactly System.Byte or System.Guid, counts as
        ' character. A name containing Date, such as System.DateTime, counts as date. All others,
        ' such as System.Int32 or System.Decimal, count as number. The same test is repeated for
        ' both option combos below.
        If InStr(vstrDataType, "String") > 0 Or vstrDataType = "System.Byte" Or vstrDataType = "System.Guid" Then
            txtSearchOption.Value = ADV_EDIT_MASTERREFER_SEARCH_CHAR
        ElseIf InStr(vstrDataType, "Date") > 0 Then
            txtSearchOption.Value = ADV_EDIT_MASTERREFER_SEARCH_DATE
        Else
            txtSearchOption.Value = ADV_EDIT_MASTERREFER_SEARCH_NUMBER
        End If
        dgvRow.Cells.Add(txtSearchOption)
        txtSearchOption.ReadOnly = True

        dgvcbSarchOption = New DataGridViewComboBoxCell()
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_YES)
        dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_NO)
        ' Search rows start hidden; the display combo handler makes the display column's row
        ' visible.
        dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_NO
        dgvRow.Cells.Add(dgvcbSarchOption)

        txtSearchOption = New DataGridViewTextBoxCell()
        txtSearchOption.Value = ""
        dgvRow.Cells.Add(txtSearchOption)

        ' Character columns offer all five options, with the vague-search option as the default
        ' layout. Date and number columns offer only none and range, with range as the default.
        dgvcbSarchOption = New DataGridViewComboBoxCell()
        If InStr(vstrDataType, "String") > 0 Or vstrDataType = "System.Byte" Or vstrDataType = "System.Guid" Then
            dgvcbSarchOption.Items.Add(WFS_STR_NOT_SEL)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_VAGUE)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_RANGE)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE)
            dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_SEARCH_VAGUE
        ElseIf InStr(vstrDataType, "Date") > 0 Then
            dgvcbSarchOption.Items.Add(WFS_STR_NOT_SEL)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_RANGE)
            dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_SEARCH_RANGE
        Else
            dgvcbSarchOption.Items.Add(WFS_STR_NOT_SEL)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_RANGE)
            dgvcbSarchOption.Value = ADV_EDIT_MASTERREFER_SEARCH_RANGE
        End If

        dgvRow.Cells.Add(dgvcbSarchOption)

        dgvcbSarchOption = New DataGridViewComboBoxCell()
        If InStr(vstrDataType, "String") > 0 Or vstrDataType = "System.Byte" Or vstrDataType = "System.Guid" Then
            dgvcbSarchOption.Items.Add(WFS_STR_NOT_SEL)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_VAGUE)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_RANGE)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_DATE_NONE)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_DATE_RANGE)
        ElseIf InStr(vstrDataType, "Date") > 0 Then
            dgvcbSarchOption.Items.Add(WFS_STR_NOT_SEL)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_RANGE)
        Else
            dgvcbSarchOption.Items.Add(WFS_STR_NOT_SEL)
            dgvcbSarchOption.Items.Add(ADV_EDIT_MASTERREFER_SEARCH_RANGE)
        End If
        ' The initial search condition always starts as none, whatever the type.
        dgvcbSarchOption.Value = WFS_STR_NOT_SEL


        dgvRow.Cells.Add(dgvcbSarchOption)

        txtSearchOption = New DataGridViewTextBoxCell()
        txtSearchOption.Value = ""
        dgvRow.Cells.Add(txtSearchOption)
        txtSearchOption = New DataGridViewTextBoxCell()
        txtSearchOption.Value = ""
        dgvRow.Cells.Add(txtSearchOption)

        rdgvSearch.Rows.Add(dgvRow)

    End Sub

    ''' <summary>
    ''' キーの項目変更
    ''' </summary>
    Private Sub cmbKeyColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKeyColumn.SelectedIndexChanged
        ' Moves the key role to the column named in the key combo. That row becomes KEYDISPLAY if
        ' it already held the display role, otherwise KEY. Every other row still holding the key
        ' role then gives it up, KEYDISPLAY falling back to DISPLAY and KEY to NONE. Example: the
        ' key moves from A (KEY) to B (DISPLAY); B becomes KEYDISPLAY with size 100% and order 1,
        ' A becomes NONE with order 9999, and the sort puts B first.
        Dim rowKey As DataGridViewRow

        '表示がキーの場合、変更する
        Dim Query = From row As DataGridViewRow In Me.dgvDisplay.Rows _
                    Where row.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value = Me.cmbKeyColumn.Text

        rowKey = Query.ElementAtOrDefault(0)
        Query = Nothing
        ' When the combo text names no row, as with an empty combo, roles and order are left alone
        ' and only mChangeColumn runs.
        If rowKey IsNot Nothing Then
            If rowKey.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_DISPLAY Or rowKey.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY Then
                displayRowSetting(rowKey, ADV_EDIT_MASTERREFER_KEYDISPLAY)
            Else
                displayRowSetting(rowKey, ADV_EDIT_MASTERREFER_KEY)
            End If
            ' row.Cells(1) is the Type cell by position. The query is evaluated as the loop runs,
            ' and each row is tested once, before its own change. The row just given the key role
            ' is excluded by its column name, not by its type.
            Dim Query2 = From row As DataGridViewRow In Me.dgvDisplay.Rows _
                         Where row.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value <> Me.cmbKeyColumn.Text And (row.Cells(1).Value = ADV_EDIT_MASTERREFER_KEY Or row.Cells(1).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY)
            For Each row As DataGridViewRow In Query2
                If row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY Then
                    displayRowSetting(row, ADV_EDIT_MASTERREFER_DISPLAY)
                Else
                    displayRowSetting(row, ADV_EDIT_MASTERREFER_NONE)
                End If
            Next
            '念のためソート

            dgvDisplay.Sort(dgvDisplay.Columns(frmPE_MasterReferDetail.enumDisplayName.Number.ToString), System.ComponentModel.ListSortDirection.Ascending)

            ' displayRowSetting blanked the captions of the rows whose role changed, so the title
            ' boxes are written back into the rows.
            txtKeyColumnTitle_TextChanged(Nothing, Nothing)
            txtDspColumnTitle_TextChanged(Nothing, Nothing)
        End If
        mChangeColumn()
    End Sub

    ''' <summary>
    ''' 表示の項目変更
    ''' </summary>
    Private Sub cmbDspColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDspColumn.SelectedIndexChanged
        ' Mirror of the key handler for the display role. The chosen row becomes KEYDISPLAY if it
        ' held the key role, otherwise DISPLAY. Any other row with the display role falls back,
        ' KEYDISPLAY to KEY and DISPLAY to NONE. Example: with A as KEY, display moves from B
        ' (DISPLAY) to C (NONE); C becomes DISPLAY with size 75% and order 2, and B becomes NONE.
        Dim rowDsp As DataGridViewRow

        '表示がキーの場合、変更する
        Dim Query = From row As DataGridViewRow In Me.dgvDisplay.Rows _
                    Where row.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value = Me.cmbDspColumn.Text
        rowDsp = Query.ElementAtOrDefault(0)
        Query = Nothing
        If Not rowDsp Is Nothing Then

            If rowDsp.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEY Or rowDsp.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY Then
                Call displayRowSetting(rowDsp, ADV_EDIT_MASTERREFER_KEYDISPLAY)
            Else
                displayRowSetting(rowDsp, ADV_EDIT_MASTERREFER_DISPLAY)
            End If
            Dim Query2 = From row As DataGridViewRow In Me.dgvDisplay.Rows _
                         Where row.Cells(frmPE_MasterReferDetail.enumDisplayName.ColumnName.ToString).Value <> Me.cmbDspColumn.Text And (row.Cells(1).Value = ADV_EDIT_MASTERREFER_DISPLAY Or row.Cells(1).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY)
            For Each row As DataGridViewRow In Query2
                If row.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY Then
                    displayRowSetting(row, ADV_EDIT_MASTERREFER_KEY)
                Else
                    displayRowSetting(row, ADV_EDIT_MASTERREFER_NONE)
                End If
            Next
            '念のためソート

            dgvDisplay.Sort(dgvDisplay.Columns(frmPE_MasterReferDetail.enumDisplayName.Number.ToString), System.ComponentModel.ListSortDirection.Ascending)

        End If

        '検索表示の項目を初期値
        Dim Query3 = From row As DataGridViewRow In Me.dgvSearch.Rows _
                    Where row.Cells(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString).Value = Me.cmbDspColumn.Text

        Dim rowSearch As DataGridViewRow
        ' Only the first search row with that column name is taken; with no match, the search rows
        ' are left alone.
        rowSearch = Query3.ElementAtOrDefault(0)
        Query3 = Nothing
        ' On a selection (not on the save, which passes no sender) the display column's search row
        ' becomes visible and every other search row hidden with a blank caption. The caption
        ' handlers below then write the title boxes into the key and display rows.
        If Not rowSearch Is Nothing And Not sender Is Nothing Then
            rowSearch.Cells(frmPE_MasterReferDetail.enumSearchName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_YES
            rowSearch.Cells(frmPE_MasterReferDetail.enumSearchName.ItemName.ToString).Value = ADV_EDIT_MASTERREFER_VALUE
            'その他はクリア
            Dim Query4 = From row As DataGridViewRow In Me.dgvSearch.Rows _
                        Where row.Cells(frmPE_MasterReferDetail.enumSearchName.ColumnName.ToString).Value <> Me.cmbDspColumn.Text

            For Each row As DataGridViewRow In Query4
                row.Cells(frmPE_MasterReferDetail.enumSearchName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_NO
                row.Cells(frmPE_MasterReferDetail.enumSearchName.ItemName.ToString).Value = ""
            Next

        End If
        ' Runs on every call, including when the combo named no row and when called from the save.
        ' The key and display rows therefore carry the title box texts before the master object is
        ' built.
        txtKeyColumnTitle_TextChanged(Nothing, Nothing)
        txtDspColumnTitle_TextChanged(Nothing, Nothing)

        mChangeColumn()

    End Sub

    ''' <summary>
    ''' キー＆表示が同一カラムであるか？
    ''' </summary>
    Private Sub mChangeColumn()

        ' When key and display are one column, the display title box is disabled, because the key
        ' title handler copies its text into it.
        If Me.cmbKeyColumn.Text = Me.cmbDspColumn.Text Then
            Me.txtDspColumnTitle.Enabled = False
        Else
            Me.txtDspColumnTitle.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' 表示の項目初期化するか？
    ''' </summary>
    ''' <param name="robjRow">設定するカラム名</param>
    ''' <param name="vstrType">種別</param>
    Public Sub displayRowSetting(ByRef robjRow As DataGridViewRow, ByVal vstrType As String)

        ' Defaults per role. Key is 25% and display 75%, which together fill 100%, the same width
        ' a single Key+display row gets. The order values are 1 for the key or Key+display row, 2
        ' for the display row and 9999 for unused rows. Nowrap is on only for a key-only row. A row
        ' that already holds the role keeps its values.
        If robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = vstrType Then Exit Sub
        Select Case vstrType

            Case ADV_EDIT_MASTERREFER_KEY
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEY
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap.ToString).Value = ADV_EDIT_MASTERREFER_YES
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_YES
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value = "25%"
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value = ""
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value = 1


            Case ADV_EDIT_MASTERREFER_DISPLAY
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_DISPLAY
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_YES
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap.ToString).Value = ADV_EDIT_MASTERREFER_NO
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value = "75%"
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value = ""
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value = 2


            Case ADV_EDIT_MASTERREFER_KEYDISPLAY
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_KEYDISPLAY
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_YES
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap.ToString).Value = ADV_EDIT_MASTERREFER_NO
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value = "100%"
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value = ""
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value = 1

            ' SetPropertyDisplay later drops NONE rows, so their blank size and 9999 order never
            ' reach the saved items.
            Case ADV_EDIT_MASTERREFER_NONE

                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Type.ToString).Value = ADV_EDIT_MASTERREFER_NONE
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Visible.ToString).Value = ADV_EDIT_MASTERREFER_NO
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Nowrap.ToString).Value = ADV_EDIT_MASTERREFER_NO
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Size.ToString).Value = ""
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.ItemName.ToString).Value = ""
                robjRow.Cells(frmPE_MasterReferDetail.enumDisplayName.Number.ToString).Value = 9999

        End Select
    End Sub

    ''' <summary>
    ''' 参照型の変更
    ''' </summary>
    Private Sub rdoTypeTable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoTypeTable.CheckedChanged
        ' Both radio handlers fire on one switch, as one radio unchecks and the other checks, so
        ' TypeTableRadioChange runs twice. It only resets state, so the second run changes
        ' nothing.
        TypeTableRadioChange()
    End Sub

    ''' <summary>
    ''' 参照型の変更
    ''' </summary>
    Private Sub rdoTypeView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoTypeView.CheckedChanged
        TypeTableRadioChange()
    End Sub

    ''' <summary>
    ''' 参照型の変更
    ''' </summary>
    Private Sub TypeTableRadioChange()
        ' A table/view switch makes the loaded table list stale. The list, both column combos and
        ' Save are reset, and the table button must be pressed again. Clearing the DataSource can
        ' raise the table combo's SelectedIndexChanged, whose mSetColumnList call then clears both
        ' grids.
        cmbTableName.DataSource = Nothing
        cmbKeyColumn.Items.Clear()
        cmbDspColumn.Items.Clear()
        btnSave.Enabled = False
    End Sub

    ''' <summary>
    ''' キー項目見出しの変更
    ''' </summary>
    Private Sub txtKeyColumnTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKeyColumnTitle.TextChanged
        ' Writes the key title into the key column's caption in both grids. When key and display
        ' name one column, the text is also copied into the display title box, whose own
        ' TextChanged writes the same caption again. Example: key and display both NAME and key
        ' title X; both NAME rows get caption X, and the display box shows X.
        mChangeDisplayGridView(cmbKeyColumn.Text, enumDisplayName.ItemName, txtKeyColumnTitle.Text)
        mChangeSearchGridView(cmbKeyColumn.Text, enumSearchName.ItemName, txtKeyColumnTitle.Text)
        If Me.cmbKeyColumn.Text = Me.cmbDspColumn.Text Then
            txtDspColumnTitle.Text = txtKeyColumnTitle.Text
        End If
    End Sub
    ''' <summary>
    ''' 表示項目見出しの変更
    ''' </summary>
    Private Sub txtDspColumnTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDspColumnTitle.TextChanged
        ' Writes the display title into the display column's caption in both grids. With key and
        ' display on one column, this runs after the key handler and writes the mirrored text.
        mChangeDisplayGridView(cmbDspColumn.Text, enumDisplayName.ItemName, txtDspColumnTitle.Text)
        mChangeSearchGridView(cmbDspColumn.Text, enumSearchName.ItemName, txtDspColumnTitle.Text)
    End Sub

    ''' <summary>
    ''' MasterGridViewのColumn変更
    ''' </summary>
    Private Sub mChangeDisplayGridView(ByVal vstrTargetColumnName As String, ByVal venumTarget As enumDisplayName, ByVal vstrChangeText As String)

        ' The cell is set only when exactly one row has that column name; an empty combo or an
        ' unknown name changes nothing. The target cell is named by the text of the enum member.
        Dim Query = From clsRow As DataGridViewRow In dgvDisplay.Rows _
                               Where clsRow.Cells(enumDisplayName.ColumnName.ToString).Value = vstrTargetColumnName

        Dim aobjRow() As DataGridViewRow = Query.ToArray

        If aobjRow.Length = 1 Then
            aobjRow(0).Cells(venumTarget.ToString).Value = vstrChangeText
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the search grid: exactly one matching row, otherwise no change.
    ''' </summary>
    Private Sub mChangeSearchGridView(ByVal vstrTargetColumnName As String, ByVal venumTarget As enumSearchName, ByVal vstrChangeText As String)

        Dim Query = From clsRow As DataGridViewRow In dgvSearch.Rows _
                               Where clsRow.Cells(enumSearchName.ColumnName.ToString).Value = vstrTargetColumnName

        Dim aobjRow() As DataGridViewRow = Query.ToArray

        If aobjRow.Length = 1 Then
            aobjRow(0).Cells(venumTarget.ToString).Value = vstrChangeText
        End If

    End Sub

    ''' <summary>
    ''' データベース製品の変更
    ''' </summary>
    Private Sub rdoSQL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoSQL.CheckedChanged
        ' Each product change unchecks one radio and checks another, so mDBProductChange can run
        ' twice. It derives everything from the current checks, so repeated runs agree.
        mDBProductChange()
    End Sub

    ''' <summary>
    ''' データベース製品の変更
    ''' </summary>
    Private Sub rdoOracle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoOracle.CheckedChanged
        mDBProductChange()
    End Sub

    ''' <summary>
    ''' データベース製品の変更
    ''' </summary>
    Private Sub rdoDB2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDB2.CheckedChanged
        mDBProductChange()
    End Sub

    ''' <summary>
    ''' データベース製品の変更
    ''' </summary>
    Private Sub mDBProductChange()

        ' Oracle connects by service name, so the label changes and the database box is disabled;
        ' the other products use a server name and a database.
        If rdoOracle.Checked Then
            lblDBName.Text = "サービス名(&M)："
            txtDataBase.Enabled = False
        Else
            lblDBName.Text = "サーバー名(&M)："
            txtDataBase.Enabled = True
        End If
        ' Only SqlServer offers the authentication choice. For the other products the user and
        ' password boxes are always enabled and the auth group is disabled. The checked auth radio
        ' keeps its state, though, and mstrConnectString and CreateMasterObject still pass it on.
        If rdoSQL.Checked Then
            If rdoAuthWindows.Checked Then
                txtUserName.Enabled = False
                txtPassword.Enabled = False
            Else
                txtUserName.Enabled = True
                txtPassword.Enabled = True
            End If
            grpAuthType.Enabled = True
        Else
            txtUserName.Enabled = True
            txtPassword.Enabled = True
            grpAuthType.Enabled = False
        End If
    End Sub


    Private Sub rdoAuthSQL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoAuthSQL.CheckedChanged
        mChangeRefDBAuthType()
    End Sub

    Private Sub rdoAuthWindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoAuthWindows.CheckedChanged
        mChangeRefDBAuthType()
    End Sub

    ''' <summary>
    ''' Enables the credential boxes only for SQL authentication. The user can switch these radios
    ''' only while the auth group is enabled, which is for SqlServer, and mDBProductChange
    ''' re-enables the boxes when the product changes.
    ''' </summary>
    Private Sub mChangeRefDBAuthType()
        If rdoAuthWindows.Checked Then
            txtUserName.Enabled = False
            txtPassword.Enabled = False
        Else
            txtUserName.Enabled = True
            txtPassword.Enabled = True
        End If
    End Sub

End Class
