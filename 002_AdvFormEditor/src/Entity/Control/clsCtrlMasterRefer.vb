' Defines a form-editor input control that refers to a master record (user, section, group or
' another master table) and writes its ASP.NET markup: a text box, a hidden field and a read-only
' display block, with optional encoded prefix and suffix text around them. The hidden,
' reference-button and clear-button IDs are all built from the control's HTML ID by replacing its
' first three characters, so they stay paired with the text box for each block type and detail
' line. For the Other type, the maximum lengths come from the database column sizes of the table
' described by the master-reference setting, so that setting must be assigned first.
Imports AdvFormEditor.Entity.Base
Imports FENDADEX.EV.AF.Entity.Form


Namespace Entity.Control
<Serializable()> _
Partial Public Class clsCtrlMasterRefer
    Inherits clsCtrlInputBase

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub

    '2011/02/04 再改修 START 
    '2011/02/04 運用対応 START
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vstrTitle">ラベル名称</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal vstrTitle As String)
        ' Sets every option explicitly: empty prefixes, the shared default width and button
        ' caption, the User type and no master-reference setting. With the User type, the
        ' max-length properties return a fixed value and never touch the missing setting until the
        ' type is changed to Other.
        pstrTitle = vstrTitle
        Me.pstrPreFixFore = ""
        Me.pstrPreFixBack = ""
        _pintCtrlWidth = ADV_INT_MASTER_REFER_TEXT_SIZE
        _pstrReferButton = ADV_STR_MASTER_REFER_BUTTON_NAME
        _penumMasterReferType = enumMasterReferType.User
        _pobjMasterReferSetting = Nothing
    End Sub
    '2011/02/04 運用対応 END
    '2011/02/04 再改修 END

#End Region

#Region "ENUM定義"

    ''' <summary>
    ''' Values 1 to 4 are the stored form of the reference type. The max-length properties give
    ''' User, Section and Group a fixed 255 and look up Other in the database.
    ''' </summary>
    Public Enum enumMasterReferType
        User = 1
        Section = 2
        Group = 3
        Other = 4
    End Enum

#End Region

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

            strInputType = mGetHTMLControlID(venumBlockType, vintDetailLine)

            strDispType = CStr(IIf(Not vblnPreview, " runat=""server""", ""))

            'プレフィックス・フォア
            If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                ' Prefix text goes through the mobile HTML-encoding helper and is emitted only
                ' when non-empty, so a blank prefix adds no line.
                strOut.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
            End If

            '項目表示
            strOut.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" runat=""server"" />", mGetHTMLControlID(venumBlockType, vintDetailLine), "input_str"))
            ' The hidden field's ID comes from pstrHiddenID with the same block type and detail
            ' line, so each row of a detail block gets its own text and hidden pair.
            strOut.AppendLine(vstrTab & String.Format("<input type=""hidden"" id=""{0}"" runat=""server"" />", pstrHiddenID(venumBlockType, vintDetailLine)))

            ' The display wrapper's ID is PREFIX_LABEL_ID plus the text box ID. The inner ASP.NET
            ' expression reads the text box's Value and HTML-encodes it when the generated page
            ' renders, so the display shows what the input holds.
            strOut.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_str"))
            strOut.AppendLine(vstrTab & "	" & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
            strOut.AppendLine(vstrTab & "</div>")


            'プレフィックス・バック
            If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                ' The suffix mirrors the prefix step: it is encoded, and it is written only when
                ' non-empty.
                strOut.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
            End If

            Return strOut.ToString
        End Get
    End Property

#Region "プロパティ"
    '1->User
    '2->Section
    '3->Group
    '4->その他マスタ


    ''' <summary>
    ''' 配列の時のIDを取得します
    ''' </summary>
    ''' <param name="venumBlockType"></param>
    ''' <param name="vintDetailLine"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property pstrHiddenID(ByVal venumBlockType As clsDefinition.enumBlockType _
                                                      , ByVal vintDetailLine As Integer?) As String
        Get
            ' With no pstrID the result is an empty string. Otherwise the first three characters
            ' of the HTML control ID are dropped and mstHdn is put in their place; for example, an
            ' HTML ID of mstA01 gives mstHdnA01. The HTML ID must have at least three characters,
            ' or Substring throws.
            If String.IsNullOrEmpty(pstrID) Then
                Return ""
            End If
            Return "mstHdn" & mGetHTMLControlID(venumBlockType, vintDetailLine).Substring("mst".Length)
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
    Public ReadOnly Property pstrButtonID(ByVal venumBlockType As clsDefinition.enumBlockType _
                                                      , ByVal vintDetailLine As Integer?) As String
        Get
            If String.IsNullOrEmpty(pstrID) Then
                Return ""
            End If
            ' Uses the same derivation as the hidden ID with the mstBtn prefix, so mstA01 becomes
            ' mstBtnA01.
            Return "mstBtn" & mGetHTMLControlID(venumBlockType, vintDetailLine).Substring("mst".Length)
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
    Public ReadOnly Property pstrClearButtonID(ByVal venumBlockType As clsDefinition.enumBlockType _
                                                      , ByVal vintDetailLine As Integer?) As String
        Get
            If String.IsNullOrEmpty(pstrID) Then
                Return ""
            End If
            ' Clear-button variant of the same derivation: mstA01 becomes mstCLBtnA01.
            Return "mstCLBtn" & mGetHTMLControlID(venumBlockType, vintDetailLine).Substring("mst".Length)
        End Get
    End Property


    ''' <summary>
    ''' XmlIgnore keeps this computed value out of the XML form of the control.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property pintHiddenMaxLength() As Integer
        Get
            Select Case _penumMasterReferType
                Case clsCtrlMasterRefer.enumMasterReferType.User
                    Return 255
                Case clsCtrlMasterRefer.enumMasterReferType.Section
                    Return 255
                Case clsCtrlMasterRefer.enumMasterReferType.Group
                    Return 255
                Case clsCtrlMasterRefer.enumMasterReferType.Other
                    ' For Other, the first master item typed as Key names the column whose size is
                    ' requested, using the connection string, schema and table held in the
                    ' setting. The setting must be assigned and must contain a Key item; otherwise
                    ' the Nothing reference or the index 0 on an empty array throws.
                    Dim objItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem = (From x As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem In _pobjMasterReferSetting.paobjMasterItem _
                                                                                Where x.penumType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Key).ToArray()(0)
                    Return clsAdvDBColmn.mGetColumnSize(_pobjMasterReferSetting.pstrConnectionString, _pobjMasterReferSetting.pstrTableSchemaName, _pobjMasterReferSetting.pstrTableName, objItem.pstrColumnName)
            End Select
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property pintDisplayMaxLength() As Integer
        Get
            Select Case _penumMasterReferType
                Case clsCtrlMasterRefer.enumMasterReferType.User
                    Return 255
                Case clsCtrlMasterRefer.enumMasterReferType.Section
                    Return 255
                Case clsCtrlMasterRefer.enumMasterReferType.Group
                    Return 255
                Case clsCtrlMasterRefer.enumMasterReferType.Other
                    ' Same lookup as pintHiddenMaxLength but using the first Display item, so the
                    ' hidden and display lengths can differ for Other.
                    Dim objItem As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem = (From x As FENDADEX.EV.AF.Form.Master.clsAdvFrmMasterItem In _pobjMasterReferSetting.paobjMasterItem _
                                                                                Where x.penumType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumMasterItemType.Display).ToArray()(0)
                    Return clsAdvDBColmn.mGetColumnSize(_pobjMasterReferSetting.pstrConnectionString, _pobjMasterReferSetting.pstrTableSchemaName, _pobjMasterReferSetting.pstrTableName, objItem.pstrColumnName)
                Case Else
                    ' Any type outside the four listed returns Nothing, which is 0 for an Integer.
                    Return Nothing
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Text box width; the titled constructor sets it to the shared master-reference constant.
    ''' </summary>
    Public Property pintCtrlWidth() As Integer
        Get
            Return _pintCtrlWidth
        End Get
        Set(ByVal Value As Integer)
            _pintCtrlWidth = Value
        End Set
    End Property


    Public Property pstrReferButton() As String
        Get
            Return _pstrReferButton
        End Get
        Set(ByVal Value As String)
            _pstrReferButton = Value
        End Set
    End Property

    Public Property penumMasterReferType() As clsCtrlMasterRefer.enumMasterReferType
        Get
            Return _penumMasterReferType
        End Get
        Set(ByVal Value As clsCtrlMasterRefer.enumMasterReferType)
            _penumMasterReferType = Value
        End Set
    End Property
    ''' <summary>
    ''' Master-table description (connection, schema, table and item list) that is read only by the
    ''' Other branches of the max-length properties.
    ''' </summary>
    Public Property pobjMasterReferSetting() As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
        Get
            Return _pobjMasterReferSetting
        End Get
        Set(ByVal Value As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster)
            _pobjMasterReferSetting = Value
        End Set
    End Property

#End Region

#Region "変数"

    '2011/02/04 再改修START
    '2011/02/04 運用対応 START
    ''' <summary>
    ''' テキストボックス幅
    ''' </summary>
    ''' <remarks></remarks>
    Private _pintCtrlWidth As Integer

    ''' <summary>
    ''' 参照ボタンタイトル
    ''' </summary>
    ''' <remarks></remarks>
    Private _pstrReferButton As String

    ''' <summary>
    ''' マスタ参照区分
    ''' </summary>
    ''' <remarks></remarks>
    Private _penumMasterReferType As enumMasterReferType

    ''' <summary>
    ''' マスタ参照設定
    ''' </summary>
    ''' <remarks></remarks>
    Private _pobjMasterReferSetting As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster
    '2011/02/04 運用対応 END
    '2011/02/04 再改修 END

#End Region


    ''' <summary>
    ''' Returns an empty string, so this control adds nothing to the registration-info HTML.
    ''' </summary>
    Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
        Get
            Dim strOut As New System.Text.StringBuilder
            Return strOut.ToString
        End Get
    End Property

End Class
End Namespace
