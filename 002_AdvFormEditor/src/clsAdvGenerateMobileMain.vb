Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports Mobile = FENDADEX.EV.AF.Mobile.Form.Function

Partial Public Class clsAdvGenerateMobileMain

    ''' =========================================================================
    ''' <summary>
    '''     HTMLパーツを出力する関数
    ''' </summary>
    ''' <returns>HTMLパーツ</returns>
    ''' =========================================================================
    Private Function mOutputMobileHtmlParts() As String
        Dim strflowHTML As New StringBuilder()
        ' Only detail blocks are renumbered, starting at 2 and following the form's block order.
        ' Other block types keep whatever index they already have.
        Dim intBlockIndex As Integer = 2

        ' Detail blocks are numbered here, so mCreateConfig must run after this function;
        ' otherwise each detail table copies whatever pintBlockIndex the block had before. The
        ' loop goes in the form's block order. For example, blocks [header, detail, multi-line,
        ' detail] give the two detail blocks 2 and 3.
        For Each udtBlock As Entity.Block.clsBlockCtrl In mobjForm.pobjBlock
            If udtBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                udtBlock.pobjBlock.pintBlockIndex = intBlockIndex
                intBlockIndex = intBlockIndex + 1
                ' The name is set before GetHTMLLayoutBlock is called, so the generated markup for
                ' the detail block already carries DetailBlockHeadID.
                udtBlock.pobjBlock.pstrBlockName = udtBlock.DetailBlockHeadID
            End If
            ' All tabs are removed from the block markup, including any tab inside the generated
            ' text, not only the indentation.
            strflowHTML.Append(udtBlock.pobjBlock.GetHTMLLayoutBlock(vbTab, True).Replace(vbTab, String.Empty))
        Next udtBlock

        ' An empty string is returned when the form has no blocks.
        Return strflowHTML.ToString()
    End Function

    ''' =========================================================================
    ''' <summary>
    '''     携帯画面の設定ファイル（ASPXファイルのパス & ".Form.config"）を出力する関数。
    '''     clsAdvFormDBAccess.mGetDeSerializeData がこのファイルを読み込む。
    '''     メインテーブル（複数行ブロックの項目と明細合計）と明細ブロックごとのテーブルに
    '''     入力コントロールの項目設定を、計算・小計・合計には計算設定を出力する。
    ''' </summary>
    ''' <param name="vstrOutputPath">出力したASPXファイルパス</param>
    ''' =========================================================================
    Private Sub mCreateConfig(ByVal vstrOutputPath As String)
        ' This object is filled with the table list and the calculation list and is serialized
        ' only once, at the end, after every block has been processed.
        Dim objAdvFormDB As New Mobile.clsAdvFormDBAccess
        ' The main table uses the form's own table name. It is shared by all multi-line blocks and
        ' by every detail tally column, so its item list collects entries from several blocks.
        Dim objMainDB As New Mobile.clsAdvDBAssociation With {.pstrTableName = mobjForm.pstrTableName, .penumDBTableType = Mobile.clsDefinition.enumDBTableType.Main}
        ' The main table always comes first in the serialized table list, and detail tables follow
        ' in block order.
        Dim lstDB As New List(Of Mobile.clsAdvDBAssociation) From {objMainDB}
        ' Each block that has a table maps to that table. Blocks of other types get no entry, and
        ' the second loop uses this to skip them. If the same block object appeared twice,
        ' Dictionary.Add would throw ArgumentException.
        Dim objBlockDB As New Dictionary(Of Entity.Block.clsBlockCtrl, Mobile.clsAdvDBAssociation)
        Dim lstCalc As New List(Of Mobile.clsAdvCalculateBase)

        'ブロックごとのテーブル（明細ブロックの番号はHTML出力時に振ったもの）
        For Each udtBlock As Entity.Block.clsBlockCtrl In mobjForm.pobjBlock
            If udtBlock.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
                objBlockDB.Add(udtBlock, objMainDB)
            ElseIf udtBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                ' The DirectCast expects every detail block's pobjBlock to be a clsBlockDetail;
                ' any other type raises InvalidCastException. The block index copied here is the
                ' one assigned during HTML output.
                lstDB.Add(New Mobile.clsAdvDBAssociation With {.pstrTableName = udtBlock.pobjBlock.pstrTableName(), _
                                                               .penumDBTableType = Mobile.clsDefinition.enumDBTableType.Detail, _
                                                               .pintBlockIndex = udtBlock.pobjBlock.pintBlockIndex, _
                                                               .pintDetailMustCheck = DirectCast(udtBlock.pobjBlock, Entity.Block.clsBlockDetail).pintCheckLineCount})
                ' The table just appended is the last element, so the block is mapped to its own
                ' detail table.
                objBlockDB.Add(udtBlock, lstDB(lstDB.Count - 1))
            End If
        Next

        '項目の入力コントロール（0:ダミー、1:タイトルのラベルの後ろ）
        For Each udtBlock As Entity.Block.clsBlockCtrl In mobjForm.pobjBlock
            If Not objBlockDB.ContainsKey(udtBlock) Then Continue For
            For Each udtItem As Entity.Item.clsItemBase In udtBlock.GetItems()
                ' Indexes 0 and 1 are skipped, so only controls from index 2 onward produce
                ' columns. An item whose control array has an upper bound below 2 adds nothing.
                For intCtrl As Integer = 2 To UBound(udtItem.pobjControl)
                    mAddCtrlColumn(objBlockDB(udtBlock), udtBlock, udtItem.pobjControl(intCtrl), udtItem, objBlockDB, lstCalc)
                Next
            Next
            '明細合計はメインテーブルの項目（入力ステージは集計列のもの）
            If udtBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock AndAlso DirectCast(udtBlock.pobjBlock, Entity.Block.clsBlockDetail).pobjDetailTally IsNot Nothing Then
                ' The tally passes Nothing as the item, so its column gets no title control and is
                ' always optional. It goes into the main table, but it is still looked up against
                ' this detail block for the blank-check function.
                mAddCtrlColumn(objMainDB, udtBlock, DirectCast(udtBlock.pobjBlock, Entity.Block.clsBlockDetail).pobjDetailTally, Nothing, objBlockDB, lstCalc)
                ' This relies on the tally call above having appended the last column of the main
                ' table, and it replaces the input stage set in mCreateCtrlColumn.
                ' mGetControlByKey throws if no control has the sum column key.
                objMainDB.paobjItem.Last.pstrInputStage = If(mGetControlByKey(DirectCast(udtBlock.pobjBlock, Entity.Block.clsBlockDetail).pstrSumColumn).pobjCtrl.pstrRW, "")
            End If
        Next

        objAdvFormDB.paobjDBAssociation = lstDB.ToArray
        objAdvFormDB.paobjCalculateSetting = lstCalc.ToArray
        ' The config path is the ASPX path with ".Form.config" appended. StreamWriter replaces an
        ' existing file, and Using closes the file even when serialization throws.
        Using objWriter As New IO.StreamWriter(vstrOutputPath & ".Form.config")
            Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(Mobile.clsAdvFormDBAccess))
            objSerializer.Serialize(objWriter, objAdvFormDB)
        End Using
    End Sub

    ''' =========================================================================
    ''' <summary>
    '''     入力コントロール1つの項目設定（コントロール名、カラム、タイトル、入力ステージ、入力タイプ、
    '''     フォーマットと初期値、HTMLカスタマイズ）と、計算コントロールの計算設定を追加する関数
    ''' </summary>
    ''' <param name="vobjDB">項目を追加するテーブル</param>
    ''' <param name="vobjBlock">コントロールのあるブロック</param>
    ''' <param name="vobjControl">コントロール</param>
    ''' <param name="vobjItem">コントロールのある項目（明細合計はNothing）</param>
    ''' <param name="vobjBlockDB">ブロックごとのテーブル</param>
    ''' <param name="vlstCalc">計算設定</param>
    ''' =========================================================================
    Private Sub mAddCtrlColumn(ByVal vobjDB As Mobile.clsAdvDBAssociation, _
                               ByVal vobjBlock As Entity.Block.clsBlockCtrl, _
                               ByVal vobjControl As Entity.Control.clsControl, _
                               ByVal vobjItem As Entity.Item.clsItemBase, _
                               ByVal vobjBlockDB As Dictionary(Of Entity.Block.clsBlockCtrl, Mobile.clsAdvDBAssociation), _
                               ByVal vlstCalc As List(Of Mobile.clsAdvCalculateBase))
        ' By default the column has a single control name, the control's ID. Only the radio button
        ' case replaces this list.
        Dim strID As String = vobjControl.pobjCtrl.pstrID
        Dim astrCtrlName As String() = {strID}
        Dim objFormat As Mobile.clsAdvFormatBase
        Dim objNumeric As Mobile.clsAdvFormatNumeric
        ' Only text boxes and text areas set an HTML customization; for every other type the
        ' column keeps Nothing.
        Dim aobjHTMLCustom As Mobile.clsAdvHTMLCustomBase() = Nothing
        Dim objColumn As Mobile.clsAdvCtrlColumn

        ' Each handled case sets objFormat and, for calculated controls, also adds a calculation
        ' setting. Except for Case Else, every case falls through to the shared column creation at
        ' the end.
        Select Case vobjControl.pshtType
            Case enumControlType.TextBoxControl
                Dim objText As Entity.Control.clsCtrlTextBox = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlTextBox)
                Dim objDefault As Mobile.clsAdvDefaultBase
                '初期値（申請者情報の指定があればそちら）
                If objText.pobjApplyInitialValue Is Nothing Then
                    objDefault = New Mobile.clsAdvDefaultFixedValue(objText.pstrInitial)
                Else
                    With objText.pobjApplyInitialValue
                        ' The default comes from the applicant, using the three settings of the
                        ' applicant initial-value object, instead of from the fixed pstrInitial.
                        objDefault = New Mobile.clsAdvDefaultApplicantValue(.penumApplyInitialType, .penumApplyAgentType, .penumApplySectionChange)
                    End With
                End If
                ' A Number text box gets a numeric input format with its max length, decimals and
                ' comma flag. Every other genre gets a character format whose second argument is
                ' True only for full-width character kind.
                If objText.pshtGenre = clsDefinition.enumTextBoxType.Number Then
                    objFormat = New Mobile.clsAdvFormatNumeric(Mobile.clsDefinition.enumNumericType.InputType, objText.pintMaxLength, objText.pshtDecimal, objText.pblnComma, objDefault)
                Else
                    objFormat = New Mobile.clsAdvFormatChar(objText.pintMaxLength, objText.pshtCharKind = enumCharKindType.ZenKaku, Nothing, objDefault)
                End If
                aobjHTMLCustom = mGetIMECustom(objText.pblnIME)

            Case enumControlType.TextAreaControl
                Dim objArea As Entity.Control.clsCtrlTextArea = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlTextArea)
                ' A text area always uses a character format; its IME flag is passed as the second
                ' argument and also drives the style attribute below.
                objFormat = New Mobile.clsAdvFormatChar(objArea.pintMaxLength, objArea.pblnIME, Nothing, New Mobile.clsAdvDefaultFixedValue(objArea.pstrInitial))
                aobjHTMLCustom = mGetIMECustom(objArea.pblnIME)

            Case enumControlType.DropDownListControl
                Dim objDrop As Entity.Control.clsCtrlDrop = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlDrop)
                '選択肢はHTMLのoption、マスタ指定ならマスタ設定
                objFormat = New Mobile.clsAdvFormatDropDownList With {.pobjDefaultValue = New Mobile.clsAdvDefaultFixedValue(objDrop.pstrInitial), _
                                                                     .pobjMasterSetting = mGetMasterSetting(objDrop.pobjMasterConfig)}

            Case enumControlType.DateControl
                '初期値 1:当日
                objFormat = New Mobile.clsAdvFormatDate With {.pobjDefaultValue = New Mobile.clsAdvDefaultDate(DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlDate).pshtInitial = 1)}

            Case enumControlType.CheckBoxControl
                Dim objCheck As Entity.Control.clsCtrlCheck = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlCheck)
                'チェックボックスの値は後置ラベル
                objFormat = New Mobile.clsAdvFormatCheck(astrCtrlName, New Mobile.clsAdvDefaultFixedValue(If(objCheck.pblnInitial, objCheck.pstrPreFixBack, "")))

            Case enumControlType.RadioButtonControl
                ' Names are built for buttons 1 to UBound(pobjRadio), so index 0 is never used.
                ' For example, ID "R1" in a detail block with UBound 3 gives "R1{0}001",
                ' "R1{0}002" and "R1{0}003".
                Dim objRadio As Entity.Control.clsCtrlRadioGroup = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlRadioGroup)
                'ボタンごとのID（明細は行番号の入る{0}付き）、初期値は pshtInitial 番目のボタンの値
                astrCtrlName = (From intRadio As Integer In Enumerable.Range(1, UBound(objRadio.pobjRadio)) _
                                Select strID & If(vobjBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock, "{0}", "") & String.Format("{0:000}", intRadio)).ToArray
                ' pshtInitial indexes pobjRadio directly. For example, 2 gives button 2's trailing
                ' label as the default, while 0 or less gives an empty string.
                objFormat = New Mobile.clsAdvFormatNormal(New Mobile.clsAdvDefaultFixedValue(If(objRadio.pshtInitial > 0, objRadio.pobjRadio(objRadio.pshtInitial).pstrPreFixBack, "")))

            Case enumControlType.CalcControl
                Dim objCalc As Entity.Control.clsCtrlCalc = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlCalc)
                ' Calculated fields take their length from the control's pintSize, not from a max
                ' length, and have no default value.
                objNumeric = New Mobile.clsAdvFormatNumeric(Mobile.clsDefinition.enumNumericType.CalculateType, vobjControl.pintSize, objCalc.pshtDecimal, objCalc.pblnComma, Nothing)
                objFormat = objNumeric
                If objCalc.pshtType = basGeneClass.enumCalcType.DetailCalc Then
                    '明細集計：明細のコントロール（キー）を集計方法で集計
                    Dim objTarget As Entity.Control.clsControl = mGetControlByKey(objCalc.pstrDetailCtrl)
                    ' The summary starts as a sum over the target control's ID.
                    Dim objSummary As New Mobile.clsAdvCalculateSummary(strID, Mobile.clsDefinition.enumCalcSummaryType.SumType, objTarget.pobjCtrl.pstrID, objNumeric)
                    ' The blank-check function comes from the table of the block that
                    ' GetParentBlock returns for the target. If that block is neither multi-line
                    ' nor detail, the dictionary lookup throws KeyNotFoundException.
                    objSummary.pstrDetailBlankCheckFunctionName = vobjBlockDB(Entity.Block.clsBlockCtrl.GetParentBlock(mobjForm.pobjBlock, objTarget)).pstrDetailmBlankCheckFunctionName
                    ' Zero keeps SumType. Any other number is converted directly to the summary
                    ' enum, so its numeric values must match that enum.
                    If objCalc.pstrDetailCalcType <> 0 Then objSummary.penumCalcSummaryType = CType(objCalc.pstrDetailCalcType, Mobile.clsDefinition.enumCalcSummaryType)
                    vlstCalc.Add(objSummary)
                Else
                    ' Any other calculation type is treated as a formula and turned into
                    ' calculation items by mGetCalcItems.
                    vlstCalc.Add(New Mobile.clsAdvCalculateAccount(strID, mGetCalcItems(objCalc.pstrCalcMethod), objNumeric))
                End If

            Case enumControlType.DetailCalc
                Dim objDetailCalc As Entity.Control.clsCtrlDetailCalc = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlDetailCalc)
                objNumeric = New Mobile.clsAdvFormatNumeric(Mobile.clsDefinition.enumNumericType.CalculateType, vobjControl.pintSize, objDetailCalc.pshtDecimal, objDetailCalc.pblnComma, Nothing)
                objFormat = objNumeric
                ' A detail subtotal uses the same formula parsing as an ordinary calculation but
                ' is stored as a subtotal setting.
                vlstCalc.Add(New Mobile.clsAdvCalculateSubtotal(strID, mGetCalcItems(objDetailCalc.pstrCalcMethod), objNumeric))

            Case enumControlType.DetailSum
                Dim objTally As Entity.Control.clsCtrlDetailTally = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlDetailTally)
                ' The tally sums the control found by its sum column key. Its blank-check function
                ' comes from vobjBlock, which is the detail block when called from mCreateConfig's
                ' tally step.
                objNumeric = New Mobile.clsAdvFormatNumeric(Mobile.clsDefinition.enumNumericType.CalculateType, vobjControl.pintSize, objTally.pshtDecimal, objTally.pblnComma, Nothing)
                objFormat = objNumeric
                '集計列（キー）の合計
                vlstCalc.Add(New Mobile.clsAdvCalculateSummary(strID, Mobile.clsDefinition.enumCalcSummaryType.SumType, mGetControlByKey(objTally.pstrSumColumn).pobjCtrl.pstrID, objNumeric) _
                             With {.pstrDetailBlankCheckFunctionName = vobjBlockDB(vobjBlock).pstrDetailmBlankCheckFunctionName})

            Case enumControlType.JobNoControl
                objFormat = New Mobile.clsAdvFormatJobNo()

            Case enumControlType.RouteControl
                Dim objRoute As Entity.Control.clsCtrlRouteFinder = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlRouteFinder)
                ' The button ID depends on the block type, and the same title resource class wraps
                ' the button caption.
                objFormat = New Mobile.clsAdvFormatTransfer(objRoute.pstrButtonID(vobjBlock.penumBlockType, Nothing), New Mobile.clsAdvTitleResource(objRoute.pstrButton))

            Case enumControlType.MasterReferControl
                Dim objMaster As Entity.Control.clsCtrlMasterRefer = DirectCast(vobjControl.pobjCtrl, Entity.Control.clsCtrlMasterRefer)
                ' A master reference gets both a reference button and a clear button; the clear
                ' button's caption is the fixed text.
                objFormat = New Mobile.clsAdvFormatMaster(objMaster.pstrButtonID(vobjBlock.penumBlockType, Nothing), New Mobile.clsAdvTitleResource(objMaster.pstrReferButton), _
                                                          objMaster.pstrClearButtonID(vobjBlock.penumBlockType, Nothing), New Mobile.clsAdvTitleResource("クリア"))
                'マスタのキーは隠し項目でサブカラム
                objColumn = mCreateCtrlColumn({objMaster.pstrHiddenID(vobjBlock.penumBlockType, Nothing)}, vobjControl.pstrDBSubColumnName, vobjControl, vobjItem, objFormat)
                ' A master reference adds two columns: this hidden key column on the sub column
                ' name, and then the display column in the shared code below.
                Mobile.clsMethod.mArrayAdd(vobjDB.paobjItem, objColumn)

            Case Else
                'ラベル、関連申請（[@REFERENCECREATE@]で出力）は項目なし
                Return
        End Select

        ' For a radio group this one column lists every button name; for other types it lists only
        ' the control ID.
        objColumn = mCreateCtrlColumn(astrCtrlName, vobjControl.pstrDBColumnName, vobjControl, vobjItem, objFormat)
        objColumn.paobjHTMLCustom = aobjHTMLCustom
        Mobile.clsMethod.mArrayAdd(vobjDB.paobjItem, objColumn)
    End Sub

    ''' =========================================================================
    ''' <summary>
    '''     項目設定を作成する関数。タイトルは項目のラベル、入力ステージはコントロールの書込可能ステージ、
    '''     入力タイプは項目の必須指定から
    ''' </summary>
    ''' =========================================================================
    Private Function mCreateCtrlColumn(ByVal vastrCtrlName As String(), _
                                       ByVal vstrColumnName As String, _
                                       ByVal vobjControl As Entity.Control.clsControl, _
                                       ByVal vobjItem As Entity.Item.clsItemBase, _
                                       ByVal vobjFormat As Mobile.clsAdvFormatBase) As Mobile.clsAdvCtrlColumn
        ' The title comes from the item's control at index 1. A stored pstrRW of Nothing becomes
        ' an empty string. Only pshtMust = 1 makes the column required; any other value, or no
        ' item, makes it optional.
        Return New Mobile.clsAdvCtrlColumn With {.pastrCtrlName = vastrCtrlName, _
                                                 .pstrColumnName = vstrColumnName, _
                                                 .pstrTitleCtrlName = If(vobjItem Is Nothing, Nothing, vobjItem.pobjControl(1).pobjCtrl.pstrID), _
                                                 .pstrInputStage = If(vobjControl.pobjCtrl.pstrRW, ""), _
                                                 .penumInputType = If(vobjItem IsNot Nothing AndAlso vobjItem.pshtMust = 1, Mobile.clsDefinition.enumInputType.MustType, Mobile.clsDefinition.enumInputType.OptionalType), _
                                                 .pobjFormat = vobjFormat}
    End Function

    ''' =========================================================================
    ''' <summary>
    '''     計算内容（被演算子と演算子の組の並び。被演算子は &lt;項目キー&gt; か固定値、演算子は後ろに付く
    '''     + - * / で、最後の項は演算子なし。例：{"&lt;3&gt;*", "&lt;4&gt;"}）を計算項目にする関数
    ''' </summary>
    ''' =========================================================================
    Private Function mGetCalcItems(ByVal vastrCalcMethod As String()) As Mobile.clsAdvCalcItemBase()
        Dim lstItem As New List(Of Mobile.clsAdvCalcItemBase)

        ' Each entry is one term. With {"<3>*", "<4>"}, "<3>*" becomes control 3 with
        ' MultipleType, and "<4>" ends in ">" so it becomes control 4 with EqualType.
        For Each strFormula As String In vastrCalcMethod
            ' The last character is assumed to be an operator and cut off here. An empty entry
            ' makes Length - 1 negative and Substring throws.
            Dim strOperand As String = strFormula.Substring(0, strFormula.Length - 1)
            Dim enumAccountType As Mobile.clsDefinition.enumCalcAccountType
            Select Case strFormula.Substring(strFormula.Length - 1)
                Case "+"
                    enumAccountType = Mobile.clsDefinition.enumCalcAccountType.AddType
                Case "-"
                    enumAccountType = Mobile.clsDefinition.enumCalcAccountType.MinusType
                Case "*"
                    enumAccountType = Mobile.clsDefinition.enumCalcAccountType.MultipleType
                Case "/"
                    enumAccountType = Mobile.clsDefinition.enumCalcAccountType.DivideType
                Case Else
                    ' With no trailing operator, the whole entry is the operand and EqualType
                    ' marks it as the final term.
                    strOperand = strFormula
                    enumAccountType = Mobile.clsDefinition.enumCalcAccountType.EqualType
            End Select
            If strOperand.StartsWith("<") Then
                ' The key lies between "<" and the first ">". For "<12>", IndexOf gives 3, so
                ' Substring(1, 2) yields "12". That key is then resolved to the control's ID.
                lstItem.Add(New Mobile.clsAdvCalcItemControl(enumAccountType, mGetControlByKey(strOperand.Substring(1, strOperand.IndexOf(">") - 1)).pobjCtrl.pstrID))
            Else
                ' A fixed value is parsed with Double.Parse under the current culture. For
                ' example, "1.08*" becomes 1.08 with MultipleType, while non-numeric text throws
                ' FormatException.
                lstItem.Add(New Mobile.clsAdvCalcItemFixedValue(enumAccountType, Double.Parse(strOperand)))
            End If
        Next

        Return lstItem.ToArray
    End Function

    ''' <summary>項目キーのコントロールを返す関数</summary>
    Private Function mGetControlByKey(ByVal vstrKeyID As String) As Entity.Control.clsControl
        ' First throws InvalidOperationException when no control has the key. If several controls
        ' share a key, the first one in the returned order is used.
        Return mobjForm.GetControls(False).First(Function(p) p.pstrCtrlKeyID = vstrKeyID)
    End Function

    ''' <summary>IMEの指定を書込み状態のstyle属性にする関数</summary>
    Private Function mGetIMECustom(ByVal vblnIME As Boolean) As Mobile.clsAdvHTMLCustomBase()
        ' The array always has exactly one attribute, applied in the read-write state: True
        ' enables the IME and False disables it.
        Return {New Mobile.clsAdvHTMLCustomAttribute(Mobile.clsDefinition.enumHTMLAttributeAddType.ReadWriteState, "style", If(vblnIME, "ime-mode:active;", "ime-mode:disabled;"))}
    End Function

    ''' <summary>ドロップダウンのマスタ指定（テーブル、キー項目、表示項目）をマスタ設定にする関数。指定なしはNothing</summary>
    Private Function mGetMasterSetting(ByVal vobjMasterConfig As clsAdvMasterData) As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
        If vobjMasterConfig Is Nothing Then Return Nothing
        ' The master setting always lists two items, the key column first and then the display
        ' column.
        Return New FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster With { _
            .pstrTableName = vobjMasterConfig.pstrTableName, _
            .pstrTableSchemaName = vobjMasterConfig.pstrSchemaName, _
            .penumTableViewType = vobjMasterConfig.penumTableViewType, _
            .paobjMasterItem = {New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem With {.penumType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Key, .pstrColumnName = vobjMasterConfig.pstrKeyColumn}, _
                                New FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem With {.penumType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Display, .pstrColumnName = vobjMasterConfig.pstrDspColumn}}}
    End Function

End Class
