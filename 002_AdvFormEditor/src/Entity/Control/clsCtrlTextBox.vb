' Defines the single-line text box control of the form editor, holding genre (character or
' number), length, character kind, IME, decimals, width, comma and default-value settings. Genre
' drives the rest: it picks the database column type, the CSS classes of the input and display
' elements, and whether the comma flag takes effect. The default value can come from an attached
' initial-value object, which then overrides the stored text.
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Control.[Property]
Imports AdvFormEditor.Logic.FormCtrl

Namespace Entity.Control
<Serializable()> _
Partial Public Class clsCtrlTextBox
    Inherits clsCtrlInputBase

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vstrTitle">ラベル名称</param>
    Public Sub New(ByVal vstrTitle As String)
        ' The titled constructor gives a character box of 30 characters with IME on, no decimals
        ' and no fixed width. The parameterless constructor leaves every field at its type
        ' default, including genre 0 and no initial text.
        pobjFormController = New clsAdvFormControl()

        pstrTitle = vstrTitle

        _pintMaxLength = 30
        _pshtCharKind = 2
        _pshtGenre = clsDefinition.enumTextBoxType.Character
        _pblnIME = True
        _pshtDecimal = clsDefinition.enumDecimal.no
        _pblnWidth = False
    End Sub

#End Region
    '2012/02/18 ADD START 小数部なしで全角半角指定が可能なように
    Public Overrides ReadOnly Property penumColumnTypeName() As clsDefinition.ColumnType
        Get
            ' Character maps to a varchar column and Number to float. Any other genre value falls
            ' through the Select, and the property returns the enum's default value.
            Select Case pshtGenre
                Case clsDefinition.enumTextBoxType.Character

                    Return clsDefinition.ColumnType.varcharType
                Case clsDefinition.enumTextBoxType.Number
                    Return clsDefinition.ColumnType.floatType
            End Select
        End Get
    End Property
    '2012/02/18 ADD E N D 小数部なしで全角半角指定が可能なように

    ''' <summary>
    ''' 印刷用HTMLレイアウト文字列取得（プロパティ）
    ''' </summary>
    ''' <param name="vstrTab">[IN]タブ文字列</param>
    ''' <param name="vblnPreview">[IN]プレビュー判定</param>
    '2010/10/18 機能メニュー追加 START 印刷のレスポンスを軽くする
    ''' <param name="venumBlockType">[IN]Master判定</param>
    ''' <param name="vintDetailLine">[IN]行指定</param>
    '2010/10/18 機能メニュー追加 E N D 印刷のレスポンスを軽くする
    ''' <value>印刷用HTMLレイアウト文字列</value>
    ''' <returns>印刷用HTMLレイアウト文字列</returns>
    ''' <remarks></remarks>
    Default Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String _
                                                                  , ByVal vblnPreview As Boolean _
                                                                                       , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                  , ByVal vintDetailLine As Integer?) As String
        Get
            Dim strOut As New System.Text.StringBuilder
            Dim strInputType As String
            Dim strDispType As String

            'プレフィックス・フォア
            If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                ' The prefix is encoded and written only when non-empty; the suffix below follows
                ' the same rule.
                strOut.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
            End If

            '文字／数値
            If pshtGenre = clsDefinition.enumTextBoxType.Character Then
                '文字入力EditBox、文字表示Div
                strInputType = "input_str"
                strDispType = "disp_str"
            Else
                '数値入力EditBox、数値表示Div
                strInputType = "input_num"
                ' Any genre other than Character, not only Number, gets the numeric classes.
                strDispType = "disp_num"
            End If
            ' The input keeps the full HTML control ID. The display wrapper (PREFIX_LABEL_ID plus
            ' that ID) and its render-time encoded copy of the Value therefore stay paired for
            ' each block type and detail line.
            strOut.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" runat=""server"" />", mGetHTMLControlID(venumBlockType, vintDetailLine), strInputType))
            strOut.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), strDispType))
            strOut.AppendLine(vstrTab & "	" & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
            strOut.AppendLine(vstrTab & "</div>")

            'プレフィックス・バック
            If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                strOut.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
            End If

            Return strOut.ToString
        End Get
    End Property

#Region "プロパティ"
    ''' <summary>
    ''' '文字／数値
    ''' </summary>
    Public Property pshtGenre() As Short
        Get
            Return _pshtGenre
        End Get
        Set(ByVal Value As Short)
            _pshtGenre = Value
        End Set
    End Property

    ''' <summary>
    ''' 最大桁数
    ''' </summary>
    Public Property pintMaxLength() As Integer
        Get
            Return _pintMaxLength
        End Get
        Set(ByVal Value As Integer)
            _pintMaxLength = Value
        End Set
    End Property

    ''' <summary>
    ''' 文字種
    ''' </summary>
    Public Property pshtCharKind() As Short
        Get
            Return _pshtCharKind
        End Get
        Set(ByVal Value As Short)
            _pshtCharKind = Value
        End Set
    End Property

    ''' <summary>
    ''' IME初期値
    ''' </summary>
    Public Property pblnIME() As Boolean
        Get
            Return _pblnIME
        End Get
        Set(ByVal Value As Boolean)
            _pblnIME = Value
        End Set
    End Property

    ''' <summary>
    ''' デフォルト値
    ''' </summary>
    Public Overloads Property pstrInitial() As String
        Get
            '2012/02/24 追加 START 初期値設定の場合　初期値を返す
            If Not _pobjApplyInitialValue Is Nothing Then
                ' While an initial-value object is attached, the getter returns that object's
                ' display text and ignores _pstrInitial. The setter still writes _pstrInitial, so
                ' a value set now is read back only after the object is set to Nothing.
                Return _pobjApplyInitialValue.pstrApplyInitialTypeDisplay
            End If
            '2012/02/24 追加 END
            Return _pstrInitial
        End Get
        Set(ByVal Value As String)
            _pstrInitial = Value
        End Set
    End Property

    ''' <summary>
    ''' 小数部桁数
    ''' </summary>
    Public Property pshtDecimal() As Short
        Get
            Return _pshtDecimal
        End Get
        Set(ByVal Value As Short)
            _pshtDecimal = Value
        End Set
    End Property


    ''' <summary>
    ''' 幅指定・固定
    ''' </summary>
    Public Property pblnWidth() As Boolean
        Get
            Return _pblnWidth
        End Get
        Set(ByVal Value As Boolean)
            _pblnWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' 幅[Pixel]
    ''' </summary>
    Public Property pintCtrlWidth() As Integer
        Get
            Return _pintCtrlWidth
        End Get
        Set(ByVal Value As Integer)
            _pintCtrlWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' カンマスチー
    ''' </summary>
    Public Property pblnComma() As Boolean
        Get
            ' The comma flag counts only for the Number genre: with genre Character and the flag
            ' set to True, the getter returns False. The setter stores the raw flag, so switching
            ' the genre back to Number restores the earlier choice.
            Return _pshtGenre = clsDefinition.enumTextBoxType.Number AndAlso _pblnComma
        End Get
        Set(ByVal Value As Boolean)
            _pblnComma = Value
        End Set
    End Property

    ''' <summary>
    ''' Optional initial-value rule. It is Nothing by default, and while it is Nothing pstrInitial
    ''' returns the stored text.
    ''' </summary>
    Public Property pobjApplyInitialValue() As clsTextBoxInitialValue
        Get
            Return _pobjApplyInitialValue
        End Get
        Set(ByVal Value As clsTextBoxInitialValue)
            _pobjApplyInitialValue = Value
        End Set
    End Property


#End Region

#Region "メンバー変数定義"
    ''' <summary>
    ''' カンマスチー
    ''' </summary>
    Private _pblnComma As Boolean = False

    ''' <summary>
    ''' Backing fields. For a titled control their defaults come from the constructor; among these
    ''' settings, only _pblnComma and the initial-value object have field initializers.
    ''' </summary>
    Private _pshtGenre As Short
    Private _pintMaxLength As Integer
    Private _pshtCharKind As Short
    Private _pblnIME As Boolean
    Private _pstrInitial As String
    Private _pshtDecimal As Short
    Private _pblnWidth As Boolean
    Private _pintCtrlWidth As Integer

    Private _pobjApplyInitialValue As clsTextBoxInitialValue = Nothing
#End Region

    ''' <summary>
    ''' Returns an empty string, so the text box adds no registration-info markup.
    ''' </summary>
    Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
        Get

            Dim strOut As New System.Text.StringBuilder

            Return strOut.ToString
        End Get
    End Property

End Class
End Namespace
