' Generates the per-row version of the field calculation for detail lines, whose controls are
' named with "_" plus the row number. The generated function takes an optional row index. Called
' from an event, it reads the index from the source element's ID. Called with an index, it returns
' false when that row's target field does not exist. RegistCalculateLoadScript relies on that
' false to stop a loop that calculates every row from 1 upward, then runs the non-subtotal
' follow-up functions once. The guard and expression are built as in clsAdvCalculateAccount, with
' each ID suffixed by the row index.
Imports System.Xml.Serialization
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Text
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.MobileConnector.Workflow

''' <summary>
''' 明細内の計算
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class clsAdvCalculateSubtotal
    Inherits clsAdvCalculateBase

    ''' <summary>
    ''' Operands in order; each item's operator follows its value, and EqualType ends the
    ''' expression. IDs here are base names without the row suffix.
    ''' </summary>
    <XmlArrayItem(GetType(clsAdvCalcItemFixedValue)) _
        , XmlArrayItem(GetType(clsAdvCalcItemControl))> _
    Public Property paobjCalcItem As clsAdvCalcItemBase()

    ''' <summary>
    ''' Rebuilt on each read; Nothing when there are no items or no control operands, which drops
    ''' the guard block.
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
    ''' vobjFormat must be a clsAdvFormatNumeric, since RegistCalculateScript casts it.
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
        rstrText.AppendLine(ADV_STR_TAB & String.Format("function {0}(vstrIndex)", Me.pstrFunctionName))
        rstrText.AppendLine(ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & String.Format("var strIndex;"))
        ' No index means the call came from an event on a row control; the part of its ID after
        ' the last "_" is the row, e.g. txtQty_3 gives "3".
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & String.Format("if( vstrIndex == null)"))
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & String.Format("strIndex = window.event.srcElement.id.substring(window.event.srcElement.id.lastIndexOf(""_"") + 1);"))
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}else{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & String.Format("strIndex = vstrIndex;"))
        ' With an explicit index, a missing target element ends the call with false; the load loop
        ' uses this to find the last row.
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & String.Format("if(frmFormData.elements(""{0}_"" + strIndex) == null) return false;", Me.pstrHTMLID))
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")

        If Me.pastrGetHTMLControlID IsNot Nothing Then
            Dim blnDivideFlag As Boolean = False
            Dim lstrNotEmptyId As New List(Of String)

            ' Collects the control directly after each DivideType operator, each divisor, so the
            ' guard can require it to be filled.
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

            ' Extra tab indentation for statements inside the guard block.
            strStartTermIndex = ADV_STR_TAB

            ' Each base ID becomes a JavaScript concatenation with the row: qty and price give new
            ' Array("qty_" + strIndex ,"price_" + strIndex). The guard needs one filled operand
            ' and every divisor filled.
            rstrText.Append(ADV_STR_TAB & ADV_STR_TAB & String.Format("if (mCalcNumericCheck(new Array("""))
            rstrText.Append(String.Join("_"" + strIndex ,""", Me.pastrGetHTMLControlID))
            rstrText.Append("_"" + strIndex")
            rstrText.Append(")) == true")

            If lstrNotEmptyId.Count > 0 Then
                rstrText.Append(" && ")
                rstrText.Append("mCalcAllNumericCheck(new Array(""")
                rstrText.Append(String.Join("_"" + strIndex ,""", lstrNotEmptyId.ToArray))
                rstrText.Append("_"" + strIndex")
                rstrText.Append(")) == true")

            End If
            rstrText.Append(")")
            rstrText.AppendLine("")
            rstrText.Append(ADV_STR_TAB & ADV_STR_TAB & "{")

        End If
        rstrText.AppendLine("")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & strStartTermIndex & String.Format("var strName = ""{0}_"" + strIndex;", Me.pstrHTMLID))
        rstrText.Append(ADV_STR_TAB & ADV_STR_TAB & strStartTermIndex & String.Format("frmFormData.elements(strName).value = mFormatNumber(("))

        blnExec = False

        ' One open parenthesis per operand after the first (Count-2 here plus one in
        ' mFormatNumber(( ), each closed by the next operand. Evaluation therefore runs strictly
        ' left to right: A(+), B(*), C(=) give ((A + B ) * C ). paobjCalcItem must be set from
        ' here, as it is dereferenced unchecked.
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
                    rstrText.Append(String.Format("mCalcNumeric(frmFormData.elements(""{0}_"" + strIndex).value)", objCalcItemControl.pstrHTMLID))
                    If blnExec = False Then
                        blnExec = True
                    Else
                        rstrText.Append(" )")
                    End If

                Case clsDefinition.enumCalcItemType.FixedValue
                    objCalcItemFixed = CType(objCalcItem, clsAdvCalcItemFixedValue)
                    ' InvariantCulture keeps a '.' decimal separator in the JavaScript literal.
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
                ' Items after EqualType are not emitted.
                Case clsDefinition.enumCalcAccountType.EqualType
                    Exit For
            End Select

        Next

        ' A single operand must close the parenthesis from mFormatNumber(( itself.
        If Me.paobjCalcItem.Count = 1 Then
            rstrText.Append(" )")
        End If

        ' CType throws unless pobjFormatBase is a clsAdvFormatNumeric; the comma flag is
        ' lower-cased into a JavaScript Boolean.
        objNumericFormat = CType(Me.pobjFormatBase, clsAdvFormatNumeric)
        rstrText.Append(String.Format(", {0}, true, false, {1}, false, true);", objNumericFormat.pintDecimal, objNumericFormat.pblnCommaEdit.ToString.ToLower))
        rstrText.AppendLine("")

        If Me.pastrGetHTMLControlID IsNot Nothing Then
            ' Guard failed: blank this row's target field.
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}else{")
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & strStartTermIndex & String.Format("frmFormData.elements(""{0}_"" + strIndex).value = """"", Me.pstrHTMLID))
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")

        End If

        'おまけの計算実行
        If vastrCalculateExecute IsNot Nothing Then
            ' Follow-up functions run only for event-driven calls; during loading, the load loop
            ' calls them itself for each row.
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "if (vstrIndex == null)")
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "{")
            For Each strCalcItem As String In vastrCalculateExecute
                rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & ADV_STR_TAB & String.Format("{0}();", strCalcItem))
            Next
            rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "}")
        End If

        ' true tells the load loop that the row existed and to continue.
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "return true;")
        rstrText.AppendLine(ADV_STR_TAB & "}")
    End Sub

    ''' <summary>
    ''' Emits inline load code, not a function: rows 1, 2, 3 and onward are calculated until the
    ''' function returns false for a missing row.
    ''' </summary>
    Public Overrides Sub RegistCalculateLoadScript(ByRef rstrText As StringBuilder, vastrCalculateExecute() As String)
        Dim lstrSummaryCalculateName As New List(Of String)
        rstrText.AppendLine(ADV_STR_TAB & "var loopFlag = true;")
        rstrText.AppendLine(ADV_STR_TAB & "var intCnt = 1;")
        rstrText.AppendLine(ADV_STR_TAB & "while (loopFlag == true)")
        rstrText.AppendLine(ADV_STR_TAB & "{")
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & String.Format("loopFlag = {0}(intCnt);", Me.pstrFunctionName))
        'おまけの計算実行
        If vastrCalculateExecute IsNot Nothing Then
            For Each strCalcItem As String In vastrCalculateExecute
                ' Names containing "Subtotal" are per-row functions and get the same row number
                ' inside the loop. Any other name, such as a summary, is deferred until every row
                ' is done. So mCalculatetxtAmtSubtotal runs for each row and
                ' mCalculatetxtSumSummary once afterward.
                If strCalcItem.IndexOf("Subtotal") <> -1 Then
                    rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & String.Format("{0}(intCnt);", strCalcItem))
                Else
                    lstrSummaryCalculateName.Add(strCalcItem)
                End If
            Next
        End If
        rstrText.AppendLine(ADV_STR_TAB & ADV_STR_TAB & "intCnt ++;")

        rstrText.AppendLine(ADV_STR_TAB & "}")
        ' Deferred calls run once, after all rows, so totals see every row's result.
        For Each strSummaryName In lstrSummaryCalculateName
            rstrText.AppendLine(ADV_STR_TAB & String.Format("{0}();", strSummaryName))
        Next
    End Sub

End Class
