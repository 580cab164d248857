' Generates the client-side JavaScript function that computes one form field from a list of
' operands, which are other HTML controls or fixed numbers, joined by arithmetic operators. The
' function then writes the formatted result into that field. RegistCalculateScript appends the
' function text to a shared StringBuilder under the name given by the base class's
' pstrFunctionName, so other generated code can call it. Operands are evaluated strictly left to
' right through nested parentheses. The assignment is guarded so the field is cleared when no
' input is filled or a divisor is empty. The mCalcNumeric and check helpers it calls are emitted
' by clsAdvCalculateBase.RegistCalculateScriptBase.
Imports System.Xml.Serialization
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Text
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.MobileConnector.Workflow

<Serializable()> _
Public Class clsAdvCalculateAccount
    Inherits clsAdvCalculateBase

    ''' <summary>
    ''' Operands in order; each item's penumCalcAccountType is the operator placed after its value,
    ''' so the last item normally carries EqualType. The XmlArrayItem attributes let the serializer
    ''' round-trip both concrete item types.
    ''' </summary>
    <XmlArrayItem(GetType(clsAdvCalcItemFixedValue)) _
        , XmlArrayItem(GetType(clsAdvCalcItemControl))> _
    Public Property paobjCalcItem As clsAdvCalcItemBase()

    ''' <summary>
    ''' Rebuilt on every read: the HTML IDs of the control operands, in operand order. It stays
    ''' Nothing when there are no items or none is a control, which makes RegistCalculateScript skip
    ''' its guard block.
    ''' </summary>
    Public Overrides ReadOnly Property pastrGetHTMLControlID As String()
        Get
            Dim aobjReturn As String() = Nothing
            Dim objControl As clsAdvCalcItemControl

            If Me.paobjCalcItem Is Nothing Then
                Return Nothing
            End If

            For Each objBase In Me.paobjCalcItem
                If objBase.penumGetItemType = clsDefinition.enumCalcItemType.HTMLControl Then
                    objControl = CType(objBase, clsAdvCalcItemControl)
                    clsMethod.mArrayAdd(Of String)(aobjReturn, objControl.pstrHTMLID)
                End If
            Next

            Return aobjReturn
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Rounding is fixed to RoundOff; vobjFormat must be a clsAdvFormatNumeric, because
    ''' RegistCalculateScript casts it.
    ''' </summary>
    Public Sub New(vstrHTMLID As String, vaobjCalcItem As clsAdvCalcItemBase(), vobjFormat As clsAdvFormatBase)
        MyBase.New()
        Me.pstrHTMLID = vstrHTMLID
        Me.paobjCalcItem = vaobjCalcItem
        Me.penumRoundType = clsDefinition.enumCalcRoundType.RoundOff
        Me.pobjFormatBase = vobjFormat
    End Sub

    ''' <summary>
    ''' スクリプトの登録を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RegistCalculateScript(ByRef rstrText As StringBuilder _
            , vastrCalculateExecute As String())
        Dim blnExec As Boolean
        Dim strStartTermIndex As String = ""
        Dim objNumericFormat As clsAdvFormatNumeric

        rstrText.AppendLine("")
        rstrText.AppendLine(ADV_STR_TAB & String.Format("function {0}()", Me.pstrFunctionName))
        rstrText.AppendLine(ADV_STR_TAB & "{")

        ' The guard is emitted only when at least one operand is a control; with only fixed values
        ' the assignment runs unconditionally.
        If Me.pastrGetHTMLControlID IsNot Nothing Then
            Dim blnDivideFlag As Boolean = False
            Dim lstrNotEmptyId As New List(Of String)

            ' Collects the control that directly follows each DivideType operator, that is each
            ' divisor; a fixed-value divisor is not collected.
            For Each objCalcItem As clsAdvCalcItemBase In Me.paobjCalcItem
                If blnDivideFlag Then
                    If objCalcItem.penumGetItemType = clsDefinition.enumCalcItemType.HTMLControl Then
                        Dim objCalcItemControl As clsAdvCalcItemControl
                        objCalcItemControl = DirectCast(objCalcItem, clsAdvCalcItemControl)
                        lstrNotEmptyId.Add(objCalcItemControl.pstrHTMLID)
                    End If
                    blnDivideFlag = False
                End If

                If objCalcItem.penumCalcAccountType = clsDefinition.enumCalcAccountType.DivideType Then
                    blnDivideFlag = True
                End If
            Next

            ' Indents the assignment one extra tab inside the if-block.
            strStartTermIndex = ADV_STR_TAB

            ' Emitted guard: at least one operand control must exist and be non-empty
            ' (mCalcNumericCheck), and every divisor control must exist and be non-empty
            ' (mCalcAllNumericCheck). For A / B this gives if (mCalcNumericCheck(new Array("A",
            ' "B")) == true && mCalcAllNumericCheck(new Array("B")) == true).
            rstrText.Append(ADV_STR_TAB & ADV_STR_TAB & String.Format("if (mCalcNumericCheck(new Array("""))
            rstrText.Append(String.Join(""", """, Me.pastrGetHTMLControlID))
            rstrText.Append(""")) == true")

            If lstrNotEmptyId.Count > 0 Then
                rstrText.Append(" && ")
                rstrText.Append("mCalcAllNumericCheck(new Array(""")
                rstrText.Append(String.Join(""", """, lstrNotEmptyId.ToArray))
                rstrText.Append(""")) == true")

            End If
            rstrText.Append(")")
            rstrText.AppendLine("")
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "{")

        End If
        rstrText.AppendLine("")
        rstrText.Append(ADV_STR_TAB & ADV_STR_TAB & strStartTermIndex & String.Format("frmFormData.{0}.value = mFormatNumber((", Me.pstrHTMLID))

        blnExec = False

        ' Opens Count-2 parentheses; with the one already in mFormatNumber((, there is one open
        ' parenthesis per operand after the first, and each such operand closes one. This forces
        ' left-to-right evaluation regardless of JavaScript precedence: items A(+), B(*), C(=)
        ' become mFormatNumber(((A + B ) * C ), ...), i.e. (A+B)*C. paobjCalcItem must be set from
        ' here on, as it is dereferenced without a check.
        If Me.paobjCalcItem.Count > 1 Then
            For intCalcItemCnt As Integer = 2 To Me.paobjCalcItem.Count - 1
                rstrText.Append("(")
            Next

        End If

        For Each objCalcItem In Me.paobjCalcItem
            Dim objCalcItemControl As clsAdvCalcItemControl
            Dim objCalcItemFixed As clsAdvCalcItemFixedValue

            'オブジェクト種類によりスクリプト分け
            Select Case objCalcItem.penumGetItemType
                Case clsDefinition.enumCalcItemType.HTMLControl
                    objCalcItemControl = CType(objCalcItem, clsAdvCalcItemControl)
                    rstrText.Append(String.Format("mCalcNumeric(frmFormData.{0}.value)", objCalcItemControl.pstrHTMLID))
                    ' The first operand closes nothing; each later one closes the parenthesis
                    ' opened for it.
                    If blnExec = False Then
                        blnExec = True
                    Else
                        rstrText.Append(" )")
                    End If

                Case clsDefinition.enumCalcItemType.FixedValue
                    objCalcItemFixed = CType(objCalcItem, clsAdvCalcItemFixedValue)
                    ' InvariantCulture keeps the decimal point a '.' so the literal is valid
                    ' JavaScript under any server culture.
                    rstrText.Append(objCalcItemFixed.pdblFixedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    If blnExec = False Then
                        blnExec = True
                    Else
                        rstrText.Append(" )")
                    End If
            End Select

            '加減乗除のスクリプト分け
            Select Case objCalcItem.penumCalcAccountType
                Case clsDefinition.enumCalcAccountType.AddType
                    rstrText.Append(" + ")
                Case clsDefinition.enumCalcAccountType.MinusType
                    rstrText.Append(" - ")
                Case clsDefinition.enumCalcAccountType.MultipleType
                    rstrText.Append(" * ")
                Case clsDefinition.enumCalcAccountType.DivideType
                    rstrText.Append(" / ")
                ' EqualType ends the expression; items after it are not emitted.
                Case clsDefinition.enumCalcAccountType.EqualType
                    Exit For
            End Select

        Next

        ' A single operand has no later operand to close the parenthesis from mFormatNumber((, so
        ' it is closed here.
        If Me.paobjCalcItem.Count = 1 Then
            rstrText.Append(" )")
        End If

        ' CType throws unless pobjFormatBase is a clsAdvFormatNumeric. Decimal places and the
        ' comma flag go to mFormatNumber, the Boolean lower-cased into a JavaScript literal, e.g.
        ' True becomes true.
        objNumericFormat = CType(Me.pobjFormatBase, clsAdvFormatNumeric)
        rstrText.Append(String.Format(", {0}, true, false, {1}, false, true);", objNumericFormat.pintDecimal, objNumericFormat.pblnCommaEdit.ToString.ToLower))
        rstrText.AppendLine("")

        If Me.pastrGetHTMLControlID IsNot Nothing Then
            ' Else branch: blank the target field when the guard fails.
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}else{")
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & strStartTermIndex & String.Format("frmFormData.{0}.value = """"", Me.pstrHTMLID))
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")

        End If

        'おまけの計算実行
        If vastrCalculateExecute IsNot Nothing Then
            ' Each extra name is called without arguments after this result is written, so
            ' calculations that read this field are refreshed in turn.
            For Each strCalcItem As String In vastrCalculateExecute
                rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & String.Format("{0}();", strCalcItem))
            Next
        End If
        rstrText.AppendLine(ADV_STR_TAB & "}")
    End Sub
End Class
