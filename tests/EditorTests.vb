Imports AdvFormEditor
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Logic.FormCommon
Imports AdvFormEditor.Logic.Convert
Imports AdvFormEditor.clsDefinition

''' <summary>002 のフォーム編集クラス。エディタのグローバル（pobjAdvForm など）を使うので、同じグローバルを使うテストはこのコレクションに入れる。</summary>
<Collection("AdvFormEditor globals")>
Public Class EditorTests

    ''' <summary>
    ''' frmAdvMobileMain の Load と同じ初期化の後、エディタが呼ぶ clsAdvFormControl で
    ''' ラベル・明細・複数行の3ブロックとコントロールを置く。pobjAdvBlockLayout は clsAdvFormControl が読むので
    ''' 空のレイアウトを置く（pobjBranchList / pobjConditionList は Friend のモジュールにあり、ここでは使わない）。
    ''' </summary>
    Private Shared Function mCreateForm() As clsForm
        ' Load the saved settings first, then replace each editor global with a fresh instance.
        ' pobjFormController works on these globals rather than on a passed form, so state left by
        ' an earlier test in the collection would otherwise carry over into the form built here.
        pobjAdvToolCommon = clsCommon.mDeserializeSetting()
        pobjAdvSelect = New clsAdvSelect
        pobjAdvUndo = New clsAdvUndo()
        pobjAdvClipboard = New clsAdvClipboard()
        pobjAdvForm = New clsForm
        pobjAdvBlockLayout = New clsAdvBlockLayout

        ' The controller adds to whichever block, line and item pobjAdvSelect points at. Each
        ' selection assignment must therefore come before the add it targets; reordering them
        ' moves controls and changes the control order the tests below expect.
        With pobjFormController
            .AddBlock(enumBlockType.LabelBlock)
            .AddBlock(enumBlockType.DetailBlock)
            .AddBlock(enumBlockType.MultiLineBlock)
            pobjAdvSelect.pshtSelctBlock = 2
            pobjAdvSelect.pshtSelectLine = 1
            .AddDetailCtrl(enumControlType.TextBoxControl)
            pobjAdvSelect.pshtSelectLine = 2
            .AddDetailCtrl(enumControlType.DateControl)
            pobjAdvSelect.pshtSelctBlock = 3
            pobjAdvSelect.pshtSelectLine = 1
            pobjAdvSelect.pshtSelectLineItem = 1
            .AddMultiLineCtrl(enumControlType.TextBoxControl)
            .AddMultiLineCtrl(enumControlType.DropDownListControl)
            pobjAdvSelect.pshtSelectLine = 2
            .AddMultiLineCtrl(enumControlType.CheckBoxControl)
            .AddItem()
            pobjAdvSelect.pshtSelectLineItem = 2
            .AddMultiLineCtrl(enumControlType.RadioButtonControl)
            .AddLine(enumLineType.MultiLine)
            pobjAdvSelect.pshtSelectLine = 4
            pobjAdvSelect.pshtSelectLineItem = 1
            .AddMultiLineCtrl(enumControlType.TextAreaControl)
        End With
        ' The result is the global itself, so callers may read it either through the return value
        ' or through pobjAdvForm.
        Return pobjAdvForm
    End Function

    ''' <summary>ブロック・行・項目・コントロールを型と見出しで並べる（比較用）。</summary>
    Private Shared Function mDescribe(ByVal vobjForm As clsForm) As String
        ' Writes one line per block (type, key, name), then one tab-led line per line with each
        ' item's control count and each control's type, key and title. Two forms give equal text
        ' only when structure, order, keys and titles all agree.
        Dim sb As New System.Text.StringBuilder
        For Each objBlock In vobjForm.pobjBlock
            sb.AppendLine(objBlock.penumBlockType.ToString & " " & objBlock.pstrBlockKeyID & " " & objBlock.pstrGetName)
            ' A block whose line array is Nothing contributes only its header line.
            If objBlock.pobjBlock.pobjLine Is Nothing Then Continue For
            For Each objLine In objBlock.pobjBlock.pobjLine
                ' Null line, item and control entries are skipped. The count written for an item
                ' is the array Length, which still includes any null slots.
                If objLine Is Nothing Then Continue For
                sb.Append(vbTab & objLine.penumLineType.ToString & ":")
                For Each objItem In objLine.pobjItem
                    If objItem Is Nothing Then Continue For
                    sb.Append(" " & objItem.pobjControl.Length)
                    For Each objCtrl In objItem.pobjControl
                        If objCtrl IsNot Nothing Then sb.Append(" " & objCtrl.pshtType.ToString & "(" & objCtrl.pstrCtrlKeyID & ")" & objCtrl.pobjCtrl.pstrTitle)
                    Next
                Next
                sb.AppendLine()
            Next
        Next
        Return sb.ToString
    End Function

    <Fact>
    Public Sub FormXmlRoundTrip()
        Dim objForm = mCreateForm()
        ' Border kind and thickness are set by their property-grid display names. Reading them
        ' back with the True argument gives the CSS keywords. This checks that the style survives
        ' serialization as well as the name mapping.
        objForm.pobjStyle = New clsStyle
        objForm.pobjStyle.pstrBloBorderKind = "2本線"
        objForm.pobjStyle.pstrBloBorderThickness = "太"
        Dim objRead = clsSerializer.DeSerializeFormXMLString(clsSerializer.SerializeFormXMLString(objForm))
        Assert.Equal(mDescribe(objForm), mDescribe(objRead))
        Assert.Equal("double thick", objRead.pobjStyle.pstrBloBorderKind(True) & " " & objRead.pobjStyle.pstrBloBorderThickness(True))
        ' GetControls(False) flattens the form in block, line and item order, and each item starts
        ' with its title label. The seventeen entries line up with the control IDs 001 to 017 in
        ' the mobile markup test: detail columns A to E first, then the multi-line items.
        Assert.Equal({"LabelControl", "TextBoxControl", "LabelControl", "DateControl", "LabelControl", "LabelControl", "LabelControl",
                      "LabelControl", "TextBoxControl", "DropDownListControl", "LabelControl", "CheckBoxControl", "LabelControl", "RadioButtonControl",
                      "LabelControl", "LabelControl", "TextAreaControl"},
                     objRead.GetControls(False).Select(Function(p) p.pshtType.ToString))
    End Sub

    <Fact>
    Public Sub FormCloneIsEqualAndIndependent()
        Dim objForm = mCreateForm()
        ' The clone must describe the same as the original, yet share no mutable parts.
        Dim objClone = objForm.Clone()
        Assert.Equal(mDescribe(objForm), mDescribe(objClone))
        ' The returned array is 0-based, so index 1 is the detail text box whose title is A_1.
        ' Editing it in the clone must leave the original unchanged.
        objClone.GetControls(False)(1).pobjCtrl.pstrTitle = "変更"
        Assert.Equal("A_1", objForm.GetControls(False)(1).pobjCtrl.pstrTitle)
        Assert.NotSame(objForm.pobjBlock(2).pobjBlock, objClone.pobjBlock(2).pobjBlock)
        ' ラベルの複製はスタイルを共有しない
        Dim objLabel = CType(objForm.pobjBlock(1).pobjBlock, clsBlockLabel)
        ' A label block's Clone must copy its style object. If the style were shared, setting
        ' black on the copy would overwrite white here.
        objLabel.pobjLabelStyle.pstrLblBgColor = "#FFFFFF"
        objLabel.Clone().pobjLabelStyle.pstrLblBgColor = "#000000"
        Assert.Equal("#FFFFFF", objLabel.pobjLabelStyle.pstrLblBgColor)
        ' マスタ設定の複製は認証方式も写す
        Dim objMaster As New clsAdvMasterData With {.pshtMasterType = 1, .pstrDBName = "S", .pstrDataBaseName = "D",
            .penumRefAuthType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthWindows}
        Dim objMasterClone As clsAdvMasterData = Nothing
        ' mClone writes the copy into its ByRef argument, so the target starts as Nothing. The
        ' expected string shows Windows authentication becoming Integrated Security=SSPI, with
        ' pstrDBName as the server and pstrDataBaseName as the catalog.
        objMaster.mClone(objMasterClone)
        Assert.Equal("Provider=SQLOLEDB;server=S;Integrated Security=SSPI;Initial Catalog=D;", objMasterClone.pstrConnectString)
    End Sub

    ''' <summary>
    ''' mGenerateASPX がテンプレートの [@MOBILEHTML@] 行に書くブロックのマークアップ。
    ''' フォームは frmAdvMobileMain の OK と同じく保存したレイアウトから読み直す。
    ''' </summary>
    <Fact>
    Public Sub MobileBlockMarkup()
        ' The return value is ignored; the test works on pobjAdvForm, which mCreateForm leaves
        ' set.
        mCreateForm()
        ' This label text becomes the plain div that opens the markup.
        CType(pobjAdvForm.pobjBlock(1).pobjBlock, clsBlockLabel).pstrText = "申請内容"
        ' With one detail line, each detail control ID gets only the suffix _1, as in
        ' hdnDispDetail2_1 and txtCol002_1.
        CType(pobjAdvForm.pobjBlock(2).pobjBlock, clsBlockDetail).pintLineCount = 1
        ' Marking column 1 as required adds the lbl_req asterisk after label A and after no other
        ' label.
        pobjAdvForm.pobjBlock(2).pobjBlock.pobjColumn(1).pobjColumn.pshtMust = 1
        ' IDs must be assigned before the round trip so the serialized form carries Col001 to
        ' Col007 and 008 to 017.
        pobjFormController.SetControlID()
        pobjAdvForm = clsSerializer.DeSerializeFormXMLString(clsSerializer.SerializeFormXMLString(pobjAdvForm))

        Dim strPath As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".aspx")
        Dim strErr As String = ""
        ' mGenerateASPX returns False and fills strErr on failure. The message is passed to the
        ' assertion so it shows when the test fails.
        Assert.True(New clsAdvGenerateMobileMain(pobjAdvForm).mGenerateASPX(strPath, strErr), strErr)
        ' Carriage returns are removed so the LF-only literal matches. Detail controls sit in a
        ' collapsed div that ChangeRowDisplay toggles. Columns C to E have no control and render
        ' as nbsp. A date shows a span, keeps its value in the hidden _result field, and adds a
        ' clear button.
        Assert.Contains("<div id=""divFormData"">
<div>申請内容</div><input type=""hidden"" id=""hdnDispDetail2_1"" runat=""server"" />
<div class=""row_box"" id=""divRowBox2_1"" runat=""server"">
<div class=""row_title"" onclick=""javascript:ChangeRowDisplay(getElementById('divDetail2_1'),getElementById('img2_1'));"">
<img alt="""" src=""<%=ResolveUrl(""~/images/workflow/iconItemListPlusColor14.gif"")%>"" id=""img2_1"" /><%=mGetHtmlEncodeString(""明細行ブロック1"")%>1
</div>
<div id=""divDetail2_1"" style=""display:none"" >
<div class=""label_input"" ><span id=""tdLabelCol001"" runat=""server"" >A</span><span class=""lbl_req"">*</span>：</div>
<input type=""text"" id=""txtCol002_1"" class=""input_str"" runat=""server"" />
<div id=""lbltxtCol002_1"" class=""disp_str"" runat=""server"" >
<div class=""disp_val"" ><%=mGetHtmlEncodeString(txtCol002_1.Value) %></div>
</div>
<div class=""label_input"" ><span id=""tdLabelCol003"" runat=""server"" >B</span>：</div>
<span id=""dateCol004_1"" class=""label_date"" runat=""server"" ><%=mGetHtmlEncodeString(dateCol004_1_result.Value)%></span>
<div id=""lbldateCol004_1"" class=""disp_date"" runat=""server"" >
<div class=""disp_val"" ><%=mGetHtmlEncodeString(dateCol004_1_result.Value)%></div>
</div>
<input type=""hidden"" id=""dateCol004_1_result"" runat=""server"" />
<input type=""button"" id=""cmddateCol004_1"" value=""ｸﾘｱ"" runat=""server"" onclick=""mDateClear('dateCol004_1')""/>
<div class=""label_input"" ><span id=""tdLabelCol005"" runat=""server"" >C</span>：</div>
&nbsp;
<div class=""label_input"" ><span id=""tdLabelCol006"" runat=""server"" >D</span>：</div>
&nbsp;
<div class=""label_input"" ><span id=""tdLabelCol007"" runat=""server"" >E</span>：</div>
&nbsp;
</div>
</div>
<div class=""label_input"" ><span id=""tdLabel008"" runat=""server"">項目2</span>：</div>
<input type=""text"" id=""txt009"" class=""input_str"" runat=""server"" />
<div id=""lbltxt009"" class=""disp_str"" runat=""server"" >
<div class=""disp_val"" ><%=mGetHtmlEncodeString(txt009.Value) %></div>
</div>
<select id=""ddl010"" runat=""server"">
</select>
<div id=""lblddl010"" class=""disp_str"" runat=""server"" >
<div class=""disp_val"" ><%=mGetHtmlEncodeString(ddl010.Value) %></div>
</div>
<div class=""label_input"" ><span id=""tdLabel011"" runat=""server"">項目3</span>：</div>
<span style=""white-space:nowrap"" ><input type=""checkbox"" id=""chk012"" value=""選択"" runat=""server""/>
<label for=""chk012"" ><%=mGetHtmlEncodeString(""選択"")%>&nbsp;</label></span>
<div class=""label_input"" ><span id=""tdLabel013"" runat=""server"">ダミー</span>：</div>
<span style=""white-space:nowrap"" ><input type=""radio"" name=""rdo014"" id=""rdo014001"" value=""選択1"" runat=""server""/>
<label for=""rdo014001""><%=mGetHtmlEncodeString(""選択1"")%>&nbsp;</label></span>
<span style=""white-space:nowrap"" ><input type=""radio"" name=""rdo014"" id=""rdo014002"" value=""選択2"" runat=""server""/>
<label for=""rdo014002""><%=mGetHtmlEncodeString(""選択2"")%>&nbsp;</label></span>
<div class=""label_input"" ><span id=""tdLabel015"" runat=""server"">項目4</span>：</div>
<div class=""label_input"" ><span id=""tdLabel016"" runat=""server"">項目5</span>：</div>
<textarea id=""tar017"" rows=""3"" runat=""server"" ></textarea>
<div id=""lbltar017"" class=""disp_str"" runat=""server"" >
<div class=""disp_val"" ><%=mGetHtmlEncodeString(tar017.Value) %></div>
</div>
", IO.File.ReadAllText(strPath).Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub StyleSheet()
        ' Values of 指定なし produce no declaration. For example, tdTitleOpt has no font-size, and
        ' only the label rule gets font-family. The size 12 becomes 12px. Bold and italic emit
        ' text-decoration:none plus font-weight or font-style, while underline becomes a
        ' text-decoration value.
        Dim objStyle As New clsStyle With {.pstrGenBgColor = "#FFFFEE", .pstrBloBorderColor = "#000000",
            .pstrCtrlMustInputColor = "#FFCCCC", .pstrCtrlMustReadColor = "#EEEEEE", .pstrCtrlMustFontSize = "12", .pstrCtrlMustFontColor = "#FF0000",
            .pstrCtrlMustFontDecoration = "bold", .pstrCtrlMustFontFace = "指定なし", .pstrCtrlMustAlign = "left",
            .pstrCtrlOptInputColor = "#FFFFFF", .pstrCtrlOptFontSize = "指定なし", .pstrCtrlOptFontColor = "#000000",
            .pstrCtrlOptFontDecoration = "italic", .pstrCtrlOptFontFace = "指定なし", .pstrCtrlOptAlign = "right",
            .pstrLblBgColor = "#CCCCFF", .pstrLblFontSize = "指定なし", .pstrLblFontColor = "#000080",
            .pstrLblFontDecoration = "underline", .pstrLblFontFace = "MS Gothic", .pstrLblAlign = "center"}
        ' 枠線はプロパティグリッドの表示名で設定し、スタイルシートには CSS のキーワードで出る
        objStyle.pstrBloBorderKind = "1本線"
        ' 1本線 with 細 is expected as "solid … thin" in the LineBlock rule.
        objStyle.pstrBloBorderThickness = "細"
        ' The variable starts non-empty. The StartsWith check below therefore shows that
        ' MakeStyleSheet replaces the text rather than appending to it.
        Dim strSheet As String = "前の値"
        Call New clsConvStyle(objStyle).MakeStyleSheet(strSheet)

        ' The sheet opens with the charset line, a blank line and a comment, and then the body
        ' background rule.
        Assert.StartsWith("@charset 'UTF-8';" & vbCrLf & vbCrLf & "/* 全体の背景色 */" & vbCrLf & mCss(".BodyBg", "background-color:#FFFFEE;"), strSheet)
        Assert.Contains(mCss(".LineBlock", "border:solid #000000 thin;"), strSheet)
        Assert.Contains(mCss(".tdTitleMust", "background-color:#FFCCCC;", "font-size:12px;", "color:#FF0000;", "text-decoration:none;", "font-weight:bold;", "text-align:left;"), strSheet)
        Assert.Contains(mCss(".tdTitleOpt", "background-color:#FFFFFF;", "color:#000000;", "text-decoration:none;", "font-style:italic;", "text-align:right;"), strSheet)
        ' The read-only must rule takes its own background color but repeats the must font
        ' settings.
        Assert.Contains(mCss(".tdTitleMustRead", "background-color:#EEEEEE;", "font-size:12px;", "color:#FF0000;", "text-decoration:none;", "font-weight:bold;", "text-align:left;"), strSheet)
        Assert.Contains(mCss(".tdLabel", "background-color:#CCCCFF;", "color:#000080;", "text-decoration:underline;", "font-family:MS Gothic;", "text-align:center;"), strSheet)
        ' 印刷用は背景色と文字色が固定
        Assert.Contains(mCss(".tdTitleMustPrint", "background-color:#DCDCDC;", "font-size:12px;", "color:#000000;", "text-decoration:none;", "font-weight:bold;", "text-align:left;"), strSheet)
        ' tdLabelPrint is the final rule, followed by one more line break. Its white background
        ' and black text are fixed, while decoration, family and alignment follow the label
        ' settings.
        Assert.EndsWith(mCss(".tdLabelPrint", "background-color:#FFFFFF;", "color:#000000;", "text-decoration:underline;", "font-family:MS Gothic;", "text-align:center;") & vbCrLf, strSheet)
    End Sub

    ''' <summary>スタイルシートの1規則（セレクタ、{、タブ付きの宣言、}）。</summary>
    Private Shared Function mCss(ByVal vstrSelector As String, ByVal ParamArray vastrDecl() As String) As String
        ' For example, mCss(".A", "x;") gives .A, {, a tab with x;, and }, each ending in CRLF.
        ' This is the layout the sheet is expected to use for every rule.
        Return vstrSelector & vbCrLf & "{" & vbCrLf & String.Concat(vastrDecl.Select(Function(p) vbTab & p & vbCrLf)) & "}" & vbCrLf
    End Function

    <Fact>
    Public Sub ChecksFindDuplicateKeyAndEmptyDropDown()
        mCreateForm()
        ' Indices are 0-based: 8 is the text box titled 項目2_1 and 9 is the drop-down titled 項目2_2.
        Dim aobjCtrl = pobjAdvForm.GetControls(False)
        Dim objDrop = CType(aobjCtrl(9).pobjCtrl, clsCtrlDrop)
        Dim sb As New System.Text.StringBuilder
        ' Each check appends its messages to the builder. A form with unique keys adds nothing.
        clsMethod.mCheckControlIDDuplication(sb)
        Assert.Equal("", sb.ToString)

        ' 項目2_2（ドロップダウン）のキーを項目2_1 と同じにする：重複した各コントロールがグループ全体を挙げる
        aobjCtrl(9).pstrCtrlKeyID = aobjCtrl(8).pstrCtrlKeyID
        ' The builder is still empty here. The expected text holds both group lines twice, once
        ' for each of the two duplicated controls, so four lines in all.
        clsMethod.mCheckControlIDDuplication(sb)
        Assert.Equal(String.Concat(Enumerable.Repeat("キー「11」見出し「項目2_1」が重複しています。" & vbLf & "キー「11」見出し「項目2_2」が重複しています。" & vbLf, 2)),
                     sb.ToString.Replace(vbCr, ""))

        ' ドロップダウンの選択肢：未設定、空白1件、設定あり
        sb.Clear()
        ' Three calls share one builder. With no values set, the check reports missing elements; a
        ' single empty string reports blanks only; A and B report nothing. The result is exactly
        ' two lines.
        clsMethod.mCheckDropDownListCtrl(sb)
        objDrop.pstrValue = {""}
        clsMethod.mCheckDropDownListCtrl(sb)
        objDrop.pstrValue = {"A", "B"}
        clsMethod.mCheckDropDownListCtrl(sb)
        Assert.Equal("ドロップダウンリストコントロール項目2_2に要素が設定されていません" & vbLf &
                     "ドロップダウンリストコントロール項目2_2に設定されている要素が空白のみです" & vbLf, sb.ToString.Replace(vbCr, ""))
    End Sub

End Class
