' Defines a reference control for the form editor that holds the settings for a button that opens
' another form: caption, guidance text, target form name and numbers, and the table index used at
' registration. Its layout, print, PDF and registration-info properties all return empty strings,
' so the control writes no markup of its own. What it supplies are IDs for the reference and clear
' buttons, derived from the HTML control ID.
Imports AdvFormEditor.Entity.Base

Namespace Entity.Control
<Serializable()> _
Partial Public Class clsCtrlReference
    Inherits clsCtrlInputBase

    Default Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String _
                                                                  , ByVal vblnPreview As Boolean _
                                                                                       , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                  , ByVal vintDetailLine As Integer?) As String
        Get
            Dim strOut As New System.Text.StringBuilder

            Return strOut.ToString
        End Get
    End Property

#Region "プロパティ"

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
            ' An empty pstrID gives an empty ID. Otherwise the shared button prefix is put in
            ' front of the full HTML control ID, which keeps the ID distinct for each block type
            ' and detail line.
            If String.IsNullOrEmpty(pstrID) Then
                Return ""
            End If
            Return PREFIX_BUTTON_ID & mGetHTMLControlID(venumBlockType, vintDetailLine)
        End Get
    End Property

    ''' <summary>
    ''' 配列の時のIDを取得します
    ''' </summary>
    ''' <param name="venumBlockType"></param>
    ''' <param name="vintDetailLine"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property pstrClearButtonID(ByVal venumBlockType As clsDefinition.enumBlockType, ByVal vintDetailLine As Integer?) As String
        Get
            If String.IsNullOrEmpty(pstrID) Then
                Return ""
            End If
            ' The clear-button ID is the literal cmdCLR followed by the full HTML control ID;
            ' unlike the master-reference control, no characters are removed.
            Return "cmdCLR" & mGetHTMLControlID(venumBlockType, vintDetailLine)
        End Get
    End Property

    ''' <summary>
    ''' 注釈
    ''' </summary>
    Public Property pstrGuaidance() As String
        Get
            Return _pstrGuaidance
        End Get
        Set(ByVal Value As String)
            _pstrGuaidance = Value
        End Set
    End Property

    ''' <summary>
    ''' ボタンの起動するフォーム定義番号
    ''' </summary>
    Public Property pshtForm() As Short
        Get
            ' A Short form number kept apart from pstrFormNo, which is a String. No shown code
            ' links the two, so changing one does not update the other.
            Return _pshtForm
        End Get
        Set(ByVal Value As Short)
            _pshtForm = Value
        End Set
    End Property

    ''' <summary>
    ''' 参照フォーム名
    ''' </summary>
    Public Property pstrFormName() As String
        Get
            Return _pstrFormName
        End Get
        Set(ByVal Value As String)
            _pstrFormName = Value
        End Set
    End Property

    ''' <summary>
    ''' 参照フォーム定義番号
    ''' </summary>
    Public Property pstrFormNo() As String
        Get
            ' Stored as text and defaults to an empty string, not 0 like pshtForm.
            Return _pstrFormNo
        End Get
        Set(ByVal Value As String)
            _pstrFormNo = Value
        End Set
    End Property


    ''' <summary>
    ''' 参照ボタンキャプション
    ''' </summary>
    Public Property pstrReferButton() As String
        Get
            ' Caption for the reference button; when nothing has been assigned, it holds the
            ' literal from its field initializer.
            Return _pstrReferButton
        End Get
        Set(ByVal Value As String)
            _pstrReferButton = Value
        End Set
    End Property
#End Region

#Region "メンバー変数"

    ''' <summary>
    ''' 注釈
    ''' </summary>
    Private _pstrGuaidance As String = ""

    ''' <summary>
    ''' ボタンの起動するフォーム定義番号
    ''' </summary>
    Private _pshtForm As Short = 0

    ''' <summary>
    ''' 参照フォーム名
    ''' </summary>
    Private _pstrFormName As String = ""

    ''' <summary>
    ''' 参照フォーム定義番号
    ''' </summary>
    Private _pstrFormNo As String = ""


    ''' <summary>
    ''' 参照ボタンキャプション
    ''' </summary>
    Private _pstrReferButton As String = "参照"

    ''' <summary>
    ''' 参照テーブルインデックス
    ''' データ登録時に定義上で何番目のテーブルに保存するかを指定する
    ''' </summary>
    Private _pintTableIndex As Integer = 0

#End Region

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

        ' Field initializers run for both constructors, so a control built here or with the
        ' parameterless constructor starts with empty strings, form 0, table index 0 and the
        ' default caption. This constructor only adds the title.
        pstrTitle = vstrTitle
    End Sub

#End Region

    ''' <summary>
    ''' '参照テーブルインデックスを設定します。
    ''' データ登録時に定義上で何番目のテーブルに保存するかを指定する
    ''' </summary>
    Public Property pintTableIndex() As Integer
        Get
            ' Starts at 0 from its field initializer and is stored exactly as assigned, with no
            ' range check.
            Return _pintTableIndex
        End Get
        Set(ByVal value As Integer)
            _pintTableIndex = value
        End Set
    End Property


    Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
        Get
            Dim strOut As New System.Text.StringBuilder

            Return strOut.ToString
        End Get
    End Property

#Region "印刷用"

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
    Public Overrides ReadOnly Property GetHTMLPrintLayoutControl(ByVal vstrTab As String _
                                                                  , ByVal vblnPreview As Boolean _
                                                                                       , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                  , ByVal vintDetailLine As Integer?) As String
        Get
            Dim strOut As New System.Text.StringBuilder

            Return strOut.ToString
        End Get
    End Property

    ''' <summary>
    ''' 印刷用PDFレイアウト文字列取得（プロパティ）
    ''' </summary>
    ''' <param name="vstrTab">[IN]タブ文字列</param>
    ''' <param name="vblnPreview">[IN]プレビュー判定</param>
    '2010/10/18 機能メニュー追加 START 印刷のレスポンスを軽くする
    ''' <param name="venumBlockType">[IN]Master判定</param>
    ''' <param name="vintDetailLine">[IN]行指定</param>
    '2010/10/18 機能メニュー追加 E N D 印刷のレスポンスを軽くする
    ''' <value>印刷用PDFレイアウト文字列</value>
    ''' <returns>印刷用PDFレイアウト文字列</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property GetHTMLPdfLayoutControl(ByVal vstrTab As String _
                                                                  , ByVal vblnPreview As Boolean _
                                                                                       , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                  , ByVal vintDetailLine As Integer?) As String
        Get
            Dim strOut As New System.Text.StringBuilder


            Return strOut.ToString
        End Get
    End Property

#End Region


End Class
End Namespace
