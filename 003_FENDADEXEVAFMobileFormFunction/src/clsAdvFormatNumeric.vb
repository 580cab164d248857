' Formats numeric column values and builds their client-side checks. The behaviour splits on
' penumNumericType. For InputType (typed by the user), the code wires blur and focus handlers onto
' text boxes and emits required and byte-length checks. For CalculateType (filled in by script),
' it adds no handlers and emits checks on magnitude, Infinity and NaN instead. The generated
' JavaScript is not standalone. It expects the host page to define frmFormData, vintMode, strMeg,
' ctlError, the row index variables, and helpers such as mCheckNumber, mLenB, mGetFigureString and
' mCalcNumeric. Main versions address a single field by name; Detail versions address the row copy
' named ID_index.
Option Explicit On 

Imports system.web.UI.WebControls
Imports system.web.UI.HtmlControls
Imports system.web.UI
Imports System.Xml.Serialization
Imports FENDADEX.EV.AF.Form.Function

Public Class clsAdvFormatNumeric
    Inherits clsAdvFormatBase

    Private _penumNumericType As clsDefinition.enumNumericType
    Private _pintDecimal As Integer
    Private _pblnCommaEdit As Boolean
    Private _pintMaxLength As Integer

    ''' <summary>
    ''' The bounds are nullable, so Nothing means no bound. Only the second constructor sets them;
    ''' the first leaves both as Nothing.
    ''' </summary>
    Private _pintMinValue As Nullable(Of Double)
    Private _pintMaxValue As Nullable(Of Double)
    ''' <summary>
    ''' When True, mFormatChange turns a formatted result of exactly "0" into an empty string.
    ''' </summary>
    Private _pblnZeroClear As Boolean = False


    Public Sub New()
    End Sub

    ''' <summary>
    ''' This overload sets the inherited default-value object. The min/max overload below does not
    ''' set it and leaves the default as the base class has it.
    ''' </summary>
    Public Sub new(ByVal venumNumericType As clsDefinition.enumNumericType, ByVal vintMaxLength As Integer, ByVal vintDecimal As Integer, ByVal vblnCommaEdit As Boolean, ByVal vobjDefaultValue As clsAdvDefaultBase)
        _penumNumericType = venumNumericType
        _pintMaxLength = vintMaxLength
        _pintDecimal = vintDecimal
        _pblnCommaEdit = vblnCommaEdit
        pobjDefaultValue = vobjDefaultValue
    End Sub

    ''' <summary>
    ''' The Integer bounds widen to Double and are stored as non-Nothing nullable values.
    ''' </summary>
    Public Sub New(ByVal venumNumericType As clsDefinition.enumNumericType, ByVal vintMaxLength As Integer, ByVal vintDecimal As Integer, ByVal vblnCommaEdit As Boolean, ByVal vintMinValue As Integer, ByVal vintMaxValue As Integer)
        _penumNumericType = venumNumericType
        _pintMaxLength = vintMaxLength
        _pintDecimal = vintDecimal
        _pblnCommaEdit = vblnCommaEdit
        _pintMinValue = vintMinValue
        _pintMaxValue = vintMaxValue
    End Sub

    Public Property penumNumericType() As clsDefinition.enumNumericType
        Get
            Return _penumNumericType
        End Get
        Set(ByVal value As clsDefinition.enumNumericType)
            _penumNumericType = value
        End Set
    End Property

    Public Property pintDecimal() As Integer
        Get
            Return _pintDecimal
        End Get
        Set(ByVal value As Integer)
            _pintDecimal = value
        End Set
    End Property

    Public Property pblnCommaEdit() As Boolean
        Get
            Return _pblnCommaEdit
        End Get
        Set(ByVal value As Boolean)
            _pblnCommaEdit = value
        End Set
    End Property

    Public Property pintMaxLength() As Integer
        Get
            Return _pintMaxLength
        End Get
        Set(ByVal value As Integer)
            _pintMaxLength = value
        End Set
    End Property

    Public Property pintMinValue() As Nullable(Of Double)
        Get
            Return _pintMinValue
        End Get
        Set(ByVal value As Nullable(Of Double))
            _pintMinValue = value
        End Set
    End Property
    Public Property pintMaxValue() As Nullable(Of Double)
        Get
            Return _pintMaxValue
        End Get
        Set(ByVal value As Nullable(Of Double))
            _pintMaxValue = value
        End Set
    End Property
    Public Property pblnZeroClear() As Boolean
        Get
            Return _pblnZeroClear
        End Get
        Set(ByVal value As Boolean)
            _pblnZeroClear = value
        End Set
    End Property

    ''' <summary>
    ''' Converts stored text into display text. Empty or Nothing input returns "". Any other text
    ''' goes through CDbl, so non-numeric text throws InvalidCastException instead of returning.
    ''' </summary>
    Public Overrides Function mFormatChange(ByVal vstrTarget As String) As String
        If String.IsNullOrEmpty(vstrTarget) Then
            Return ""
        End If

        Dim vstrRet As String

        ' pintDecimal fixes the number of fraction digits. TriState.True keeps the leading zero
        ' (0.5 → "0.5"), TriState.False writes negatives with a minus sign rather than
        ' parentheses, and pblnCommaEdit decides digit grouping. For example, "1234.5" with 2
        ' decimals and grouping on gives "1,234.50" under a culture that uses comma and point.
        vstrRet = FormatNumber(CDbl(vstrTarget), Me.pintDecimal, TriState.True, TriState.False, Me.pblnCommaEdit)

        If Not Me.pblnZeroClear Then
            Return vstrRet
        End If

        ' The match is on the exact text "0", so it only fires when pintDecimal is 0. With 2
        ' decimals, zero formats as "0.00" and is returned unchanged.
        If vstrRet = "0" Then
            Return ""
        End If

        Return vstrRet

    End Function


    ''' <summary>
    ''' Adds client-side handlers only to editable controls whose runtime type name is exactly
    ''' HtmlInputText. Every other control type goes to the base implementation, while read-only
    ''' calls and Manual attribute mode do nothing here.
    ''' </summary>
    Public Overrides Sub mSetReadWriteState(ByRef robjControl As System.Web.UI.Control, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrDetailCountFormat As String, ByVal vintIndex As System.Nullable(Of Integer))

        If vblnIsReadOnly Then
            Return
        End If

        Select Case robjControl.GetType.Name

            Case "HtmlInputText"

                'phsを書き換えた場合の挙動をx20に合わせる場合
                If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
                    Return
                End If

                Dim objText = CType(robjControl, HtmlControls.HtmlInputText)

                Select Case Me.penumNumericType

                    Case clsDefinition.enumNumericType.InputType
                        ' For pintDecimal 2 and pintMaxLength 10, the handler text is
                        ' "mCheckNumber(true,2,10,true);".
                        clsMethod.mHTMLAttributeAdd(objText, "onblur", String.Format("mCheckNumber(true,{0},{1},true);", Me.pintDecimal, Me.pintMaxLength))

                        ' With grouping on, a second onblur piece reformats the value after the
                        ' check. The onfocus piece strips commas so that the user edits the bare
                        ' digits.
                        If Me.pblnCommaEdit Then
                            clsMethod.mHTMLAttributeAdd(objText, "onblur", String.Format("mFormatNumberElement({0});", Me.pintDecimal.ToString()))
                            clsMethod.mHTMLAttributeAdd(objText, "onfocus", "mGetRemoveElement(',');")
                        End If

                    ' Calculated values are written by script rather than typed, so no handlers
                    ' are attached.
                    Case clsDefinition.enumNumericType.CalculateType

                End Select

            Case Else

                MyBase.mSetReadWriteState(robjControl, vblnIsReadOnly, venumInputType, vstrDetailCountFormat, vintIndex)

        End Select

    End Sub

#Region "クライアントチェックスクリプト"


    ''' <summary>
    ''' Returns JavaScript statements that each set strMeg and ctlError and return false on the
    ''' first failure. The caller must supply vstrTab for indentation and at least one control ID;
    ''' only vastrCtrlName(0) is used. Read-only columns produce an empty string.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly Then
            Return ""
        End If

        Dim objResult As New System.Text.StringBuilder

        If Me.penumNumericType = clsDefinition.enumNumericType.InputType Then

            '必須チェック
            If venumInputType = clsDefinition.enumInputType.MustType Then

                ' The required-value test only runs when vintMode is 0, so in any other mode an
                ' empty field passes this check.
                objResult.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.{0}.value == """" )", vastrCtrlName(0)))
                objResult.AppendLine(vstrTab & "{")
                ' Line breaks are removed from the title so that the emitted JavaScript string
                ' literal stays on one line; a raw newline inside it would break the script.
                objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
                objResult.AppendLine(vstrTab & vbTab & "return false;")
                objResult.AppendLine(vstrTab & "}")

            End If

            '桁数チェック(入力値をチェック)
            objResult.AppendLine(vstrTab & String.Format("if (mLenB(mGetFigureString(frmFormData.{0}.value, 46, true)) > {1} )", vastrCtrlName(0), Me.pintMaxLength))
            ' The byte length is measured after mGetFigureString processes the value, not on the
            ' raw text. With pintMaxLength 10, the condition reads "... > 10".
            objResult.AppendLine(vstrTab & "{")
            objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}が長すぎます（最大長：{1}バイト）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), Me.pintMaxLength))
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

        Else

            '桁数チェック(文字列結合の結果をチェック)
            objResult.AppendLine(vstrTab & String.Format("if ( (mGetFigureString(frmFormData.{0}.value,46,true) > 99999999999999 || frmFormData.{0}.value == Infinity || frmFormData.{0}.value == -Infinity ))", vastrCtrlName(0), vastrCtrlName(0), vastrCtrlName(0)))
            ' The condition is true when the processed value exceeds 99999999999999 (fourteen
            ' nines) or equals positive or negative Infinity.
            objResult.AppendLine(vstrTab & "{")
            ' When no title is given, the message leaves out the quoted item name.
            If Not String.IsNullOrEmpty(vstrTitle) Then
                objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""計算結果「{0}」の値が大きすぎます（最大：99999999999999）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            Else
                objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""計算結果の値が大きすぎます（最大：99999999999999）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            End If
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

            'NaNチェック
            objResult.AppendLine(vstrTab & String.Format("if (frmFormData.{0}.value.toString() == ""NaN"")", vastrCtrlName(0)))
            ' This catches a calculated value whose text is "NaN", for example the result of
            ' arithmetic on non-numeric input.
            objResult.AppendLine(vstrTab & "{")
            If Not String.IsNullOrEmpty(vstrTitle) Then
                objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""計算結果「{0}」の値が不正です""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            Else
                objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""計算結果の値が不正です""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            End If
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

        End If

        Return objResult.ToString

    End Function

    ''' <summary>
    ''' Emits the same checks as mCreateClientCheckScriptMain for one detail row. Each field is
    ''' addressed as ID_ plus the script variable intIndex, so ID txtAmt at row 3 resolves to
    ''' txtAmt_3.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly Then
            Return ""
        End If

        Dim objResult As New System.Text.StringBuilder

        If Me.penumNumericType = clsDefinition.enumNumericType.InputType Then

            '必須チェック
            If venumInputType = clsDefinition.enumInputType.MustType Then
                objResult.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.elements(""{0}_"" + intIndex).value == """" )", vastrCtrlName(0)))
                objResult.AppendLine(vstrTab & "{")
                objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
                objResult.AppendLine(vstrTab & vbTab & "return false;")
                objResult.AppendLine(vstrTab & "}")

            End If

            '桁数チェック
            objResult.AppendLine(vstrTab & String.Format("if (mLenB(mGetFigureString(frmFormData.elements(""{0}_"" + intIndex).value,46,true)) > {1} )", vastrCtrlName(0), Me.pintMaxLength))
            ' As in the Main version, the byte length is taken after mGetFigureString, so the
            ' limit applies to the processed value.
            objResult.AppendLine(vstrTab & "{")
            objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}が長すぎます（最大長：{1}バイト）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), Me.pintMaxLength))
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

        Else

            '桁数チェック(文字列結合の結果をチェック)
            objResult.AppendLine(vstrTab & String.Format("if ((mGetFigureString(frmFormData.elements(""{0}_"" + intIndex).value,46,true) > 99999999999999 || frmFormData.elements(""{1}_"" + intIndex).value == Infinity || frmFormData.elements(""{2}_"" + intIndex).value == -Infinity ))", vastrCtrlName(0), vastrCtrlName(0), vastrCtrlName(0)))
            ' This Detail version has no empty-title branch, so the item name is always placed
            ' inside the message quotes.
            objResult.AppendLine(vstrTab & "{")
            objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""計算結果「{0}」の値が大きすぎます（最大：99999999999999）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

            'NaNチェック
            objResult.AppendLine(vstrTab & String.Format("if ( frmFormData.elements(""{0}_"" + intIndex).value.toString() == ""NaN"")", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & "{")
            ' Same NaN test as the Main version, applied to the row's element.
            objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""計算結果「{0}」の値が不正です""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

        End If

        Return objResult.ToString

    End Function

#End Region

#Region "詳細未入力チェック関数"

    ''' <summary>
    ''' Emits a snippet that returns true when the row's numeric field counts as filled in. Unlike
    ''' the check-script builders, it produces output regardless of vblnIsReadOnly. Only
    ''' HtmlInputText controls produce anything; other control types give an empty string.
    ''' </summary>
    Public Overrides Function mCreateDetailmBlankCheckFunctionName(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, ByVal venumInputType As clsDefinition.enumInputType, ByVal vblnNullInsert As Boolean) As String

        Dim objReturn As New System.Text.StringBuilder

        ' Without vblnNullInsert, a non-empty value counts as filled only if mCalcNumeric gives a
        ' different result for it than for the element's AdvDefaultValue property. So a row still
        ' holding its default, such as 0, counts as blank.
        If Not vblnNullInsert Then

            Select Case robjControl.GetType.Name
                Case "HtmlInputText"
                    ' This snippet reads the row index from vintIndex, not from the intIndex used
                    ' by the detail check scripts.
                    objReturn.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" && mCalcNumeric(frmFormData.elements(""{0}_"" + vintIndex).value) != mCalcNumeric(frmFormData.elements(""{1}_"" + vintIndex).{2}) )", vastrCtrlName(0), vastrCtrlName(0), "AdvDefaultValue"))
                    objReturn.AppendLine(vstrTab & "{")
                    objReturn.AppendLine(vstrTab & vbTab & "return true;")
                    objReturn.AppendLine(vstrTab & "}")
            End Select

        Else

            Select Case robjControl.GetType.Name
                Case "HtmlInputText"
                    ' With vblnNullInsert, any non-empty text counts as filled, even when it
                    ' equals the default.
                    objReturn.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" )", vastrCtrlName(0)))
                    objReturn.AppendLine(vstrTab & "{")
                    objReturn.AppendLine(vstrTab & vbTab & "return true;")
                    objReturn.AppendLine(vstrTab & "}")
            End Select

        End If

        Return objReturn.ToString

    End Function

#End Region

End Class
