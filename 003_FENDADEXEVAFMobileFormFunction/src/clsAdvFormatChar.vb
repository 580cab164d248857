' Formats free-text input fields. It holds a maximum byte length, a two-byte flag and a set of
' suppressed characters. It attaches an onblur check to HtmlInputText and HtmlTextArea controls
' and builds client-side JavaScript validation fragments, one for main-form controls and one for
' indexed detail rows. The fragments refer to frmFormData, vintMode, strMeg, ctlError, intIndex,
' mLenB and mInStr, so the script they are placed in must supply those names.
Imports System.Web.UI.HtmlControls
Imports FENDADEX.EV.AF.Mobile.Form.Constant.clsConstValue


Public Class clsAdvFormatChar
    Inherits clsAdvFormatBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores all three text settings and the default value object, which is held in the base
    ''' class's pobjDefaultValue.
    ''' </summary>
    Public Sub New(ByVal vintMaxLength As Integer, ByVal vblnTwoByteCharacter As Boolean, ByVal vachrSuppression() As Char, ByVal vobjDefaultValue As clsAdvDefaultBase)

        pintMaxLength = vintMaxLength
        pblnTwoByteCharacter = vblnTwoByteCharacter
        pchrSuppression = vachrSuppression

        pobjDefaultValue = vobjDefaultValue

    End Sub

    ''' <summary>
    ''' Limit in bytes, as counted by the client's mLenB. It is written into both the onblur handler
    ''' and the length check. For example, 20 yields "mLenB(...) &gt; 20".
    ''' </summary>
    Public Property pintMaxLength() As Integer
        Get
            Return _pintMaxLength
        End Get
        Set(ByVal value As Integer)
            _pintMaxLength = value
        End Set
    End Property
    Private _pintMaxLength As Integer

    ''' <summary>
    ''' Written as a JavaScript literal: ToString gives "True" or "False", and ToLower turns that
    ''' into "true" or "false".
    ''' </summary>
    Public Property pblnTwoByteCharacter() As Boolean
        Get
            Return _pblnTwoByteCharacter
        End Get
        Set(ByVal value As Boolean)
            _pblnTwoByteCharacter = value
        End Set
    End Property
    Private _pblnTwoByteCharacter As Boolean

    ''' <summary>
    ''' Characters refused in the field. Nothing skips the suppression checks entirely. Each
    ''' character produces its own if-block in the generated script.
    ''' </summary>
    Public Property pchrSuppression() As Char()
        Get
            Return _pachrSuppression
        End Get
        Set(ByVal value As Char())
            _pachrSuppression = value
        End Set
    End Property
    Private _pachrSuppression As Char()

    Public Overrides Sub mSetReadWriteState(ByRef robjControl As Web.UI.Control, _
                            ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrDetailCountFormat As String, ByVal vintIndex As Nullable(Of Integer))

        ' Read-only controls get no onblur handler, and the base class is not called for them
        ' either.
        If vblnIsReadOnly = True Then

            Exit Sub

        End If

        Dim objText As HtmlInputText
        Dim objTextArea As HtmlTextArea

        'HTML生成文字入力フォーマット（入力チェック）
        Select Case robjControl.GetType.Name
            ' Matching is on the short type name only, so a control whose runtime type merely
            ' derives from HtmlInputText has a different Name and falls to Case Else.
            Case GetType(HtmlInputText).Name

                ' In Manual attribute mode the control is left untouched and the base class is not
                ' consulted.
                If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
                    Exit Sub
                End If

                'キャストして設定し直す
                objText = CType(robjControl, HtmlInputText)

                ' With the flag True and a limit of 40, the attribute becomes "mCheckString(true,
                ' true, 40);".
                clsMethod.mHTMLAttributeAdd(objText, _
                                "onblur", _
                                String.Format("mCheckString(true, {0}, {1});", _
                                    Me.pblnTwoByteCharacter.ToString.ToLower , Me.pintMaxLength.ToString))

            Case GetType(HtmlTextArea).Name

                If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
                    Exit Sub
                End If

                objTextArea = CType(robjControl, HtmlTextArea)

                clsMethod.mHTMLAttributeAdd(objTextArea, _
                                "onblur", _
                                String.Format("mCheckString(true, {0}, {1});", _
                                    Me.pblnTwoByteCharacter.ToString.ToLower, Me.pintMaxLength.ToString))

        ' Any other control type gets the base class's handling.
        Case Else
                MyBase.mSetReadWriteState(robjControl, vblnIsReadOnly, venumInputType, vstrDetailCountFormat, vintIndex)
        End Select


    End Sub

    ''' <summary>
    ''' Emits if-blocks in a fixed order: required, then byte length, then each suppressed
    ''' character. On a failure, each block sets strMeg and ctlError and returns false, so only the
    ''' first failing check reports. Only vastrCtrlName(0) is used, addressed as
    ''' frmFormData.&lt;name&gt;.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then

            Return ""

        End If

        Dim sb As New System.Text.StringBuilder

        '必須チェック
        If venumInputType = clsDefinition.enumInputType.MustType Then

            ' The required test is gated on vintMode == 0, while the length and suppression tests
            ' run in every mode.
            sb.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.{0}.value == """" )", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & "{")
            ' Line breaks are stripped from the title so the emitted JavaScript string literal
            ' stays on one line.
            sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & vbTab & "return false;")
            sb.AppendLine(vstrTab & "}")

        End If

        '最大文字列チェック

        sb.AppendLine(vstrTab & String.Format("if (mLenB(frmFormData.{0}.value) > {1} )", vastrCtrlName(0), pintMaxLength))
        sb.AppendLine(vstrTab & "{")
        sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}が長すぎます（最大長：{1}バイト）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), pintMaxLength))
        sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
        sb.AppendLine(vstrTab & vbTab & "return false;")
        sb.AppendLine(vstrTab & "}")

        '抑制文字列チェック
        If pchrSuppression IsNot Nothing Then

            For Each chrSuppression As Char In pchrSuppression

                ' Backslashes are doubled before quotes are escaped. In the other order, the
                ' backslash added for a quote would itself be doubled. A '"' becomes \" and a '\'
                ' becomes \\.
                sb.AppendLine(vstrTab & String.Format("if (mInStr(frmFormData.{0}.value, ""{1}"") > 0 )", vastrCtrlName(0), chrSuppression.ToString.Replace("\", "\\").Replace("""", "\""")))
                sb.AppendLine(vstrTab & "{")
                sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}に（{1}）が含まれています""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), chrSuppression.ToString.Replace("\", "\\").Replace("""", "\""")))
                sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
                sb.AppendLine(vstrTab & vbTab & "return false;")
                sb.AppendLine(vstrTab & "}")

            Next chrSuppression

        End If

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Same checks as the main variant, but the element is looked up at run time as "&lt;name&gt;_"
    ''' + intIndex. For example, "txtName" with intIndex 3 gives "txtName_3".
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then

            Return ""

        End If

        Dim sb As New System.Text.StringBuilder

        '必須チェック
        If venumInputType = clsDefinition.enumInputType.MustType Then

            sb.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.elements(""{0}_"" + intIndex).value == """" )", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & "{")
            sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex)", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & vbTab & "return false;")
            sb.AppendLine(vstrTab & "}")

        End If

        '最大文字列チェック

        sb.AppendLine(vstrTab & String.Format("if (mLenB(frmFormData.elements(""{0}_"" + intIndex).value) > {1} )", vastrCtrlName(0), pintMaxLength))
        sb.AppendLine(vstrTab & "{")
        sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}が長すぎます（最大長：{1}バイト）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), pintMaxLength))
        sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
        sb.AppendLine(vstrTab & vbTab & "return false;")
        sb.AppendLine(vstrTab & "}")

        '抑制文字列チェック
        If pchrSuppression IsNot Nothing Then

            For Each chrSuppression As Char In pchrSuppression

                sb.AppendLine(vstrTab & String.Format("if (mInStr(frmFormData.elements(""{0}_"" + intIndex).value, ""{1}"") > 0 )", vastrCtrlName(0), chrSuppression.ToString.Replace("\", "\\").Replace("""", "\""")))
                sb.AppendLine(vstrTab & "{")
                sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}に（{1}）が含まれています""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), chrSuppression.ToString.Replace("\", "\\").Replace("""", "\""")))
                sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
                sb.AppendLine(vstrTab & vbTab & "return false;")
                sb.AppendLine(vstrTab & "}")

            Next chrSuppression

        End If

        Return sb.ToString

    End Function

End Class
