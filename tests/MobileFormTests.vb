Imports System.Web.UI.HtmlControls
Imports FENDADEX.EV.AF.Mobile.Form.Function
Imports FENDADEX.EV.AF.Mobile.Form.Function.clsDefinition

''' <summary>
''' Checks the mobile form's generated client scripts and its number formatting. The helper
''' mCheckScript runs a format's check-script builder for one control and strips the tab indent, so
''' the expected JavaScript can be written as bare lines. One test covers text, numeric input,
''' calculated numeric, date and check box formats. Another feeds sample strings to mFormatChange,
''' with and without zero clearing. The last registers account, subtotal and summary calculations on
''' a page and matches the rendered functions and their load-time call order.
''' </summary>
Public Class MobileFormTests
    ''' <summary>A field's check fragment with its indent removed, as mInit registers it.</summary>
    Private Shared Function mCheckScript(ByVal vobjFormat As clsAdvFormatBase, ByVal vstrCtrlName As String, ByVal vstrTitle As String, ByVal vobjControl As HtmlControl, ByVal venumInputType As enumInputType) As String
        ' Every generated line is prefixed with the indent passed in, so passing vbTab and then
        ' removing all tabs gives unindented lines; the fourth argument False is the case that
        ' produces a script.
        Return vobjFormat.mCreateClientCheckScriptMain(vbTab, {vstrCtrlName}, vstrTitle, False, vobjControl, venumInputType).Replace(vbTab, "")
    End Function

    <Fact>
    Public Sub ClientCheckScriptPerFormat()
        ' The arguments give a 20-byte limit and a single forbidden character, "<".
        Dim objChar As New clsAdvFormatChar(20, True, {"<"c}, Nothing)
        ' The title contains a CRLF, yet the messages read it without the break, so line breaks
        ' are removed from the title; the three checks come in order: required, byte length,
        ' forbidden character.
        Assert.Equal(mLines("if (vintMode == 0 && frmFormData.txtName.value == """" )", "{", "strMeg = ""氏名は省略できません"";", "ctlError = frmFormData.txtName;", "return false;", "}",
                            "if (mLenB(frmFormData.txtName.value) > 20 )", "{", "strMeg = ""氏名が長すぎます（最大長：20バイト）""", "ctlError = frmFormData.txtName;", "return false;", "}",
                            "if (mInStr(frmFormData.txtName.value, ""<"") > 0 )", "{", "strMeg = ""氏名に（<）が含まれています""", "ctlError = frmFormData.txtName;", "return false;", "}"),
                     mCheckScript(objChar, "txtName", "氏" & vbCrLf & "名", New HtmlInputText, enumInputType.MustType))
        ' The same call with True in the fourth position returns an empty string, so no check is
        ' produced for that case.
        Assert.Equal("", objChar.mCreateClientCheckScriptMain(vbTab, {"txtName"}, "氏名", True, New HtmlInputText, enumInputType.MustType))

        ' An optional numeric input gets no empty check, only a byte-length check on the value
        ' after mGetFigureString is applied.
        Assert.Equal(mLines("if (mLenB(mGetFigureString(frmFormData.txtQty.value, 46, true)) > 10 )", "{", "strMeg = ""数量が長すぎます（最大長：10バイト）""", "ctlError = frmFormData.txtQty;", "return false;", "}"),
                     mCheckScript(New clsAdvFormatNumeric(enumNumericType.InputType, 10, 0, False, Nothing), "txtQty", "数量", New HtmlInputText, enumInputType.OptionalType))
        ' A calculated field with 14 digits gets the ceiling 99999999999999, which is 10^14 − 1,
        ' and also rejects Infinity and NaN results.
        Assert.Equal(mLines("if ( (mGetFigureString(frmFormData.txtTotal.value,46,true) > 99999999999999 || frmFormData.txtTotal.value == Infinity || frmFormData.txtTotal.value == -Infinity ))", "{",
                            "strMeg = ""計算結果「合計」の値が大きすぎます（最大：99999999999999）""", "ctlError = frmFormData.txtTotal;", "return false;", "}",
                            "if (frmFormData.txtTotal.value.toString() == ""NaN"")", "{", "strMeg = ""計算結果「合計」の値が不正です""", "ctlError = frmFormData.txtTotal;", "return false;", "}"),
                     mCheckScript(New clsAdvFormatNumeric(enumNumericType.CalculateType, 14, 0, True, Nothing), "txtTotal", "合計", New HtmlInputText, enumInputType.OptionalType))

        ' A date shown in a span is tested through innerText, and the control is referenced by its
        ' ID directly rather than through frmFormData.
        Assert.Equal(mLines("if (vintMode == 0 && dtApply.innerText == """" )", "{", "strMeg = ""申請日は省略できません"";", "ctlError = dtApply;", "return false;", "}"),
                     mCheckScript(New clsAdvFormatDate, "dtApply", "申請日", New HtmlGenericControl("span"), enumInputType.MustType))
        ' For a group of check boxes, "required" means at least one is checked, and the error is
        ' reported on the first box.
        Assert.Equal(mLines("if (vintMode == 0 && frmFormData.chkA.checked == false && frmFormData.chkB.checked == false )", "{", "strMeg = ""同意は省略できません"";", "ctlError = frmFormData.chkA;", "return false;", "}"),
                     mCheckScript(New clsAdvFormatCheck({"chkA", "chkB"}, Nothing), "chkA", "同意", New HtmlInputCheckBox, enumInputType.MustType))
    End Sub

    <Fact>
    Public Sub NumericFormatChange()
        Dim objFormat As New clsAdvFormatNumeric(enumNumericType.InputType, 10, 2, True, Nothing)
        ' With 2 decimals and grouping, 1234.567 rounds to 1234.57 and gets a thousands separator.
        Assert.Equal("1,234.57", objFormat.mFormatChange("1234.567"))
        Assert.Equal("-0.50", objFormat.mFormatChange("-0.5"))
        Assert.Equal("", objFormat.mFormatChange(""))
        ' Even with zero clearing on, "0" still formats as "0.00" for this two-decimal format.
        objFormat.pblnZeroClear = True
        Assert.Equal("0.00", objFormat.mFormatChange("0"))
        Dim objInteger As New clsAdvFormatNumeric(enumNumericType.InputType, 10, 0, False, Nothing) With {.pblnZeroClear = True}
        ' With no decimals and no grouping, 1234.6 rounds up to 1235, while 0.4 rounds to 0 and is
        ' cleared to an empty string.
        Assert.Equal("1235", objInteger.mFormatChange("1234.6"))
        Assert.Equal("", objInteger.mFormatChange("0.4"))
    End Sub

    <Fact>
    Public Sub CalculateScriptsByTypeWithFollowUps()
        Dim objNumeric As New clsAdvFormatNumeric(enumNumericType.CalculateType, 14, 0, True, Nothing)
        ' The read-only flag on txtTax is what keeps its account calculation out of the load-time
        ' calculation.
        Dim objAccess As New clsAdvFormDBAccess With {
            .paobjDBAssociation = {New clsAdvDBAssociation With {.paobjItem = {
                New clsAdvCtrlColumn With {.pastrCtrlName = {"txtTotal"}},
                New clsAdvCtrlColumn With {.pastrCtrlName = {"txtAmt"}},
                New clsAdvCtrlColumn With {.pastrCtrlName = {"txtTax"}, .pblnIsReadOnly = True}}}},
            .paobjCalculateSetting = {
                New clsAdvCalculateSummary("txtTotal", enumCalcSummaryType.SumType, "txtAmt", objNumeric) With {.pstrDetailBlankCheckFunctionName = "DetailBlankCheckBlock1"},
                New clsAdvCalculateSubtotal("txtAmt", {New clsAdvCalcItemControl(enumCalcAccountType.MultipleType, "txtQty"), New clsAdvCalcItemControl(enumCalcAccountType.EqualType, "txtPrice")}, objNumeric),
                New clsAdvCalculateAccount("txtTax", {New clsAdvCalcItemControl(enumCalcAccountType.AddType, "txtFee"), New clsAdvCalcItemFixedValue(enumCalcAccountType.DivideType, 100),
                                                      New clsAdvCalcItemControl(enumCalcAccountType.EqualType, "txtRate")}, objNumeric)}}
        Dim objPage = mCreatePage()
        objAccess.mRegistCalculateScript(objPage)
        Dim strHtml As String = mRender(objPage.Controls(0))
        ' 科目、小計、集計の順。小計の後に集計を呼び、読取専用の科目は初期計算しない
        Assert.Contains("function mCalcNumeric(_value)", strHtml)
        ' The subtotal takes its row index from the event source's ID after the last underscore,
        ' or from the argument. It calls the summary itself only when called from an event. The
        ' summary scans at most 200 rows, stops at the first missing row and adds only rows the
        ' blank-check function accepts.
        Assert.Contains(mLines("", "function mCalculatetxtTaxAccount()", "{",
                               "if (mCalcNumericCheck(new Array(""txtFee"", ""txtRate"")) == true && mCalcAllNumericCheck(new Array(""txtRate"")) == true)", "{", "",
                               "frmFormData.txtTax.value = mFormatNumber(((mCalcNumeric(frmFormData.txtFee.value) + 100 ) / mCalcNumeric(frmFormData.txtRate.value) ), 0, true, false, true, false, true);",
                               "}else{", "frmFormData.txtTax.value = """"", "}", "}", "",
                               "function mCalculatetxtAmtSubtotal(vstrIndex)", "{", "var strIndex;", "if( vstrIndex == null)", "{",
                               "strIndex = window.event.srcElement.id.substring(window.event.srcElement.id.lastIndexOf(""_"") + 1);", "}else{", "strIndex = vstrIndex;",
                               "if(frmFormData.elements(""txtAmt_"" + strIndex) == null) return false;", "}",
                               "if (mCalcNumericCheck(new Array(""txtQty_"" + strIndex ,""txtPrice_"" + strIndex)) == true)", "{", "var strName = ""txtAmt_"" + strIndex;",
                               "frmFormData.elements(strName).value = mFormatNumber((mCalcNumeric(frmFormData.elements(""txtQty_"" + strIndex).value) * mCalcNumeric(frmFormData.elements(""txtPrice_"" + strIndex).value) ), 0, true, false, true, false, true);",
                               "}else{", "frmFormData.elements(""txtAmt_"" + strIndex).value = """"", "}", "if (vstrIndex == null)", "{", "mCalculatetxtTotalSummary();", "}", "return true;", "}", "",
                               "function mCalculatetxtTotalSummary()", "{", "var blnExcute = false;", "var intCalcRet = 0;", "for (var intIndex = 1; intIndex <= 200; intIndex++)", "{",
                               "if (typeof frmFormData.elements(""txtAmt_"" + intIndex) == 'undefined') break;", "if (frmFormData.elements(""txtAmt_"" + intIndex) == null) break;",
                               "if (DetailBlankCheckBlock1(true, intIndex) == true)", "{", "blnExcute = true;", "intCalcRet += mCalcNumeric(frmFormData.elements(""txtAmt_"" + intIndex).value);", "}", "}",
                               "if (blnExcute == true)", "{", "intCalcRet = mAdvRoundDown(intCalcRet, 0 + 1);", "intCalcRet = mFormatNumber(intCalcRet, 0, -1, 0, -1, null, true);",
                               "frmFormData.elements(""txtTotal"").value = intCalcRet;", "}else{", "frmFormData.elements(""txtTotal"").value = """";", "}", "}"), strHtml)
        ' On load, subtotals run for rows 1, 2, and so on until one returns false for a missing
        ' row, and then the summary runs.
        Assert.Contains(mLines("function mLoadCalculate()", "{", "var loopFlag = true;", "var intCnt = 1;", "while (loopFlag == true)", "{", "loopFlag = mCalculatetxtAmtSubtotal(intCnt);", "intCnt ++;", "}",
                               "mCalculatetxtTotalSummary();", "mCalculatetxtTotalSummary();", "}"), strHtml)
    End Sub
End Class
