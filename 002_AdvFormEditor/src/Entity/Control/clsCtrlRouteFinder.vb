' Defines a route-finder input control for the form editor. It renders a numeric text box with a
' display block and optional encoded prefix and suffix text, and it reports a float column type
' for its stored value. It also holds a comma flag, two target strings and a button caption, and
' it derives the button ID from the HTML control ID.
Imports AdvFormEditor.Logic.FormCtrl
Imports AdvFormEditor.Entity.Base


Namespace Entity.Control
<Serializable()> _
Partial Public Class clsCtrlRouteFinder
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
        ' The titled constructor creates a form controller, turns comma display on and sets the
        ' default button caption. The parameterless one leaves these as Nothing, False and
        ' Nothing.
        pobjFormController = New clsAdvFormControl()


        pstrTitle = vstrTitle

        _pblnComma = True
        pstrButton = "乗換"
    End Sub

#End Region

    Default Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String _
                                                                                , ByVal vblnPreview As Boolean _
                                                                                                          , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                                        , ByVal vintDetailLine As Integer?) As String
        Get


            Dim strOut As New System.Text.StringBuilder


            '2010/09/22 追加 START 駅すぱあととダンプス対応
            If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                ' Prefix and suffix are emitted only when non-empty, and both go through the
                ' mobile encoding helper.
                strOut.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
            End If
            '2010/09/22 追加 E N D 駅すぱあととダンプス対応

            strOut.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" runat=""server"" />", mGetHTMLControlID(venumBlockType, vintDetailLine), "input_num"))
            ' The input uses the input_num class and the wrapper uses disp_num, the same numeric
            ' pair the text box chooses for non-character genres. The wrapper ID is
            ' PREFIX_LABEL_ID plus the input ID.
            strOut.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_num"))
            ' The ASP.NET expression runs when the generated page renders and HTML-encodes the
            ' input's current Value into the display block.
            strOut.AppendLine(vstrTab & "	" & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
            strOut.AppendLine(vstrTab & "</div>")

            '2010/09/22 追加 START 駅すぱあととダンプス対応
            If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                strOut.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
            End If
            '2010/09/22 追加 E N D 駅すぱあととダンプス対応

            Return strOut.ToString

        End Get
    End Property

#Region "プロパティ"

    '2010/10/18 機能メニュー追加 START 印刷のレスポンスを軽くする
    ''' <summary>
    ''' 配列の時のIDを取得します
    ''' </summary>
    ''' <param name="venumBlockType"></param>
    ''' <param name="vintDetailLine"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property pstrButtonID(ByVal venumBlockType As clsDefinition.enumBlockType _
                                                          , ByVal vintDetailLine As Integer?) As String
        Get
            ' This ID has no empty-pstrID check: it always returns btn followed by the HTML
            ' control ID.
            Return "btn" & mGetHTMLControlID(venumBlockType, vintDetailLine)
        End Get
    End Property
    '2010/10/18 機能メニュー追加 E N D 印刷のレスポンスを軽くする

    Public Property pblnComma() As Boolean
        Get
            Return _pblnComma
        End Get
        Set(ByVal Value As Boolean)
            _pblnComma = Value
        End Set
    End Property

    Public Property pstrTargetFore() As String
        Get
            Return _pstrTargetFore
        End Get
        Set(ByVal Value As String)
            _pstrTargetFore = Value
        End Set
    End Property

    Public Property pstrTargetBack() As String
        Get
            Return _pstrTargetBack
        End Get
        Set(ByVal Value As String)
            _pstrTargetBack = Value
        End Set
    End Property


    Public Property pstrButton() As String
        Get
            Return _pstrButton
        End Get
        Set(ByVal Value As String)
            _pstrButton = Value
        End Set
    End Property

    Public Overrides ReadOnly Property penumColumnTypeName() As clsDefinition.ColumnType
        Get
            ' Always float, so the column type stays numeric whatever the comma flag is set to.
            Return clsDefinition.ColumnType.floatType
        End Get
    End Property
#End Region

#Region "メンバー変数"

    ''' <summary>
    ''' カンマあり・なし
    ''' </summary>
    ''' <remarks></remarks>
    Private _pblnComma As Boolean

    Private _pstrTargetFore As String

    Private _pstrTargetBack As String

    ''' <summary>
    ''' 乗換ボタン名称
    ''' </summary>
    Private _pstrButton As String

#End Region
    ''' <summary>
    ''' Returns an empty string, so this control adds no registration-info markup.
    ''' </summary>
    Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
        Get
            Dim strOut As New System.Text.StringBuilder

            Return strOut.ToString
        End Get
    End Property
End Class
End Namespace
