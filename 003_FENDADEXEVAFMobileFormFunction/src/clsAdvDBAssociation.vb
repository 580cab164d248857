' Binds one block of a form to database columns: each clsAdvCtrlColumn in paobjItem pairs a column
' with HtmlControls on the page, and penumDBTableType selects a Main block (one record) or a
' Detail block (rows 1 to intDetailLoopCnt, with controls suffixed by row number). Init stamps
' Adv* attributes on the controls, CreateCheckScript and CreateDetailBlankCheckFunction emit
' client JavaScript checks, mGetApplyData turns posted values into <DBData> XML, and
' mLoadDataTable writes stored values back. SetCtrlIsReadOnly rewrites each item's pblnIsReadOnly,
' which the other steps read, so it must run before them to take effect. mSetReadWriteState and
' mSetReadOnlyState pass those flags to each item's format object.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

''' <summary>
''' Form DBテンプレート用関連クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class clsAdvDBAssociation
#Region "'' 定数"
    '' 案件フロートランザクション用カラム名
    Public Const ADV_FLOW_JOBNO As String = "ADV_FLOW_JOBNO"
    ''' <summary>
    ''' Column that numbers detail records in the apply XML, counting from 1 over the rows that had
    ''' input; mLoadDetailTable reads it back as the row index handed to each format.
    ''' </summary>
    Private Const ADV_RECINDEX As String = "ADV_RECINDEX"
    ''' <summary>
    ''' Column written with the fixed value "1" as the first Data element of every Main apply
    ''' record; detail records do not include it.
    ''' </summary>
    Private Const ADV_FLOW_STAT As String = "ADV_FLOW_STAT"

    '' HTML ATTRIBUTE カラム名
    Private Const ADVDATATYPE As String = "AdvDataType"
    ''' <summary>
    ''' Attribute names stamped onto each control by the SetHTMLAttribute overload that takes a
    ''' control; the default-value and read-only names are Public, so code outside this class can
    ''' use the same attribute names.
    ''' </summary>
    Public Const ADVDEFAULTVALUE As String = "AdvDefaultValue"
    Public Const ADVISREADONLY As String = "AdvIsReadOnly"
    Private Const ADVMAXVALUE As String = "AdvMaxValue"
    Private Const ADVMINVALUE As String = "AdvMinValue"
    Private Const ADVFROMVALUE As String = "AdvFromValue"
    Private Const ADVTOVALUE As String = "AdvToValue"
    ''' <summary>
    ''' Unlike the Adv* names, this is the standard HTML maxlength attribute, so on text inputs the
    ''' browser itself limits how many characters can be typed.
    ''' </summary>
    Private Const ADVMAXLENGTH As String = "maxlength"
#End Region

#Region "'' enum定義"
    '' Publicフィールド定義
    '' 明細データ取得件数変更用
    Public intDetailLoopCnt As Integer = 200
#End Region

#Region "'' Privateフィールド定義"
    '' nullの場合に、insert時に""を使うかを判定する
    Private _pblnNullInsert As Boolean = False

    ''' <summary>
    ''' Passed as the last argument to each format's mCreateDetailmBlankCheckFunctionName when the
    ''' detail blank-check function is built; no other member of this class reads it.
    ''' </summary>
    Public Property pblnNullInsert() As Boolean
        Get
            Return _pblnNullInsert
        End Get
        Set(ByVal value As Boolean)
            _pblnNullInsert = value
        End Set
    End Property

    '' Numericのnullの場合に、insert時に"0"を使うかを判定する
    Private _pblnNumericNullInsert As Boolean = True

    Public Property pblnNumericNullInsert() As Boolean
        Get
            Return _pblnNumericNullInsert
        End Get
        Set(ByVal value As Boolean)
            _pblnNumericNullInsert = value
        End Set
    End Property

    ''' <summary>
    ''' Written into the Table attribute of every &lt;Common&gt; element with each single quote
    ''' doubled, e.g. A'B becomes A''B.
    ''' </summary>
    Private _pstrTableName As String
    Private _pblnStatFlag As Boolean = False
    ''' <summary>
    ''' Chooses the Main or Detail branch in every dispatching method. For a value that is neither,
    ''' CreateCheckScript returns Nothing, mGetApplyData returns an empty string, and Init,
    ''' mLoadDataTable and the two read-state methods change nothing; CreateDetailBlankCheckFunction
    ''' still builds its function, because it returns early only for Main.
    ''' </summary>
    Private _penumDBTableType As clsDefinition.enumDBTableType
    '' DB登録項目設定クラス
    Private _paobjItem As clsAdvCtrlColumn()
#End Region

#Region "'' Txtフィールド定義"

    Public Property pstrTableName() As String
        Get
            Return _pstrTableName
        End Get
        Set(ByVal value As String)
            _pstrTableName = value
        End Set
    End Property

    Public Property pblnStatFlag() As Boolean
        Get
            Return _pblnStatFlag
        End Get
        Set(ByVal value As Boolean)
            _pblnStatFlag = value
        End Set
    End Property
#End Region

#Region "'' enum用プロパティ定義"

    Public Property penumDBTableType() As clsDefinition.enumDBTableType
        Get
            Return _penumDBTableType
        End Get
        Set(ByVal value As clsDefinition.enumDBTableType)
            _penumDBTableType = value
        End Set
    End Property
#End Region

#Region "'' 内部Txtプロパティ定義"

    ''' <summary>明細件数の書式</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlIgnoreAttribute()> Public ReadOnly Property pstrDetailCountFormat() As String
        Get
            '' 現在は固定値
            Return "{0:0}"
        End Get
    End Property
#End Region

#Region "'' Itemプロパティ定義"
    ''' <summary>項目数指定</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property paobjItem() As clsAdvCtrlColumn()
        Get
            Return _paobjItem
        End Get
        Set(ByVal value As clsAdvCtrlColumn())
            _paobjItem = value
        End Set
    End Property
#End Region

#Region "'' ブロックのインデックス"
    ''' <summary>ブロックのインデックス</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property pintBlockIndex() As Integer
#End Region

#Region "'' 明細行数固定/任意入力が可変の場合で関数に渡す必要がある項目のみ必須項目()"
    ''' <summary>項目数指定</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property pintDetailMustCheck() As Nullable(Of Integer)
#End Region

#Region "'' Publicプロパティ定義"

    ''' <summary>明細のみの場合未入力チェック関数名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property pstrDetailmBlankCheckFunctionName() As String
        Get
            ' The JavaScript function definition in CreateDetailBlankCheckFunction and its call in
            ' CreateCheckScriptDetail both take their name from here, so they always agree; with
            ' pintBlockIndex 2 the name is "DetailBlankCheckBlock2", which keeps the functions of
            ' different blocks on one page apart.
            Return "DetailBlankCheckBlock" & pintBlockIndex.ToString
        End Get
    End Property

#End Region

#Region "'' Publicメソッド定義"

    ''' <summary>
    ''' Gathers each item's pstrInputStage through clsMethod.mArrayAdd, in paobjItem order, and
    ''' returns that array; when paobjItem is Nothing the result is Nothing.
    ''' </summary>
    Public Function GetCtrlInputStage() As String()
        ' Starts as Nothing so that clsMethod.mArrayAdd builds the array from empty.
        Dim aryCtrlInputState As String() = Nothing

        If Me.paobjItem Is Nothing = False Then
            For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                '' コントロールの区別情報を取得
                clsMethod.mArrayAdd(aryCtrlInputState, objCtrlColumn.pstrInputStage)
            Next
            Dim aryNew = aryCtrlInputState.Distinct
        End If

        Return aryCtrlInputState
    End Function

    ''' <summary>項目の読み取り制御判定メソッド</summary>
    ''' <param name="vstrInputStage">読み取り制御対象のコントロール区分</param>
    ''' <param name="vstrCurrentStage">現在の状態</param>
    ''' <param name="vblnIsApply">適用後の状態かを判断するフラグ</param>
    ''' <remarks></remarks>
    Public Sub SetCtrlIsReadOnly(ByVal vstrInputStage As String,
                                 ByVal vstrCurrentStage As String,
                                 ByVal vblnIsApply As Boolean)
        Dim ctrlState() As String
        ' Starts as read-only and is cleared only when the current stage is found in the list
        ' below.
        Dim blnCheckReadOnly As Boolean = True  '' 書き込み可能かをチェックするフラグ

        ' vstrInputStage may hold several stages separated by commas, and the item is writable
        ' when any one of them equals vstrCurrentStage. E.g. "10,20" with current stage "20" gives
        ' writable; with current stage "30" it gives read-only.
        ctrlState = vstrInputStage.Split(","c)

        '' 現在の状態が指定されたコントロールの処理対象かを判定
        For Each str As String In ctrlState
            ' Plain, case-sensitive equality with no trimming, so "10, 20" splits into " 20",
            ' which does not match "20".
            If str = vstrCurrentStage Then
                '' 書き込み可能
                blnCheckReadOnly = False
                Exit For
            End If
        Next

        ' Only items whose pstrInputStage equals the whole vstrInputStage string are changed; with
        ' vstrInputStage "10,20", an item whose stage is just "20" is left untouched.
        If Me.paobjItem Is Nothing = False Then
            '' 実行対象となったコントロールを呼び元に設定する
            Dim objCtrlColumn = From item As clsAdvCtrlColumn In Me.paobjItem
                    Where item.pstrInputStage = vstrInputStage

            '' 対象の項目に
            '' プロパティのIsReadOnlyを設定する
            Dim itemSet = objCtrlColumn.ToArray
            ' Before apply, every matched item becomes read-only. After apply, master-format items
            ' and drop-down lists that have a master setting are always read-only, and every other
            ' item takes the stage result computed above.
            For Each item As clsAdvCtrlColumn In itemSet
                '' 適用後の状態かを判定
                If vblnIsApply = False Then
                    '' 読み取り専用
                    item.pblnIsReadOnly = True
                Else
                    '' マスタコントロール
                    If item.pobjFormat.GetType.Name = GetType(clsAdvFormatMaster).Name Then
                        ' Formats are matched by runtime type name, so a class derived from
                        ' clsAdvFormatMaster has a different name and falls through to the stage
                        ' rule.
                        item.pblnIsReadOnly = True
                    Else

                        If item.pobjFormat.GetType.Name = GetType(clsAdvFormatDropDownList).Name Then
                            If CType(item.pobjFormat, clsAdvFormatDropDownList).pobjMasterSetting IsNot Nothing Then
                                item.pblnIsReadOnly = True
                                ' Skips the assignment below, which would otherwise overwrite the
                                ' forced read-only flag with the stage result.
                                Continue For
                            End If
                        End If

                        '' 書き込み可能かを判定するフラグで
                        '' 読み取り専用を制御
                        item.pblnIsReadOnly = blnCheckReadOnly
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only writes attributes. The AdvIsReadOnly value it writes is whatever pblnIsReadOnly holds
    ''' at this moment, so the read-only flags have to be settled before this call.
    ''' </summary>
    Public Sub Init(ByRef robjPage As Page)
        '' HTML属性設定
        Call SetHTMLAttribute(robjPage)
    End Sub

    ''' <summary>チェックスクリプト作成</summary>
    ''' <param name="vstrTab"></param>
    ''' <param name="robjPage"></param>
    ''' <remarks></remarks>
    Public Function CreateCheckScript(ByVal vstrTab As String, ByRef robjPage As Page) As System.Text.StringBuilder
        Dim objScript As System.Text.StringBuilder = Nothing

        ' Dispatches on table type; neither branch falls back, so objScript stays Nothing for any
        ' other type.
        Select Case Me.penumDBTableType
            Case clsDefinition.enumDBTableType.Main
                Return CreateCheckScriptMain(vstrTab, robjPage)
            Case clsDefinition.enumDBTableType.Detail
                Return CreateCheckScriptDetail(vstrTab, robjPage)
        End Select

        Return objScript
    End Function

    ''' <summary>チェックスクリプト作成</summary>
    ''' <param name="vstrTab"></param>
    ''' <param name="robjPage"></param>
    ''' <remarks></remarks>
    Public Function CreateCheckScriptMain(ByVal vstrTab As String, ByRef robjPage As Page) As System.Text.StringBuilder
        Dim objInput As HtmlControl
        ' robjPage.Form is the page's server form, and every control lookup below goes through its
        ' FindControl.
        Dim frm As HtmlForm = robjPage.Form
        Dim sbScript As New System.Text.StringBuilder

        Dim objControl As Object

        If Me.paobjItem Is Nothing = False Then
            For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                ' Read-only items get no client check at all.
                If objCtrlColumn.pblnIsReadOnly = False Then
                    ' Only the first control name is looked up. FindControl returns Nothing when
                    ' the name is absent, and that Nothing is passed on to the format unchanged.
                    objInput = CType(frm.FindControl(objCtrlColumn.pastrCtrlName(0)), HtmlControl)

                    Dim strTitle As String = ""
                    ' The title handed to the format comes from the control named by
                    ' pstrTitleCtrlName, with literal "<br/>" text removed; without such a control
                    ' the title is an empty string.
                    If objCtrlColumn.pstrTitleCtrlName IsNot Nothing AndAlso frm.FindControl(objCtrlColumn.pstrTitleCtrlName) IsNot Nothing Then
                        objControl = CType(frm.FindControl(objCtrlColumn.pstrTitleCtrlName), HtmlGenericControl)
                        If objControl IsNot Nothing Then
                            strTitle = CType(objControl, HtmlGenericControl).InnerText.Replace("<br/>", "")
                        End If
                    End If

                    ' The format object writes the checks for this column; this method only
                    ' collects the fragments, one per line, in paobjItem order.
                    sbScript.AppendLine(objCtrlColumn.pobjFormat.mCreateClientCheckScriptMain(vstrTab,
                                                                                              objCtrlColumn.pastrCtrlName,
                                                                                              strTitle,
                                                                                              objCtrlColumn.pblnIsReadOnly,
                                                                                              objInput,
                                                                                              objCtrlColumn.penumInputType).ToString)
                End If
            Next
        End If

        Return sbScript
    End Function

    ''' <summary>チェックスクリプト作成</summary>
    ''' <param name="vstrTab"></param>
    ''' <param name="robjPage"></param>
    ''' <remarks></remarks>
    Public Function CreateCheckScriptDetail(ByVal vstrTab As String, ByRef robjPage As Page) As System.Text.StringBuilder
        Dim objInput As HtmlControl
        Dim frm As HtmlForm = robjPage.Form
        Dim sbScript As New System.Text.StringBuilder

        Dim objControl As Object

        ' Builds a JavaScript loop over the detail rows. With intDetailLoopCnt 200 and
        ' pintBlockIndex 2, it emits a loop from 1 to 200 that reads the hidden fields
        ' hdnDispDetail2_1, hdnDispDetail2_2 and so on.
        sbScript.AppendLine(vstrTab & String.Format("for (var intIndex = 1; intIndex <= {0}; intIndex++)", Me.intDetailLoopCnt.ToString))
        sbScript.AppendLine(vstrTab & "{")

        ' The generated loop ends at the first row whose hidden field is undefined or null, so
        ' rows after the first missing number are never checked.
        sbScript.AppendLine(vstrTab & vbTab & String.Format("if (typeof frmFormData.elements(""hdnDispDetail{0}_"" + intIndex) == 'undefined') break;", String.Format(pintBlockIndex.ToString, {})))   '' 未入力の場合取得
        sbScript.AppendLine(vstrTab & vbTab & String.Format("if (frmFormData.elements(""hdnDispDetail{0}_"" + intIndex) == null) break;", String.Format(pintBlockIndex.ToString, {})))   '' 未入力の場合取得
        ' Rows whose hidden field is not "1" are skipped. mLoadDetailTable sets it to "1" for rows
        ' that received a value, and mSetReadOnlyState hides rows left at any other value.
        sbScript.AppendLine(vstrTab & vbTab & String.Format("if (frmFormData.elements(""hdnDispDetail{0}_"" + intIndex).value != ""1"") continue;", String.Format(pintBlockIndex.ToString, {})))   '' 未入力の場合取得
        ' With pintDetailMustCheck Nothing or 0, a row is checked only when the blank-check
        ' function returns true for it. With a value such as 3, rows 1 to 3 are always checked,
        ' and later rows only when that function returns true.
        If (Me.pintDetailMustCheck Is Nothing OrElse Me.pintDetailMustCheck = 0) Then
            sbScript.AppendLine(vstrTab & vbTab & String.Format("if ({0}(true, intIndex) == true)", Me.pstrDetailmBlankCheckFunctionName))
        Else
            sbScript.AppendLine(vstrTab & vbTab & String.Format("if ({0}(true, intIndex) == true || intIndex <= {1})", {Me.pstrDetailmBlankCheckFunctionName, Me.pintDetailMustCheck.ToString}))
        End If
        sbScript.AppendLine(vstrTab & vbTab & "{")

        ' ctlRow and ctlImg are assigned without var, so in the browser they are globals, visible
        ' to the per-column fragments emitted inside this same block.
        sbScript.AppendLine(vstrTab & vbTab & vbTab & String.Format("ctlRow = document.getElementById(""divDetail{0}_"" + intIndex);", pintBlockIndex.ToString))
        sbScript.AppendLine(vstrTab & vbTab & vbTab & String.Format("ctlImg = document.getElementById(""img{0}_"" + intIndex);", pintBlockIndex.ToString))

        ' Follows the same rules as the Main script, except that each format is given the row-1
        ' control as its sample and its code is placed inside the generated loop.
        For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
            If objCtrlColumn.pblnIsReadOnly = False Then
                '' ※コントロール名にindex置換用文字列{0}が存在しない場合
                If objCtrlColumn.pastrCtrlName(0).IndexOf("{0}") = -1 Then
                    ' Without a {0} slot, the row suffix is appended: "txtQty" becomes "txtQty_1".
                    ' With a slot, the suffix fills it: "txt{0}Qty" becomes "txt_1Qty".
                    ' pstrDetailCountFormat "{0:0}" turns 1 into "1".
                    objInput = CType(frm.FindControl(objCtrlColumn.pastrCtrlName(0) & "_" & String.Format(pstrDetailCountFormat, 1)), HtmlControl)
                Else
                    objInput = CType(frm.FindControl(String.Format(objCtrlColumn.pastrCtrlName(0), "_" & String.Format(Me.pstrDetailCountFormat, 1))), HtmlControl)
                End If

                Dim strTitle As String = ""
                If objCtrlColumn.pstrTitleCtrlName IsNot Nothing AndAlso frm.FindControl(objCtrlColumn.pstrTitleCtrlName) IsNot Nothing Then
                    objControl = CType(frm.FindControl(objCtrlColumn.pstrTitleCtrlName), HtmlGenericControl)
                    If objControl IsNot Nothing Then
                        strTitle = CType(objControl, HtmlGenericControl).InnerText.Replace("<br/>", "")
                    End If
                End If

                ' Two extra tabs indent the fragments so they sit inside the generated if block.
                sbScript.AppendLine(objCtrlColumn.pobjFormat.mCreateClientCheckScriptDetail(vstrTab & vbTab & vbTab,
                                                                                            objCtrlColumn.pastrCtrlName,
                                                                                            strTitle,
                                                                                            objCtrlColumn.pblnIsReadOnly,
                                                                                            objInput,
                                                                                            objCtrlColumn.penumInputType).ToString)
            End If
        Next

        ' Closes the if block and then the for loop, matching the two braces opened above.
        sbScript.AppendLine(vstrTab & vbTab & "}")
        sbScript.AppendLine(vstrTab & "}")

        Return sbScript
    End Function

    ''' <summary>明細のみ必須チェックスクリプト作成</summary>
    ''' <param name="vstrTab"></param>
    ''' <param name="robjPage"></param>
    ''' <remarks></remarks>
    Public Function CreateDetailBlankCheckFunction(ByVal vstrTab As String, ByRef robjPage As Page) As System.Text.StringBuilder
        Dim objInput As HtmlControl
        Dim frm As HtmlForm = robjPage.Form
        Dim sbScript As New System.Text.StringBuilder

        '' 明細情報でなければreturn
        If Me.penumDBTableType = clsDefinition.enumDBTableType.Main Then
            ' A Main block has no rows, so an empty builder is returned; any other table type gets
            ' the function.
            Return sbScript
        End If

        '' 未入力チェック用関数
        sbScript.AppendLine(vstrTab & String.Format("function {0}(vblnCheckAll, vintIndex)", Me.pstrDetailmBlankCheckFunctionName))
        ' The generated function has the shape function DetailBlankCheckBlockN(vblnCheckAll,
        ' vintIndex) { one fragment per Must or Optional item; return false; }. Items of other
        ' input types contribute nothing.
        sbScript.AppendLine(vstrTab & "{")

        '' 任意、必須入力どちらかを判断条件として追加
        For Each objCtrlColumn As clsAdvCtrlColumn In From item As clsAdvCtrlColumn In Me.paobjItem
                                                       Where item.penumInputType = clsDefinition.enumInputType.MustType Or item.penumInputType = clsDefinition.enumInputType.OptionalType

            '' 読み取り専用状態の場合条件追加
            If objCtrlColumn.pblnIsReadOnly Then
                '' 条件節開く
                sbScript.AppendLine(vstrTab & vbTab & "if(vblnCheckAll == true)")
                ' Read-only items are wrapped in if(vblnCheckAll == true), so their fragment runs
                ' only when the caller passes true, as CreateCheckScriptDetail does.
                sbScript.AppendLine(vstrTab & vbTab & "{")
            End If
            '' ※コントロール名にindex置換用文字列{0}が存在しない場合
            If objCtrlColumn.pastrCtrlName(0).IndexOf("{0}") = -1 Then
                ' Uses the same row-1 control lookup as CreateCheckScriptDetail; the control
                ' found, or Nothing, is passed to the format.
                objInput = CType(frm.FindControl(objCtrlColumn.pastrCtrlName(0) & "_" & String.Format(pstrDetailCountFormat, 1)), HtmlControl)
            Else
                objInput = CType(frm.FindControl(String.Format(objCtrlColumn.pastrCtrlName(0), "_" & String.Format(Me.pstrDetailCountFormat, 1))), HtmlControl)
            End If
            ' Unlike the check script, this function includes read-only items, and pblnNullInsert
            ' is passed through to the format.
            sbScript.AppendLine(objCtrlColumn.pobjFormat.mCreateDetailmBlankCheckFunctionName(vstrTab & vbTab & vbTab,
                                                                                              objCtrlColumn.pastrCtrlName,
                                                                                              objCtrlColumn.pblnIsReadOnly,
                                                                                              objInput,
                                                                                              objCtrlColumn.penumInputType,
                                                                                              Me.pblnNullInsert).ToString)
            '' 読み取り専用状態の場合閉じカッコ
            If objCtrlColumn.pblnIsReadOnly Then
                '' 条件節
                sbScript.AppendLine(vstrTab & vbTab & "}")
            End If
        Next

        '' 終端
        sbScript.AppendLine(vstrTab & vbTab & "return false;")
        ' In JavaScript the function returns false unless one of the fragments has returned
        ' earlier.
        sbScript.AppendLine(vstrTab & "}")

        Return sbScript
    End Function

    ''' <summary>DBカラム名取得</summary>
    ''' <param name="vaobjItem">項目数指定</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBColumnName(ByVal vaobjItem As clsAdvCtrlColumn()) As String()
        ' Returns the pstrColumnNameEscape of each item via clsMethod.mArrayAdd. An empty
        ' vaobjItem leaves the result Nothing, and vaobjItem itself must not be Nothing, because
        ' For Each cannot iterate Nothing.
        Dim strColumnName() As String = Nothing
        For Each objItem As clsAdvCtrlColumn In vaobjItem
            clsMethod.mArrayAdd(strColumnName, objItem.pstrColumnNameEscape)
        Next

        Return strColumnName
    End Function

#End Region

#Region "'' Privateメソッド定義"
    ''' <summary>HTMLエレメントの属性に読み取り不可にする属性（onreadonly）を追加する</summary>
    ''' <param name="robjPage">コントロールが存在するページ</param>
    ''' <remarks></remarks>
    Private Sub SetHTMLAttribute(ByRef robjPage As Page)
        ' The language code is always the empty string here and is only passed on to the custom
        ' attribute objects.
        Dim strLanguageCode As String = ""
        Select Case Me.penumDBTableType
            Case clsDefinition.enumDBTableType.Main
                Call SetHTMLAttributeMain(robjPage, strLanguageCode)
            Case clsDefinition.enumDBTableType.Detail
                Call SetHTMLAttributeDetail(robjPage, strLanguageCode)
        End Select
    End Sub

    ''' <summary>HTMLエレメントの属性に読み取り不可にする属性（onreadonly）を追加する</summary>
    ''' <param name="robjPage">コントロールが存在するページ</param>
    ''' <param name="vstrLanguageCode"></param>
    Private Sub SetHTMLAttributeMain(ByRef robjPage As Page, _
                                     ByVal vstrLanguageCode As String)
        Dim objInput As HtmlControl
        Dim frm As HtmlForm = robjPage.Form

        If Me.paobjItem Is Nothing = False Then
            For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                ' Main controls are looked up by their first name only; a name not found on the
                ' form is skipped without error.
                objInput = CType(frm.FindControl(objCtrlColumn.pastrCtrlName(0)), HtmlControl)
                If objInput IsNot Nothing Then
                    Call SetHTMLAttribute(objInput, _
                                          objCtrlColumn, _
                                          vstrLanguageCode)
                    '' サーバーコントロール属性設定
                    If objCtrlColumn.paobjHTMLCustom IsNot Nothing Then
                        ' clsAdvHTMLCustomBase.mGetHTMLCustom picks the custom attribute objects
                        ' for the All add type, and each of them then adds its attributes to the
                        ' same control.
                        For Each objCustam As clsAdvHTMLCustomBase In clsAdvHTMLCustomBase.mGetHTMLCustom(clsDefinition.enumHTMLAttributeAddType.All, objCtrlColumn.paobjHTMLCustom)
                            objCustam.mHTMLCustomAdd(objInput, _
                                                     clsDefinition.enumHTMLAttributeAddType.All, _
                                                     vstrLanguageCode)
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>HTMLエレメントの属性に読み取り不可にする属性（onreadonly）を追加する</summary>
    ''' <param name="robjPage">コントロールが存在するページ</param>
    ''' <param name="vstrLanguageCode"></param>
    Private Sub SetHTMLAttributeDetail(ByRef robjPage As Page, _
                                       ByVal vstrLanguageCode As String)
        Dim objInput As HtmlControl
        Dim frm As HtmlForm = robjPage.Form

        For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
            ' Each column is scanned row by row from 1 to intDetailLoopCnt. The scan for that
            ' column stops at the first row whose control is missing, so rows after a gap get no
            ' attributes.
            For intRow As Integer = 1 To Me.intDetailLoopCnt
                '' ※コントロール名にindex置換用文字列{0}が存在する場合
                If objCtrlColumn.pastrCtrlName(0).IndexOf("{0}") > 0 Then

                    ''CheckBoxList用処理
                    Dim IsReadOnlyFlg As Boolean = False

                    For Each strCtrlName As String In objCtrlColumn.pastrCtrlName

                        ' String.Format puts "_" and the row number into the slot; here the row
                        ' number is used as is, not through pstrDetailCountFormat.
                        objInput = CType(frm.FindControl(String.Format(strCtrlName, "_" & intRow.ToString)), HtmlControl)
                        If objInput IsNot Nothing Then
                            Call SetHTMLAttribute(objInput, _
                                                  objCtrlColumn, _
                                                  vstrLanguageCode)
                            '' サーバーコントロール属性設定
                            If objCtrlColumn.paobjHTMLCustom IsNot Nothing Then
                                For Each objCustam As clsAdvHTMLCustomBase In clsAdvHTMLCustomBase.mGetHTMLCustom(clsDefinition.enumHTMLAttributeAddType.All, objCtrlColumn.paobjHTMLCustom)
                                    objCustam.mHTMLCustomAdd(objInput, _
                                                             clsDefinition.enumHTMLAttributeAddType.All, _
                                                             vstrLanguageCode)
                                Next
                            End If
                        Else
                            ' Any missing name for this row ends the name loop and, below, the row
                            ' loop for this column.
                            IsReadOnlyFlg = True
                            Exit For
                        End If
                    Next

                    If IsReadOnlyFlg = False Then
                        ' Continue For moves on to the next row, because the name loop has already
                        ' finished.
                        Continue For
                    Else
                        Exit For
                    End If

                Else
                    '' ※コントロール名にindex置換用文字列{0}が存在しない場合

                    objInput = CType(frm.FindControl(String.Format("{0}_{1}", {objCtrlColumn.pastrCtrlName(0), String.Format(Me.pstrDetailCountFormat, intRow)})), HtmlControl)
                    ' Without a slot, the name is "name_row", e.g. "txtQty_5", and the first
                    ' missing row ends this column's scan.
                    If objInput Is Nothing Then Exit For

                    Call SetHTMLAttribute(objInput, _
                                          objCtrlColumn, _
                                          vstrLanguageCode)
                    '' サーバーコントロール属性設定
                    If objCtrlColumn.paobjHTMLCustom IsNot Nothing Then
                        For Each objCustam As clsAdvHTMLCustomBase In clsAdvHTMLCustomBase.mGetHTMLCustom(clsDefinition.enumHTMLAttributeAddType.All, objCtrlColumn.paobjHTMLCustom)
                            objCustam.mHTMLCustomAdd(objInput, _
                                                     clsDefinition.enumHTMLAttributeAddType.All, _
                                                     vstrLanguageCode)
                        Next
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the attributes for one control: data type, optional default value and read-only flag
    ''' for every item, plus format-specific limits chosen by the runtime type name of pobjFormat.
    ''' </summary>
    Private Sub SetHTMLAttribute(ByRef robjControl As HtmlControl, _
                                 ByVal vobjItem As clsAdvCtrlColumn, _
                                 ByVal vstrLanguageCode As String)
        ' The enum member's name, not its number, is written.
        robjControl.Attributes.Add(ADVDATATYPE, vobjItem.penumColumnDataType.ToString)   '' データタイプ
        If vobjItem.pobjFormat IsNot Nothing AndAlso vobjItem.pobjFormat.pobjDefaultValue IsNot Nothing Then
            robjControl.Attributes.Add(ADVDEFAULTVALUE, vobjItem.pobjFormat.pobjDefaultValue.pstrDefaultValue) '' デフォルト値
        End If
        ' The Boolean flag becomes the attribute text "True" or "False" through Visual Basic's
        ' implicit conversion.
        Call robjControl.Attributes.Add(ADVISREADONLY, vobjItem.pblnIsReadOnly)    '' IsReadOnly

        ' Because matching is by exact type name, only the format classes listed here get limits;
        ' a master format, or any other format, gets only the common attributes written above.
        Select Case vobjItem.pobjFormat.GetType.Name
            Case GetType(clsAdvFormatChar).Name    '' 文字タイプ
                Dim objFormat As clsAdvFormatChar = CType(vobjItem.pobjFormat, clsAdvFormatChar)
                '' HTML側でチェックするもの
                robjControl.Attributes.Add(ADVMAXLENGTH, objFormat.pintMaxLength) '' 最大長
            Case GetType(clsAdvFormatNumeric).Name '' 数字タイプ
                Dim objFormat As clsAdvFormatNumeric = CType(vobjItem.pobjFormat, clsAdvFormatNumeric)
                ' Numeric maxlength is written only for the InputType numeric kind, while the
                ' minimum and maximum are written whenever they are set.
                If objFormat.penumNumericType = clsDefinition.enumNumericType.InputType Then
                    robjControl.Attributes.Add(ADVMAXLENGTH, objFormat.pintMaxLength) '' 最大長
                End If

                If objFormat.pintMaxValue IsNot Nothing Then
                    robjControl.Attributes.Add(ADVMAXVALUE, objFormat.pintMaxValue) '' 最大値
                End If
                If objFormat.pintMinValue IsNot Nothing Then
                    robjControl.Attributes.Add(ADVMINVALUE, objFormat.pintMinValue) '' 最小値
                End If
            Case GetType(clsAdvFormatTransfer).Name    '' TransferDate
                Dim objFormat As clsAdvFormatTransfer = CType(vobjItem.pobjFormat, clsAdvFormatTransfer)
                '' HTML側でチェックするもの
                robjControl.Attributes.Add(ADVMAXLENGTH, objFormat.pintMaxLength) '' 最大長
            Case GetType(clsAdvFormatDate).Name    '' 年月日タイプ
                Dim objFormat As clsAdvFormatDate = CType(vobjItem.pobjFormat, clsAdvFormatDate)
                robjControl.Attributes.Add(ADVMAXLENGTH, objFormat.pintMaxLength) '' 最大長
                ' Date bounds are written with ToString, so their text follows that type's default
                ' formatting.
                If objFormat.pdateFrom IsNot Nothing Then
                    robjControl.Attributes.Add(ADVFROMVALUE, objFormat.pdateFrom.ToString) '' 開始値
                End If
                If objFormat.pdateTo IsNot Nothing Then
                    robjControl.Attributes.Add(ADVTOVALUE, objFormat.pdateTo.ToString) '' 終了値
                End If
            Case GetType(clsAdvFormatMaster).Name    '' マスタタイプ
        End Select
    End Sub

    ''' <summary>
    ''' 読み取り専用項目を取得する
    ''' </summary>
    ''' <param name="vblnIsReadOnly"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function mGetIsReadOnly(ByVal vblnIsReadOnly As Boolean) As clsAdvCtrlColumn()
        ' Returns the items whose pblnIsReadOnly equals the argument, in paobjItem order: Nothing
        ' when paobjItem is Nothing, and an empty array when none match.
        Dim aobjControl() As clsAdvCtrlColumn = Nothing
        '' nullの場合Nothingを返す
        If Me.paobjItem Is Nothing Then Return aobjControl

        '' Readonly判定
        Dim linqItems As IEnumerable(Of clsAdvCtrlColumn) = From item As clsAdvCtrlColumn In Me.paobjItem
                                                            Where item.pblnIsReadOnly = vblnIsReadOnly
                                                            Select item


        '' 検索した結果拾っていく
        aobjControl = linqItems.ToArray
        Return aobjControl
    End Function

    ''' <summary>適用データ取得</summary>
    ''' <returns>適用XMLデータ</returns>
    ''' <remarks></remarks>
    Public Function mGetApplyData(ByVal vobjPage As Page) As String
        ' Dispatches on table type; any other type yields the empty string.
        Dim strXMLData As String = String.Empty

        Select Case Me.penumDBTableType
            Case clsDefinition.enumDBTableType.Main
                Return mGetMainData(vobjPage)
            Case clsDefinition.enumDBTableType.Detail
                Return mGetDetailData(vobjPage)
        End Select

        Return strXMLData
    End Function

    ''' <summary>適用データ取得</summary>
    ''' <returns>適用XMLデータ</returns>
    ''' <remarks></remarks>
    Private Function mGetMainData(ByVal vobjPage As Page) As String
        Dim objHTMLForm As HtmlForm = vobjPage.Form
        Dim objCtrl As Control

        '' XMLの作成
        Dim objXMLMain As New System.Text.StringBuilder
        Try
            Dim aobjCtrl() As clsAdvCtrlColumn
            Dim objCtrlColumn As clsAdvCtrlColumn
            Dim strCtrlName As String
            Dim strData As String

            '' フロートランザクションにない値
            aobjCtrl = mGetIsReadOnly(False)

            ' Builds one record: <DBData>, a <Common Table="name" AFJobNum="1" AFJobStat="0" />
            ' line, the ADV_FLOW_STAT Data line with Value 1, one Data line per writable item,
            ' then </DBData>.
            objXMLMain.AppendLine("<DBData>")
            '' 共通部作成
            objXMLMain.AppendLine(String.Format("<Common Table=""{0}"" AFJobNum=""1"" AFJobStat=""0"" />", Me.pstrTableName.Replace("'", "''")))
            '' Statフラグを制御
            objXMLMain.AppendLine(String.Format("<Data Col=""{0}"" Value=""{1}"" />", ADV_FLOW_STAT, "1"))

            '' 存在する場合はのみ作成
            If aobjCtrl IsNot Nothing AndAlso aobjCtrl.Length <> 0 Then
                ' Only writable items are written; read-only columns do not appear in the XML.
                For Each objCtrlColumn In aobjCtrl
                    strData = String.Empty
                    strCtrlName = String.Empty
                    ' An item with no control names stops the whole build with an exception.
                    If objCtrlColumn.pastrCtrlName.Length = 0 Then Throw New Exception("コントロール名が設定されていない項目があります")
                    strCtrlName = objCtrlColumn.pastrCtrlName(0)

                    '' 日付の場合
                    If objCtrlColumn.pobjFormat.GetType.Name = GetType(clsAdvFormatDate).Name Then
                        ' Date columns are read from a companion control: the value for "txtDate"
                        ' comes from "txtDate_result".
                        strCtrlName &= "_result"
                    End If
                    ' The control must exist on the form, since the GetType call below needs a
                    ' non-Nothing result.
                    objCtrl = objHTMLForm.FindControl(strCtrlName)

                    '' コントロールの種類から値を取得
                    Select Case objCtrl.GetType.Name
                        ' Selection is by exact control type name; a control type not listed
                        ' leaves strData empty, so its column is written with an empty Value.
                        Case "HtmlInputText"
                            '' データ取得
                            Dim objHtmlInput As HtmlInputText = CType(objCtrl, HtmlInputText)
                            If objCtrlColumn.pobjFormat.GetType.Name = GetType(clsAdvFormatNumeric).Name Then
                                ' Numeric text goes through clsMethod.mGetDoubleParse and CStr
                                ' before encoding, so the stored text is the converted number
                                ' rather than what was typed.
                                strData = clsMethod.mGetXmlEncodeString(CStr(clsMethod.mGetDoubleParse(objHtmlInput.Value))) '' 値を取得しつつXML encode
                            Else
                                strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value)
                            End If

                        '' HtmlGenericControl
                        Case "HtmlGenericControl"
                            Dim objHtmlInput As HtmlGenericControl = CType(objCtrl, HtmlGenericControl)
                            strData = clsMethod.mGetXmlEncodeString(objHtmlInput.InnerText)

                        '' HtmlInputHidden
                        Case "HtmlInputHidden"
                            Dim objHtmlInput As HtmlInputHidden = CType(objCtrl, HtmlInputHidden)
                            strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value)

                        Case "HtmlTextArea"
                            Dim objHtmlInput As HtmlTextArea = CType(objCtrl, HtmlTextArea)
                            strData = clsMethod.mGetXmlEncodeString(objHtmlInput.InnerText.ToString)

                        Case "HtmlInputCheckBox"
                            Dim objHtmlInput As HtmlInputCheckBox = CType(objCtrl, HtmlInputCheckBox)
                            '' ※チェックをしない場合空で登録
                            If objHtmlInput.Checked Then
                                ' A checked box is written with its Value attribute; an unchecked
                                ' box is written as an empty value.
                                strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value.ToString)
                            Else
                                strData = clsMethod.mGetXmlEncodeString("")
                            End If

                        Case "HtmlSelect"
                            Dim objHtmlInput As HtmlSelect = CType(objCtrl, HtmlSelect)
                            strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value.ToString)

                        Case "HtmlInputRadioButton"            '' ラジオボタン
                            '' 選択されたオプションの値を登録値とする
                            Dim blnFind As Boolean = False
                            Dim objHtmlInput As HtmlInputRadioButton
                            ' pastrCtrlName holds one name per radio option. The first checked
                            ' option's value is written, and no checked option gives an empty
                            ' value; every option name must resolve to a control.
                            For Each ctrlName As String In objCtrlColumn.pastrCtrlName
                                objHtmlInput = CType(objHTMLForm.FindControl(ctrlName), HtmlInputRadioButton)
                                '' ラジオボタンから値を取得する
                                If objHtmlInput.Checked Then
                                    blnFind = True
                                    strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value.ToString)
                                    Exit For
                                End If
                            Next
                            If Not blnFind Then
                                strData = clsMethod.mGetXmlEncodeString("")
                            End If

                    End Select

                    ' Column names go in as pstrColumnNameEscape without further encoding; only
                    ' the values pass through mGetXmlEncodeString.
                    objXMLMain.AppendLine(String.Format("<Data Col=""{0}"" Value=""{1}"" />", objCtrlColumn.pstrColumnNameEscape, strData))
                Next

            End If
            objXMLMain.AppendLine("</DBData>")

            Return objXMLMain.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>適用データ取得</summary>
    ''' <returns>適用XMLデータ</returns>
    ''' <remarks></remarks>
    Private Function mGetDetailData(ByVal vobjPage As Page) As String
        Dim objHTMLForm As HtmlForm = vobjPage.Form
        Dim objCtrl As Control
        '' XMLの作成
        Dim objXMLDetail As New System.Text.StringBuilder
        ' Collects, in order, the screen row numbers that hold input; it stays Nothing when no row
        ' qualifies.
        Dim aintOutPutCount() As Integer = Nothing

        Dim aobjCtrl() As clsAdvCtrlColumn
        Dim objCtrlColumn As clsAdvCtrlColumn
        Dim strCtrlName As String
        Dim strData As String

        Dim blnInsertRow As Boolean
        Dim blnExitLoop As Boolean
        Dim aobjCtrlDetail() As clsAdvCtrlColumn

        Try
            '' フロートランザクションにない値
            aobjCtrl = mGetIsReadOnly(False)

            If aobjCtrl IsNot Nothing AndAlso aobjCtrl.Length <> 0 Then
                ' First pass: finds which rows have input by looking only at writable Must or
                ' Optional items. If there are none of those, no row qualifies and the default
                ' record at the end is produced.
                blnExitLoop = False
                ''非読み取り専用の属性から抽出
                aobjCtrlDetail = (From ctrl In aobjCtrl Where ctrl.penumInputType = clsDefinition.enumInputType.MustType Or ctrl.penumInputType = clsDefinition.enumInputType.OptionalType).ToArray

                '' 明細数分行う
                For i As Integer = 1 To Me.intDetailLoopCnt
                    '' 行を登録するかの判定用変数
                    blnInsertRow = False

                    '' 必須、任意項目に対してループ
                    For j As Integer = 0 To aobjCtrlDetail.Length - 1
                        ' A row counts as filled as soon as one checked item has input; Exit For
                        ' then leaves the item loop for that row.
                        objCtrlColumn = aobjCtrlDetail(j)

                        strCtrlName = String.Empty
                        If objCtrlColumn.pastrCtrlName.Length = 0 Then Throw New Exception("コントロール名が設定されていない項目があります")

                        '' ※コントロール名にindex置換用文字列{0}が存在する場合
                        If objCtrlColumn.pastrCtrlName(0).IndexOf("{0}") > 0 Then
                            ' Uses the same slot rule as SetHTMLAttributeDetail, with
                            ' pstrDetailCountFormat applied to the row number; the "_result"
                            ' suffix for dates is added only when there is no {0} slot.
                            objCtrl = objHTMLForm.FindControl(String.Format(objCtrlColumn.pastrCtrlName(0), "_" & String.Format(Me.pstrDetailCountFormat, i)))
                        Else
                            '' ※コントロール名にindex置換用文字列{0}が存在しない場合
                            strCtrlName = String.Format("{0}_{1}", objCtrlColumn.pastrCtrlName(0), String.Format(pstrDetailCountFormat, i))

                            '' 日付の場合
                            If objCtrlColumn.pobjFormat.GetType.Name = GetType(clsAdvFormatDate).Name Then
                                strCtrlName &= "_result"
                            End If
                            objCtrl = objHTMLForm.FindControl(strCtrlName)
                        End If

                        ' A missing control for any checked item marks the end of the rows: the
                        ' item loop ends here and the row loop ends just after it, so rows past
                        ' the first gap are never saved.
                        If objCtrl Is Nothing Then
                            blnExitLoop = True
                            Exit For
                        End If

                        '' コントロールの種類から入力を判定
                        Select Case objCtrl.GetType.Name
                            Case "HtmlInputText"
                                '' データ取得
                                Dim objHtmlInput As HtmlInputText = CType(objCtrl, HtmlInputText)

                                '' number
                                If objCtrlColumn.pobjFormat.GetType.Name = GetType(clsAdvFormatNumeric).Name Then
                                    If Not String.IsNullOrEmpty(objHtmlInput.Value) Then
                                        Dim dbleCheckNum As Double
                                        If Not Double.TryParse(objHtmlInput.Value, dbleCheckNum) Then
                                            ' Assigning Nothing to a Double gives 0, so unparsable
                                            ' text counts the same as zero.
                                            dbleCheckNum = Nothing
                                        End If

                                        '' 0以外の数値を入力していた場合のみ
                                        If Not dbleCheckNum = Nothing Then
                                            blnInsertRow = True
                                            Exit For
                                        End If
                                    End If
                                    '' それ以外
                                Else
                                    '' 入力があれば1行更新、触っていなければ明細行数のカウントは行わない
                                    If Not String.IsNullOrEmpty(objHtmlInput.Value) Then
                                        blnInsertRow = True
                                        Exit For
                                    End If
                                End If

                            '' HtmlInputHidden
                            Case "HtmlInputHidden"
                                Dim objHtmlInput As HtmlInputHidden = CType(objCtrl, HtmlInputHidden)
                                '' 入力があれば1行更新、触っていなければ明細行数のカウントは行わない
                                If String.IsNullOrEmpty(objHtmlInput.Value) = False Then
                                    blnInsertRow = True
                                    Exit For
                                End If

                            Case "HtmlTextArea"
                                '' データ取得
                                Dim objHtmlInput As HtmlTextArea = CType(objCtrl, HtmlTextArea)
                                '' 入力があれば1行更新、触っていなければ明細行数のカウントは行わない
                                If String.IsNullOrEmpty(objHtmlInput.InnerText) = False Then
                                    blnInsertRow = True
                                    Exit For
                                End If

                            Case "HtmlInputCheckBox"
                                Dim objHtmlInput As HtmlInputCheckBox = CType(objCtrl, HtmlInputCheckBox)
                                '' チェックがあれば1行更新とする
                                If objHtmlInput.Checked Then
                                    blnInsertRow = True
                                    Exit For
                                End If

                            ' For a select, the posted form value under "name_row" is tested
                            ' rather than the control's Value, so the row counts only when the
                            ' browser sent a non-empty choice.
                            Case "HtmlSelect"
                                Dim objHtmlInput As HtmlSelect = CType(objCtrl, HtmlSelect)
                                '' 入力があれば1行更新、触っていなければ明細行数のカウントは行わない
                                If String.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form(String.Format("{0}_{1}", {objCtrlColumn.pastrCtrlName(0), String.Format(Me.pstrDetailCountFormat, i)}))) = False Then
                                    blnInsertRow = True
                                    Exit For
                                End If

                            Case "HtmlInputRadioButton"            '' ラジオボタン
                                Dim objHtmlInput As HtmlInputRadioButton
                                Dim blnFind As Boolean = False

                                For Each ctrl As String In objCtrlColumn.pastrCtrlName
                                    ' Option names are formatted with the row, as other slotted
                                    ' names are, and each must resolve to a control.
                                    objHtmlInput = CType(objHTMLForm.FindControl(String.Format(ctrl, "_" & String.Format(Me.pstrDetailCountFormat, i))), HtmlInputRadioButton)
                                    '' 選ばれれば処理中止
                                    If objHtmlInput.Checked Then
                                        blnInsertRow = True
                                        blnFind = True
                                        Exit For
                                    End If
                                Next

                                ' The inner Exit For only left the option loop; this one leaves
                                ' the item loop as well.
                                If blnFind Then
                                    Exit For
                                End If
                        End Select
                    Next

                    ' A missing control ends the scan of all later rows.
                    If blnExitLoop Then
                        Exit For
                    End If

                    ' E.g. with input in screen rows 2 and 5, the list becomes 2, 5.
                    If blnInsertRow Then
                        '' 今回のカウントをスタックする
                        clsMethod.mArrayAdd(aintOutPutCount, i)
                    End If
                Next

                '' 存在する場合はのみ作成(明細行が存在する評価)
                If aintOutPutCount IsNot Nothing AndAlso aintOutPutCount.Length > 0 Then
                    ' Second pass: writes one <DBData> per filled row. ADV_RECINDEX is the
                    ' position in the list plus 1, not the screen row, so rows 2 and 5 are saved
                    ' as 1 and 2, and on load those values are the row indexes handed to the
                    ' formats.
                    For intDetailCnt As Integer = 0 To aintOutPutCount.Length - 1

                        objXMLDetail.AppendLine("<DBData>")
                        '' 共通部作成
                        objXMLDetail.AppendLine(String.Format("<Common Table=""{0}"" AFJobNum=""1"" AFJobStat=""0"" />", Me.pstrTableName.Replace("'", "''")))

                        '' カウントはここで加算
                        objXMLDetail.AppendLine(String.Format("<Data Col=""{0}"" Value=""{1}"" />", ADV_RECINDEX, (intDetailCnt + 1).ToString))

                        '' 存在する場合はのみ作成
                        If aobjCtrl IsNot Nothing AndAlso aobjCtrl.Length > 0 Then

                            ' Every writable item is written here, not only Must and Optional
                            ' ones, and each reads the control of the recorded screen row.
                            For m As Integer = 0 To aobjCtrl.Length - 1
                                objCtrlColumn = aobjCtrl(m)
                                strData = String.Empty
                                strCtrlName = String.Empty
                                If objCtrlColumn.pastrCtrlName.Length = 0 Then Throw New Exception("コントロール名が設定されていない項目があります")
                                '' ※コントロール名にindex置換用文字列{0}が存在する場合
                                If objCtrlColumn.pastrCtrlName(0).IndexOf("{0}") > 0 Then
                                    objCtrl = objHTMLForm.FindControl(String.Format(objCtrlColumn.pastrCtrlName(0), "_" & String.Format(Me.pstrDetailCountFormat, aintOutPutCount(intDetailCnt))))
                                Else
                                    '' ※コントロール名にindex置換用文字列{0}が存在しない場合
                                    strCtrlName = String.Format("{0}_{1}", objCtrlColumn.pastrCtrlName(0), String.Format(Me.pstrDetailCountFormat, aintOutPutCount(intDetailCnt)))

                                    '' 日付の場合
                                    If objCtrlColumn.pobjFormat.GetType.Name = GetType(clsAdvFormatDate).Name Then
                                        strCtrlName &= "_result"
                                    End If
                                    objCtrl = objHTMLForm.FindControl(strCtrlName)
                                End If

                                ' If a control is missing, the remaining columns of this row are
                                ' left out, but the record is still closed below.
                                If objCtrl Is Nothing Then
                                    blnExitLoop = True
                                    Exit For
                                End If

                                '' コントロールの種類から値を取得
                                Select Case objCtrl.GetType.Name
                                    Case "HtmlInputText"
                                        '' データ取得
                                        Dim objHtmlInput As HtmlInputText = CType(objCtrl, HtmlInputText)
                                        If objCtrlColumn.pobjFormat.GetType.Name = GetType(clsAdvFormatNumeric).Name Then
                                            ' Numbers are converted through mGetDoubleParse and
                                            ' CStr, as in the Main record.
                                            strData = clsMethod.mGetXmlEncodeString(CStr(clsMethod.mGetDoubleParse(objHtmlInput.Value))) '' 値を取得しつつXML encode
                                        Else
                                            strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value)
                                        End If

                                    '' HtmlGenericControl
                                    Case "HtmlGenericControl"
                                        Dim objHtmlInput As HtmlGenericControl = CType(objCtrl, HtmlGenericControl)
                                        strData = clsMethod.mGetXmlEncodeString(objHtmlInput.InnerText)

                                    '' HtmlInputHidden
                                    Case "HtmlInputHidden"
                                        Dim objHtmlInput As HtmlInputHidden = CType(objCtrl, HtmlInputHidden)
                                        strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value)

                                    Case "HtmlTextArea"
                                        Dim objHtmlInput As HtmlTextArea = CType(objCtrl, HtmlTextArea)
                                        strData = clsMethod.mGetXmlEncodeString(objHtmlInput.InnerText.ToString)

                                    Case "HtmlInputCheckBox"
                                        Dim objHtmlInput As HtmlInputCheckBox = CType(objCtrl, HtmlInputCheckBox)
                                        '' チェックをしない場合空で登録
                                        If objHtmlInput.Checked Then
                                            strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value.ToString)
                                        Else
                                            strData = clsMethod.mGetXmlEncodeString("")
                                        End If

                                    Case "HtmlSelect"
                                        Dim objHtmlInput As HtmlSelect = CType(objCtrl, HtmlSelect)
                                        strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value.ToString)

                                    Case "HtmlInputRadioButton"            '' ラジオボタン
                                        Dim objHtmlInput As HtmlInputRadioButton
                                        Dim blnFind As Boolean = False

                                        For Each ctrl As String In objCtrlColumn.pastrCtrlName
                                            objHtmlInput = objHTMLForm.FindControl(String.Format(ctrl, "_" & String.Format(Me.pstrDetailCountFormat, aintOutPutCount(intDetailCnt))))

                                            '' 選択されている値を登録する
                                            If objHtmlInput.Checked Then
                                                blnFind = True
                                                strData = clsMethod.mGetXmlEncodeString(objHtmlInput.Value.ToString)
                                                Exit For
                                            End If
                                        Next
                                        If blnFind = False Then
                                            '' 値を初期化
                                            strData = clsMethod.mGetXmlEncodeString("")
                                        End If

                                End Select

                                ' Each Data line is prefixed with a tab; this only affects layout
                                ' within the XML text.
                                objXMLDetail.AppendLine("	" & String.Format("<Data Col=""{0}"" Value=""{1}"" />", objCtrlColumn.pstrColumnNameEscape, strData))
                            Next

                            objXMLDetail.AppendLine("</DBData>")
                        End If
                    Next
                End If
            End If

            ''明細がない場合もInsertできるように1行はデフォルトで作成
            If objXMLDetail.Length = 0 Then
                ' When no row qualified, one record with ADV_RECINDEX 1 and no data columns is
                ' produced, so the detail table still receives a row.
                objXMLDetail.AppendLine("<DBData>")
                '' 共通部作成
                objXMLDetail.AppendLine(String.Format("<Common Table=""{0}"" AFJobNum=""1"" AFJobStat=""0"" />", Me.pstrTableName.Replace("'", "''")))

                objXMLDetail.AppendLine(String.Format("<Data Col=""{0}"" Value=""{1}"" />", ADV_RECINDEX, "1"))
                objXMLDetail.AppendLine("</DBData>")
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return objXMLDetail.ToString
    End Function

    ''' <summary>項目初期値セット</summary>
    ''' <remarks></remarks>
    Public Sub mLoadDataTable(ByVal vdtData As DataTable, ByRef robjPage As Page)
        ' Nothing, or a table with no rows, leaves the page unchanged.
        If vdtData Is Nothing Then
            Return
        End If
        If vdtData.Rows.Count = 0 Then
            Return
        End If

        '' テーブル種別で呼び出し先を判定
        Select Case Me.penumDBTableType
            Case clsDefinition.enumDBTableType.Main
                Call mLoadMainTable(vdtData, robjPage)

            Case clsDefinition.enumDBTableType.Detail
                Call mLoadDetailTable(vdtData, robjPage)
        End Select
    End Sub
#End Region

#Region "'' Privateメソッド定義"
    ''' <summary>項目初期値セット</summary>
    ''' <remarks></remarks>
    Private Sub mLoadMainTable(ByVal vdtData As DataTable, ByRef robjPage As Page)
        Dim objHTMLForm As HtmlForm = robjPage.Form

        Try
            ' paobjItem must not be Nothing here, since both GetDBColumnName and the loop iterate
            ' it.
            Dim aobjItems() As clsAdvCtrlColumn = Me.paobjItem
            Dim aobjColumnsName() As String = GetDBColumnName(aobjItems)
            Dim objFormat As clsAdvFormatBase
            ' Each item's value is read from the first row by pstrColumnName (not the escaped
            ' name) and handed, as text, to the format's mFormatChangeSet, which puts it into the
            ' item's controls.
            For Each objItem As clsAdvCtrlColumn In aobjItems
                If objItem.pastrCtrlName.Length = 0 Then Throw New Exception("コントロール名が設定されていない項目があります")
                ' Only the first row is used. A null leaves the control unchanged, as does a
                ' column the table lacks: DataSet XML leaves out null values, so a column null
                ' in every row (e.g. read-only at the stage it was saved in) is not read back.
                If vdtData.Columns.Contains(objItem.pstrColumnName) AndAlso Not IsDBNull(vdtData.Rows(0)(objItem.pstrColumnName)) Then
                    '' インスタンス
                    objFormat = objItem.pobjFormat
                    '' フォーマットに沿って設定
                    objFormat.mFormatChangeSet(objHTMLForm, objItem.pastrCtrlName, vdtData.Rows(0)(objItem.pstrColumnName).ToString)
                Else
                    '' nullの場合処理を行わない
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>項目初期値セット</summary>
    ''' <remarks></remarks>
    Private Sub mLoadDetailTable(ByVal vdtData As DataTable, ByRef robjPage As Page)
        Dim blnInsertAnyValue As Boolean
        Dim objHTMLForm As HtmlForm = robjPage.Form

        Try
            Dim aobjItems() As clsAdvCtrlColumn = Me.paobjItem
            Dim aobjColumnsName() As String = GetDBColumnName(aobjItems)
            Dim objFormat As clsAdvFormatBase
            For Each odrData As DataRow In vdtData.Rows
                ' Rows without an ADV_RECINDEX value are skipped, and the table must have that
                ' column, because each row is indexed by its name.
                If Not IsDBNull(odrData(ADV_RECINDEX)) Then
                    '' 1行に一つでも値があることを判定するフラグ
                    blnInsertAnyValue = False
                    '' 行はRECINDEXでセットする
                    Dim intIndex As Integer = Integer.Parse(CStr(odrData(ADV_RECINDEX)))

                    For Each objItem As clsAdvCtrlColumn In aobjItems
                        If objItem.pastrCtrlName.Length = 0 Then Throw New Exception("コントロール名が設定されていない項目があります")

                        ' A missing column or a null value leaves that control as it is, as in
                        ' mLoadMainTable.
                        If vdtData.Columns.Contains(objItem.pstrColumnName) AndAlso Not IsDBNull(odrData.Item(objItem.pstrColumnName)) Then
                            objFormat = objItem.pobjFormat

                            ' Whitespace-only values are still loaded, but they do not count as
                            ' content for showing the row.
                            If blnInsertAnyValue = False Then
                                '' 値が在る場合実行
                                If String.IsNullOrEmpty(odrData.Item(objItem.pstrColumnName).ToString.Trim) = False Then blnInsertAnyValue = True
                            End If
                            ' The count format and the ADV_RECINDEX number travel with the value,
                            ' so the format is told which row the value belongs to.
                            objFormat.mFormatChangeSet(objHTMLForm, _
                                                       objItem.pastrCtrlName, _
                                                       odrData.Item(objItem.pstrColumnName).ToString, _
                                                       pstrDetailCountFormat, _
                                                       intIndex)

                        End If
                    Next

                    '' 何らかの値が入っている場合のみ行表示
                    Dim objHiddenCtrl As HtmlInputHidden = CType(objHTMLForm.FindControl(String.Format("hdnDispDetail{0}_{1}", pintBlockIndex.ToString, intIndex.ToString)), HtmlInputHidden)
                    ' The row's hidden flag is set to "1" only when some non-blank value was
                    ' loaded. Otherwise it keeps its value, so the check script may skip the row
                    ' and mSetReadOnlyState may hide it.
                    If blnInsertAnyValue = True AndAlso objHiddenCtrl IsNot Nothing Then
                        objHiddenCtrl.Value = "1"
                    End If

                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>読み取り専用かの判定</summary>
    ''' <remarks></remarks>
    Public Sub mSetReadWriteState(ByRef robjPage As Page)
        ' The language code is always empty here and is only forwarded to the custom attribute
        ' objects.
        Dim strLanguageCode As String = ""
        Dim objHtmlCustom As clsAdvHTMLCustomBase

        If Me.paobjItem Is Nothing = False Then
            Select Case Me.penumDBTableType
                Case clsDefinition.enumDBTableType.Main
                    ' Unlike the attribute and script steps, every control name of an item is
                    ' passed to its format, not just the first.
                    For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                        '' 引数の最後の引数に”指定文字列”を設定し、コントロールの配列を渡すだけ・・・
                        '' 置換対象文字列があればMulitであるし、なくてもMulit扱い・・・
                        For Each strCtrlName As String In objCtrlColumn.pastrCtrlName
                            ' The format receives the item's read-only flag and input type along
                            ' with one control name.
                            objCtrlColumn.pobjFormat.mSetReadWriteState(robjPage, _
                                                                          objCtrlColumn.pblnIsReadOnly, _
                                                                          objCtrlColumn.penumInputType, _
                                                                          strCtrlName)
                            '' サーバーコントロール属性設定
                            If objCtrlColumn.paobjHTMLCustom IsNot Nothing Then
                                '' 読み取り専用かを判定
                                For Each objHtmlCustom In clsAdvHTMLCustomBase.mGetHTMLCustom(IIf(objCtrlColumn.pblnIsReadOnly, clsDefinition.enumHTMLAttributeAddType.ReadOnlyState, clsDefinition.enumHTMLAttributeAddType.ReadWriteState), objCtrlColumn.paobjHTMLCustom)
                                    ' Custom attributes are selected and added for ReadOnlyState
                                    ' when the item is read-only, and for ReadWriteState
                                    ' otherwise; IIf returns Object, which is converted to the
                                    ' enum at each call.
                                    objHtmlCustom.mHTMLCustomAdd(robjPage.Form, IIf(objCtrlColumn.pblnIsReadOnly, clsDefinition.enumHTMLAttributeAddType.ReadOnlyState, clsDefinition.enumHTMLAttributeAddType.ReadWriteState), _
                                         strCtrlName, strLanguageCode)
                                Next
                            End If
                        Next
                    Next
                Case clsDefinition.enumDBTableType.Detail
                    For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                        '' 引数の最後の引数に”指定文字列”を設定し、コントロールの配列を渡すだけ・・・
                        '' 置換対象文字列があればMulitであるし、なくてもMulit扱い・・・
                        For Each strCtrlName As String In objCtrlColumn.pastrCtrlName
                            ' Detail items also pass the count format and intDetailLoopCnt, so the
                            ' format is given the row naming and the row range along with the
                            ' name.
                            objCtrlColumn.pobjFormat.mSetReadWriteState(robjPage, _
                                                                           objCtrlColumn.pblnIsReadOnly, _
                                                                           objCtrlColumn.penumInputType, _
                                                                           strCtrlName, _
                                                                           Me.pstrDetailCountFormat, _
                                                                           Me.intDetailLoopCnt)
                            '' サーバーコントロール属性設定
                            If objCtrlColumn.paobjHTMLCustom IsNot Nothing Then
                                For Each objHtmlCustom In clsAdvHTMLCustomBase.mGetHTMLCustom(IIf(objCtrlColumn.pblnIsReadOnly, clsDefinition.enumHTMLAttributeAddType.ReadOnlyState, clsDefinition.enumHTMLAttributeAddType.ReadWriteState), _
                                                                                              objCtrlColumn.paobjHTMLCustom)
                                    '' 読み取り専用かを判定
                                    objHtmlCustom.mHTMLCustomAdd(robjPage.Form, IIf(objCtrlColumn.pblnIsReadOnly, clsDefinition.enumHTMLAttributeAddType.ReadOnlyState, clsDefinition.enumHTMLAttributeAddType.ReadWriteState), _
                                                                 strCtrlName, strLanguageCode, Me.pstrDetailCountFormat, Me.intDetailLoopCnt)
                                Next
                            End If
                        Next
                    Next
            End Select
        End If
    End Sub

    ''' <summary>読み取り専用にする</summary>
    ''' <param name="robjPage">処理対象のページ</param>
    ''' <param name="vblnIsApply">適用後かを判断するフラグ</param>
    ''' <remarks></remarks>
    Public Sub mSetReadOnlyState(ByRef robjPage As Page, ByVal vblnIsApply As Boolean)
        Dim strLanguageCode As String = ""
        Dim enumAttributeAddType As clsDefinition.enumHTMLAttributeAddType = clsDefinition.enumHTMLAttributeAddType.ReadOnlyState
        Dim frm As HtmlForm = robjPage.Form
        Dim objHiddenCtrl As HtmlInputHidden
        Dim objRowCtrl As HtmlGenericControl

        If Me.paobjItem Is Nothing = False Then
            Select Case Me.penumDBTableType
                Case clsDefinition.enumDBTableType.Main
                    For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                        '' 引数の最後の引数に”指定文字列”を設定し、コントロールの配列を渡すだけ・・・
                        '' 置換対象文字列があればMulitであるし、なくてもMulit扱い・・・
                        For Each strCtrlName As String In objCtrlColumn.pastrCtrlName
                            ' Each format receives the item's current read-only flag and input
                            ' type for every control name of the item.
                            objCtrlColumn.pobjFormat.mSetReadOnlyState(robjPage, _
                                                                          objCtrlColumn.pblnIsReadOnly, _
                                                                          objCtrlColumn.penumInputType, _
                                                                          strCtrlName)
                        Next
                    Next
                Case clsDefinition.enumDBTableType.Detail
                    For Each objCtrlColumn As clsAdvCtrlColumn In Me.paobjItem
                        '' 引数の最後の引数に”指定文字列”を設定し、コントロールの配列を渡すだけ・・・
                        '' 置換対象文字列があればMulitであるし、なくてもMulit扱い・・・
                        For Each strCtrlName As String In objCtrlColumn.pastrCtrlName
                            objCtrlColumn.pobjFormat.mSetReadOnlyState(robjPage, _
                                                                           objCtrlColumn.pblnIsReadOnly, _
                                                                           objCtrlColumn.penumInputType, _
                                                                           strCtrlName, _
                                                                           Me.pstrDetailCountFormat, _
                                                                           Me.intDetailLoopCnt)
                        Next
                    Next

                    '' 明細行制御
                    For intRow As Integer = 1 To Me.intDetailLoopCnt
                        ' Row visibility is driven by hdnDispDetail{block}_{row}; the first
                        ' missing hidden field ends the row scan.
                        objHiddenCtrl = CType(frm.FindControl(String.Format("hdnDispDetail{0}_{1}", pintBlockIndex.ToString, intRow.ToString)), HtmlInputHidden)
                        If objHiddenCtrl Is Nothing Then Exit For

                        '' 適用後の場合表示状態にする
                        If vblnIsApply = True Then
                            ' After apply, every existing row is marked shown, so none is hidden
                            ' below.
                            objHiddenCtrl.Value = "1"
                        End If

                        ' Rows not marked "1" have their divRowBox{block}_{row} container set to
                        ' Visible = False, so ASP.NET does not render it; e.g. block 1, row 4
                        ' hides divRowBox1_4.
                        If objHiddenCtrl.Value <> "1" Then
                            '' 表示をFALSEにする
                            objRowCtrl = CType(frm.FindControl(String.Format("divRowBox{0}_{1}", pintBlockIndex.ToString, intRow.ToString)), HtmlGenericControl)
                            If objRowCtrl IsNot Nothing Then objRowCtrl.Visible = False
                        End If
                    Next
            End Select
        End If
    End Sub

#End Region

End Class
