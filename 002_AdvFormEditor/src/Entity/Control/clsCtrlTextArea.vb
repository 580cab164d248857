' Defines a multi-line text input control for the form editor. It holds the maximum length, IME,
' row count and default text, and renders an ASP.NET server textarea together with a separate
' read-only display block.
Imports AdvFormEditor.Entity.Base

Namespace Entity.Control
<Serializable()> _
Partial Public Class clsCtrlTextArea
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

        ' The titled constructor sets 3 rows, a maximum of 1024 characters and IME on. The
        ' parameterless constructor leaves these fields at 0, False and Nothing.
        pstrTitle = vstrTitle

        _pintRow = 3
        _pintMaxLength = 1024
        _pblnIME = True

    End Sub

#End Region

    ''' <summary>
    ''' Returns an empty string, so the control adds nothing to the registration-info HTML.
    ''' </summary>
    Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
        Get
            Dim strOut As New System.Text.StringBuilder
            Return strOut.ToString
        End Get
    End Property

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
    Default Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, ByVal vblnPreview As Boolean _
                                                                                       , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                  , ByVal vintDetailLine As Integer?) As String
        Get
            ' pintRow goes straight into the rows attribute, so the default of 3 produces
            ' rows="3". The value is written with no range check.
            Dim strOut As New System.Text.StringBuilder

            '2010/12/06 取得件数の向上　追加　START
            '入力エリアと表示エリアを切り分ける
            strOut.AppendLine(vstrTab & String.Format("<textarea id=""{0}"" rows=""{1}"" runat=""server"" ></textarea>", mGetHTMLControlID(venumBlockType, vintDetailLine), pintRow.ToString))
            ' The display wrapper's ID is PREFIX_LABEL_ID plus the textarea ID, and its disp_str
            ' class matches the character display class the text box uses.
            strOut.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_str"))
            ' The ASP.NET expression is evaluated when the generated page renders and HTML-encodes
            ' the textarea's current Value.
            strOut.AppendLine(vstrTab & "	" & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
            strOut.AppendLine(vstrTab & "</div>")
            '2010/12/06 取得件数の向上　追加　E N D

            Return strOut.ToString
        End Get
    End Property

#Region "メンバー変数定義"
    ''' <summary>
    ''' 最大桁数
    ''' </summary>
    Private _pintMaxLength As Integer

    ''' <summary>
    ''' IME
    ''' </summary>
    Private _pblnIME As Boolean

    ''' <summary>
    ''' 行数
    ''' </summary>
    Private _pintRow As Integer

    ''' <summary>
    ''' デフォルト値
    ''' </summary>
    Private _pstrInitial As String

#End Region

#Region "プロパティ"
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
    ''' IME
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
    ''' 行数
    ''' </summary>
    Public Property pintRow() As Integer
        Get
            Return _pintRow
        End Get
        Set(ByVal Value As Integer)
            _pintRow = Value
        End Set
    End Property

    ''' <summary>
    ''' デフォルト値
    ''' </summary>
    Public Property pstrInitial() As String
        Get
            Return _pstrInitial
        End Get
        Set(ByVal Value As String)
            _pstrInitial = Value
        End Set
    End Property

#End Region

End Class
End Namespace
