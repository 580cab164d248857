' Builds the text of a client-side JavaScript function that totals a column of numbered detail-row
' controls and writes one result to a summary control. The constructor fills the row-control
' prefix, the summary type, the output ID and the number format, and fixes rounding to round-down.
' RegistCalculateScript then appends the function named by the base class's pstrFunctionName to a
' shared StringBuilder, followed by calls to any functions the caller supplies.
' pstrDetailBlankCheckFunctionName and a clsAdvFormatNumeric format must be set before the script
' is generated.
Imports System.Text

''' <summary>
''' 集計計算定義
''' </summary>
<Serializable()> _
Public Class clsAdvCalculateSummary
    Inherits clsAdvCalculateBase

    ''' <summary>計算結果反映ターゲットHTMLコントロールID</summary>
    Public Property pstrTargetHTMLControlID As String = ""
    ''' <summary>集計種別 （デフォルト：合計）</summary>
    Public Property penumCalcSummaryType As clsDefinition.enumCalcSummaryType = clsDefinition.enumCalcSummaryType.SumType
    ''' <summary>集計計算時に使用する計算行空チェック関数名</summary>
    ''' <remarks>必須</remarks>
    Public Property pstrDetailBlankCheckFunctionName As String

    ''' <summary>HTMLコントロールIDを取得する</summary>
    ''' <value>対象となるHTMLコントロールID</value>
    ''' <returns>対象となるHTMLコントロールID</returns>
    Public Overrides ReadOnly Property pastrGetHTMLControlID() As String()
        Get
            ' Returns a one-element array holding the row-control prefix the script reads from,
            ' not the ID of the control the result is written to.
            Dim strResult(0) As String
            strResult(0) = pstrTargetHTMLControlID
            Return strResult
        End Get
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vstrHTMLID">計算結果を表示するHTMLコントロールID</param>
    ''' <param name="venumCalcSummaryType">集計種別</param>
    ''' <param name="vstrHTMLControlID">計算対象となるHTMLコントロールID</param>
    ''' <param name="vobjFormatBase">フォーマット</param>
    Public Sub New(ByVal vstrHTMLID As String, _
                   ByVal venumCalcSummaryType As clsDefinition.enumCalcSummaryType, _
                   ByVal vstrHTMLControlID As String, _
                   ByVal vobjFormatBase As clsAdvFormatBase)
        Me.pstrHTMLID = vstrHTMLID
        Me.penumCalcSummaryType = venumCalcSummaryType
        Me.pstrTargetHTMLControlID = vstrHTMLControlID
        ' Rounding is always set to round-down here; a caller can change penumRoundType before
        ' generating the script.
        Me.penumRoundType = clsDefinition.enumCalcRoundType.RoundDown
        Me.pobjFormatBase = vobjFormatBase
    End Sub

    ''' <summary>
    ''' JavaScript計算処理登録フィールドに計算処理スクリプトを記述する
    ''' </summary>
    ''' <param name="rstrText">記述対象となる計算処理登録フィールド</param>
    ''' <param name="vastrCalculateExecute">計算処理実行後に実行する処理メソッド名配列</param>
    Overrides Sub RegistCalculateScript(ByRef rstrText As System.Text.StringBuilder, ByVal vastrCalculateExecute() As String)
        rstrText.AppendLine("")
        rstrText.AppendLine(vbTab & String.Format("function {0}()", Me.pstrFunctionName))
        rstrText.AppendLine(vbTab & "{")
        ' blnExcute becomes true once any row passes the blank check, and later decides whether
        ' the result is written or the output is cleared.
        rstrText.AppendLine(vbTab & vbTab & "var blnExcute = false;")
        rstrText.AppendLine(vbTab & vbTab & "var intCalcRet = 0;")

        ' Only Average needs a row count, and only Min and Max need a first-row flag.
        If Me.penumCalcSummaryType = clsDefinition.enumCalcSummaryType.Average Then
            rstrText.AppendLine(vbTab & vbTab & "var intCounter = 0;")
        ElseIf Me.penumCalcSummaryType = clsDefinition.enumCalcSummaryType.MinType OrElse Me.penumCalcSummaryType = clsDefinition.enumCalcSummaryType.MaxType Then
            ' Min and Max use this flag so the first counted row sets the starting value, rather
            ' than the initial 0.
            rstrText.AppendLine(vbTab & vbTab & "var blnMinInitialAdd = false;")
        End If

        ' Rows are numbered from 1, and at most 200 are scanned; for example, if only Amount_1 to
        ' Amount_3 exist, the loop stops at index 4.
        rstrText.AppendLine(vbTab & vbTab & "for (var intIndex = 1; intIndex <= 200; intIndex++)")
        rstrText.AppendLine(vbTab & vbTab & "{")
        ' The emitted script stops at the first missing row element, whether it is undefined or
        ' null.
        rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("if (typeof frmFormData.elements(""{0}_"" + intIndex) == 'undefined') break;", Me.pstrTargetHTMLControlID))
        rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("if (frmFormData.elements(""{0}_"" + intIndex) == null) break;", Me.pstrTargetHTMLControlID))
        ' The blank-check function is called with true and the row index, and only rows for which
        ' it returns true are counted.
        rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("if ({0}(true, intIndex) == true)", Me.pstrDetailBlankCheckFunctionName))
        rstrText.AppendLine(vbTab & vbTab & vbTab & "{")
        rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & "blnExcute = true;")

        Select Case Me.penumCalcSummaryType
            Case clsDefinition.enumCalcSummaryType.MaxType
                ' For Max, values 5, -2 and 8 give 5, then 5, then 8; values -3 and -7 give -3,
                ' which a start of 0 would have hidden.
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & String.Format("if (blnMinInitialAdd == false || mCalcNumeric(frmFormData.elements(""{0}_"" + intIndex).value) > intCalcRet) intCalcRet = mCalcNumeric(frmFormData.elements(""{1}_"" + intIndex).value);", Me.pstrTargetHTMLControlID, Me.pstrTargetHTMLControlID))
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & "blnMinInitialAdd = true;")
            Case clsDefinition.enumCalcSummaryType.MinType
                ' For Min, the first counted row seeds the result, so the comparison that follows
                ' has no effect on that row.
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & "if (blnMinInitialAdd == false)")
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & "{")
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & "blnMinInitialAdd = true;")
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & vbTab & String.Format("intCalcRet = mCalcNumeric(frmFormData.elements(""{0}_"" + intIndex).value);", Me.pstrTargetHTMLControlID))
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & "}")
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & String.Format("if (mCalcNumeric(frmFormData.elements(""{0}_"" + intIndex).value) < intCalcRet) intCalcRet = mCalcNumeric(frmFormData.elements(""{1}_"" + intIndex).value);", Me.pstrTargetHTMLControlID, Me.pstrTargetHTMLControlID))
            Case clsDefinition.enumCalcSummaryType.SumType
                ' For Sum, each counted row's value is added to a starting value of 0.
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & String.Format("intCalcRet += mCalcNumeric(frmFormData.elements(""{0}_"" + intIndex).value);", Me.pstrTargetHTMLControlID))
            Case clsDefinition.enumCalcSummaryType.Average
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & String.Format("intCalcRet += mCalcNumeric(frmFormData.elements(""{0}_"" + intIndex).value);", Me.pstrTargetHTMLControlID))
                ' For Average, the sum and the row count are kept separately and divided after the
                ' loop.
                rstrText.AppendLine(vbTab & vbTab & vbTab & vbTab & "intCounter ++;")
        End Select

        rstrText.AppendLine(vbTab & vbTab & vbTab & "}")
        rstrText.AppendLine(vbTab & vbTab & "}")

        If Me.penumCalcSummaryType = clsDefinition.enumCalcSummaryType.Average Then
            ' Rows holding 10, 20 and 30 give 60 / 3 = 20; with no counted rows the division is 0
            ' / 0, but that value is never written because blnExcute stays false.
            rstrText.AppendLine(vbTab & vbTab & "intCalcRet = intCalcRet / intCounter;")
        End If

        rstrText.AppendLine(vbTab & vbTab & "if (blnExcute == true)")
        rstrText.AppendLine(vbTab & vbTab & "{")

        ' CType requires pobjFormatBase to be a clsAdvFormatNumeric; its decimal count and comma
        ' flag drive the rounding and formatting below.
        Dim objFormatNumeric As clsAdvFormatNumeric = CType(Me.pobjFormatBase, clsAdvFormatNumeric)
        '丸め処理
        Select Case Me.penumRoundType
            Case clsDefinition.enumCalcRoundType.RoundDown
                '計算結果が小数点を含む場合は切り捨て
                rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("intCalcRet = mAdvRoundDown(intCalcRet, {0} + 1);", objFormatNumeric.pintDecimal.ToString()))
            Case clsDefinition.enumCalcRoundType.RoundOff
                '計算結果が小数点を含む場合は四捨五入
                rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("intCalcRet = mAdvRound(intCalcRet, {0} + 1);", objFormatNumeric.pintDecimal.ToString()))
        End Select

        If objFormatNumeric.pblnCommaEdit = True Then
            ' Comma formatting runs after rounding, using the same decimal count.
            rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("intCalcRet = mFormatNumber(intCalcRet, {0}, -1, 0, -1, null, true);", objFormatNumeric.pintDecimal.ToString()))
        End If

        ' The result goes to pstrHTMLID, the summary control, not to the row prefix.
        rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("frmFormData.elements(""{0}"").value = intCalcRet;", Me.pstrHTMLID))
        rstrText.AppendLine(vbTab & vbTab & "}else{")
        ' When no row was counted, the summary control is emptied instead of showing 0.
        rstrText.AppendLine(vbTab & vbTab & vbTab & String.Format("frmFormData.elements(""{0}"").value = """";", Me.pstrHTMLID))
        rstrText.AppendLine(vbTab & vbTab & "}")
        Dim strExecuteFunctionName As String

        ' The follow-up functions are called in array order, after the summary control is set, and
        ' only when the array is not Nothing.
        If vastrCalculateExecute Is Nothing = False Then
            For Each strExecuteFunctionName In vastrCalculateExecute
                rstrText.AppendLine(vbTab & vbTab & String.Format("{0}();", strExecuteFunctionName))
            Next
        End If

        rstrText.AppendLine(vbTab & "}")

    End Sub
End Class
