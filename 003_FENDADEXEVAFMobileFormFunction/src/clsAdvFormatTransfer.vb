' Defines the format for a screen-transfer button column. It stores the button's ID and its
' two-language caption, and it sets an empty fixed default when built with arguments. Its editable
' text inputs get a numeric blur check with zero decimals and a fixed limit of 13. The two script
' builders emit a required check and a byte-length check; one targets a single field, the other a
' detail row addressed as ID_ plus intIndex.
Imports System.Web.UI
Imports FENDADEX.EV.AF.Form.Function

''' <summary>
''' 画面遷移ボタン用フォーマットクラス
''' </summary>
<Serializable()> _
Public Class clsAdvFormatTransfer
    Inherits clsAdvFormatBase

    Private _pstrButtonID As String
    ''' <summary>
    ''' The caption is held as a clsAdvTitleResource, so its language selection and fallback follow
    ''' that class's mSetTitle.
    ''' </summary>
    Private _pobjButtonDisplay As clsAdvTitleResource

    Public Sub New()
    End Sub

    Public Sub New(ByVal vstrButtonID As String, ByVal vobjButtonDisplay As clsAdvTitleResource)
        _pstrButtonID = vstrButtonID
        _pobjButtonDisplay = vobjButtonDisplay

        ' Only this constructor sets the default to an empty fixed value. The parameterless one,
        ' which XmlSerializer needs, leaves pobjDefaultValue as the base class sets it.
        pobjDefaultValue = New clsAdvDefaultFixedValue("")

    End Sub

    Public Property pstrButtonID() As String
        Get
            Return _pstrButtonID
        End Get
        Set(ByVal value As String)
            _pstrButtonID = value
        End Set
    End Property

    Public Property pobjButtonDisplay() As clsAdvTitleResource
        Get
            Return _pobjButtonDisplay
        End Get
        Set(ByVal value As clsAdvTitleResource)
            _pobjButtonDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' This value is fixed rather than stored, and XmlIgnore keeps it out of serialized XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property pintMaxLength() As Integer
        Get
            Return 13
        End Get
    End Property

    ''' <summary>
    ''' Applies to editable controls whose runtime type name is exactly HtmlInputText, and does
    ''' nothing there in Manual attribute mode. Every other control type goes to the base
    ''' implementation.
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
                ' Unlike the numeric format, this calls Attributes.Add directly rather than
                ' clsMethod.mHTMLAttributeAdd. The emitted handler is
                ' "mCheckNumber(true,0,13,true);": no fraction digits and a limit of 13.
                objText.Attributes.Add("onblur", String.Format("mCheckNumber(true,0,{0},true);", Me.pintMaxLength))

            Case Else
                MyBase.mSetReadWriteState(robjControl, vblnIsReadOnly, venumInputType, vstrDetailCountFormat, vintIndex)
        End Select


    End Sub


#Region "クライアントチェックスクリプト"

    ''' <summary>
    ''' 単項目入力チェックスクリプト生成
    ''' </summary>
    ''' <param name="vstrTab">スクリプト毎で記述する数字のインデント文字列</param>
    ''' <param name="vastrCtrlName">対象とするコントロールIDの配列</param>
    ''' <param name="vstrTitle">項目名</param>
    ''' <param name="vblnIsReadOnly">読取専用か判定する値</param>
    ''' <param name="robjControl">対象のHTMLコントロール</param>
    ''' <param name="venumInputType">入力タイプ</param>
    ''' <returns>単項目入力チェックスクリプト</returns>
    Public Overrides Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        ' Read-only columns get no checks. Otherwise only vastrCtrlName(0) is used.
        If vblnIsReadOnly Then
            Return ""
        End If


        Dim objResult As New System.Text.StringBuilder

        '必須チェック
        If venumInputType = clsDefinition.enumInputType.MustType Then

            objResult.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.{0}.value == """" )", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & "{")
            objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

        End If

        '桁数チェック
        objResult.AppendLine(vstrTab & String.Format("if (mLenB(frmFormData.{0}.value) > {1} )", vastrCtrlName(0), Me.pintMaxLength))
        ' The raw value is measured with mLenB, with nothing stripped first as in the numeric
        ' format. Every character the user typed therefore counts toward the 13-byte limit.
        objResult.AppendLine(vstrTab & "{")
        objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}が長すぎます（最大長：{1}バイト）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), Me.pintMaxLength))
        objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
        objResult.AppendLine(vstrTab & vbTab & "return false;")
        objResult.AppendLine(vstrTab & "}")

        Return objResult.ToString

    End Function


    ''' <summary>
    ''' 明細入力チェックスクリプト生成
    ''' </summary>
    ''' <param name="vstrTab">スクリプト毎で記述する数字のインデント文字列</param>
    ''' <param name="vastrCtrlName">対象とするコントロールIDの配列</param>
    ''' <param name="vstrTitle">項目名</param>
    ''' <param name="vblnIsReadOnly">読取専用か判定する値</param>
    ''' <param name="robjControl">対象のHTMLコントロール</param>
    ''' <param name="venumInputType">入力タイプ</param>
    ''' <returns>明細入力チェックスクリプト</returns>
    ''' <remarks>数値型、テキストエリアは利用できません</remarks>
    Public Overrides Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        ' Works like the Main version, but each field is addressed as ID_ plus the script variable
        ' intIndex, so ID btnGo at row 2 becomes btnGo_2.
        If vblnIsReadOnly Then
            Return ""
        End If

        Dim objResult As New System.Text.StringBuilder

        ' As in the Main version, the empty test only runs when vintMode is 0.
        If venumInputType = clsDefinition.enumInputType.MustType Then
            objResult.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.elements(""{0}_"" + intIndex).value == """" )", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & "{")
            objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
            objResult.AppendLine(vstrTab & vbTab & "return false;")
            objResult.AppendLine(vstrTab & "}")

        End If

        ' The row's raw value is measured against the fixed 13-byte limit, and the failing element
        ' is reported through ctlError.
        objResult.AppendLine(vstrTab & String.Format("if (mLenB(frmFormData.elements(""{0}_"" + intIndex).value) > {1} )", vastrCtrlName(0), Me.pintMaxLength))
        objResult.AppendLine(vstrTab & "{")
        objResult.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}が長すぎます（最大長：{1}バイト）""", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""), Me.pintMaxLength))
        objResult.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
        objResult.AppendLine(vstrTab & vbTab & "return false;")
        objResult.AppendLine(vstrTab & "}")

        Return objResult.ToString

    End Function


#End Region

End Class
