' Shared base for the three generated client-side calculations (account, subtotal, summary). It
' holds the target field ID and its number format, and derives the generated function's name and
' the load-time call. Subclasses supply the operand control IDs and the function body through
' RegistCalculateScript. RegistCalculateLoadScript emits the calls that run the calculation when
' the page loads. RegistCalculateScriptBase emits the JavaScript helpers for numeric parsing and
' presence checks that the generated functions call. The XmlInclude attributes let the three
' subclasses be serialized through this base type.
Imports System.Xml.Serialization
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Text
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.MobileConnector.Workflow

''' <summary>
''' 計算クラスの元
''' </summary>
''' <remarks></remarks>
<Serializable()> _
<XmlInclude(GetType(clsAdvCalculateSummary)) _
    , XmlInclude(GetType(clsAdvCalculateSubtotal)) _
    , XmlInclude(GetType(clsAdvCalculateAccount)) _
    > _
Public MustInherit Class clsAdvCalculateBase

    ''' <summary>
    ''' Indentation unit for all generated script text.
    ''' </summary>
    Public Const ADV_STR_TAB As String = ControlChars.Tab
    Public Property pstrHTMLID As String
    Public Property pobjFormatBase As clsAdvFormatBase
    ''' <summary>
    ''' HTML IDs of the operand controls; Nothing means there are no control operands, and the
    ''' subclasses then omit the input check.
    ''' </summary>
    Public MustOverride ReadOnly Property pastrGetHTMLControlID As String()

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Name of the generated JavaScript function, built from the target ID and calculation type: an
    ''' account calculation on txtTotal gives mCalculatetxtTotalAccount. The subtotal load loop
    ''' relies on the "Subtotal" suffix to tell per-row functions from the rest.
    ''' </summary>
    Public ReadOnly Property pstrFunctionName As String
        Get
            Select Case Me.penumGetCalcType
                Case clsDefinition.enumCalcType.AccountType
                    Return String.Format("mCalculate{0}Account", Me.pstrHTMLID)
                Case clsDefinition.enumCalcType.SubtotalType
                    Return String.Format("mCalculate{0}Subtotal", Me.pstrHTMLID)
                Case clsDefinition.enumCalcType.SummaryType
                    Return String.Format("mCalculate{0}Summary", Me.pstrHTMLID)
                ' Empty when penumGetCalcType matches none of the three types.
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Defaults to RoundOff; the subclass constructors shown set it to RoundOff again.
    ''' </summary>
    Public Property penumRoundType As clsDefinition.enumCalcRoundType = clsDefinition.enumCalcRoundType.RoundOff

    ''' <summary>
    ''' クラスより計算の種類を取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property penumGetCalcType As clsDefinition.enumCalcType
        Get
            ' Matched by the runtime type's short name, not by inheritance, so a class derived
            ' from one of these three matches no case. Then no Return runs and the property yields
            ' the enum's default value.
            Dim strClassName As String = Me.GetType.Name

            Select Case strClassName
                Case GetType(clsAdvCalculateAccount).Name
                    Return clsDefinition.enumCalcType.AccountType
                Case GetType(clsAdvCalculateSubtotal).Name
                    Return clsDefinition.enumCalcType.SubtotalType
                Case GetType(clsAdvCalculateSummary).Name
                    Return clsDefinition.enumCalcType.SummaryType
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Appends the complete function definition for this calculation; vastrCalculateExecute names
    ''' further generated functions to call after the result is written.
    ''' </summary>
    Public MustOverride Sub RegistCalculateScript(ByRef rstrText As StringBuilder _
            , vastrCalculateExecute As String())

    ''' <summary>
    ''' スクリプトの登録を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RegistCalculateLoadScript(ByRef rstrText As StringBuilder _
            , vastrCalculateExecute As String())

        ' Calls this field's function once, then each extra function by name, all without
        ' arguments.
        rstrText.AppendLine(ADV_STR_TAB & "" & String.Format("{0}();", Me.pstrFunctionName))
        'おまけの計算実行
        If vastrCalculateExecute IsNot Nothing Then
            For Each strCalcItem As String In vastrCalculateExecute
                rstrText.AppendLine(ADV_STR_TAB & String.Format("{0}();", strCalcItem))
            Next
        End If
    End Sub

    ''' <summary>
    ''' 数値チェックチェック用データ
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub RegistCalculateScriptBase(rstrText As StringBuilder)
        ' mCalcNumeric: undefined, null and "" count as 0. Otherwise every single quote and comma
        ' is stripped before parseFloat, so "1,234" becomes 1234.
        rstrText.AppendLine(ADV_STR_TAB & "function mCalcNumeric(_value)")
        rstrText.AppendLine(ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "if (typeof _value == 'undefined') ")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return 0;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}else if(_value == null){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return 0;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}else if(_value == """"){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return 0;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}else{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "var strRet = _value;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "while( strRet.toString().indexOf(""'"") != -1)")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "strRet = strRet.toString().replace(""'"", """");")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "while( strRet.toString().indexOf("","") != -1)")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "strRet = strRet.toString().replace("","", """");")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "try{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return parseFloat(strRet);")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}catch(e){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return 0;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & "}")

        ' mCalcAllNumericCheck: false as soon as any named element is missing or has an empty
        ' value, true otherwise, including for an empty list. Used for divisors.
        rstrText.AppendLine(ADV_STR_TAB & "function mCalcAllNumericCheck(_avalue)")
        rstrText.AppendLine(ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "for (var intCnt = 0; intCnt < _avalue.length; intCnt++)")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "if (typeof frmFormData.elements(_avalue[intCnt]) == 'undefined') ")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return false;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}else if(frmFormData.elements(_avalue[intCnt]) == null){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return false;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}else if(frmFormData.elements(_avalue[intCnt]).value == """"){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return false;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "return true;")
        rstrText.AppendLine(ADV_STR_TAB & "}")

        ' mCalcNumericCheck: true as soon as one named element exists with a non-empty value.
        ' Missing elements are skipped, and false is returned when none qualifies or the list is
        ' empty.
        rstrText.AppendLine(ADV_STR_TAB & "function mCalcNumericCheck(_avalue)")
        rstrText.AppendLine(ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "for (var intCnt = 0; intCnt < _avalue.length; intCnt++)")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "if (typeof frmFormData.elements(_avalue[intCnt]) == 'undefined') ")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}else if(frmFormData.elements(_avalue[intCnt]) == null){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}else if(frmFormData.elements(_avalue[intCnt]).value != """"){")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "return true;")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "return false;")
        rstrText.AppendLine(ADV_STR_TAB & "}")
    End Sub
End Class
