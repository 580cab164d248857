' Defines the form controls the editor uses on the mobile layout, each built from its own
' settings. The input-style renderers share one path. They get the control ID from the inherited
' mGetHTMLControlID for the block type and detail line, then write optional encoded prefix text
' and an element marked runat="server". Next comes a display div whose ID is PREFIX_LABEL_ID plus
' the control ID and whose body is an inline <%= %> expression that encodes the control's Value
' when the generated page runs, followed by optional suffix text. The numeric controls report a
' float column type, the DM attribute control derives its ID and title from its type and refuses
' to render, and the clsCtrlJobNo setting is built with a year-month default on first read. Most
' GETRegistInfoHTML overrides return an empty string, while the label and DM controls throw.
Imports System.Text
Imports AdvFormEditor.Propaty
Imports AdvFormEditor.Propaty.clsDefinition
Imports AdvFormEditor.Entity.Base
Imports FENDADEX.EV.AF.Form.JobNo
Imports EV.AF.FormEditor.ConvertLib

Namespace Entity.Control
    ''' <summary>
    ''' 計算項目のクラス（Mobile）
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlCalc
        Inherits clsCtrlInputBase
        '------------ADD 2011/08/29---------------------------------START
        ''' <summary>
        '''  計算項目の型は数値型
        ''' </summary>
        Public Overrides ReadOnly Property penumColumnTypeName As clsDefinition.ColumnType
            Get
                ' The column type is fixed to float whatever pshtDecimal or pshtType hold, so a
                ' field with zero decimal places still reports a float column.
                Return ColumnType.floatType
            End Get
        End Property
        '------------ADD 2011/08/29---------------------------------END
        ''' <summary>
        ''' GetHTMLLayoutControl
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                ' Every element below is keyed on the ID built from the block type and the detail
                ' line index, which is Nothing outside detail blocks.
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)
                '接頭辞
                If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                    ' Prefix text is written only when it is non-empty, and it is passed through
                    ' mGetHTMLEncodeScript first, so an unset prefix adds no blank line.
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
                End If
                '---------UPD 2011/04/19-------------------------START
                stbControl.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" readonly=""readonly"" runat=""server"" />",
                                                          mGetHTMLControlID(venumBlockType, vintDetailLine), "input_num"))
                ' The readonly text input written just above holds the calculated value, so it
                ' cannot be typed into. This div, with ID PREFIX_LABEL_ID plus the control ID and
                ' class disp_num, shows the same value as text.
                stbControl.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_num"))
                ' The inner div holds an inline server expression rather than a value. For a
                ' control ID X the generated page contains <%=mGetHtmlEncodeString(X.Value) %>, so
                ' the input's value is read and encoded when the page runs, not when this fragment
                ' is built.
                stbControl.AppendLine(vstrTab & vbTab & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
                stbControl.AppendLine(vstrTab & "</div>")
                '---------UPD 2011/04/19-------------------------END
                '接尾辞
                If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                    ' The suffix mirrors the prefix handling: it is skipped when null or empty,
                    ' encoded otherwise, and placed after the display div.
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
                End If
                ' The returned string ends with a newline, since every line was added with
                ' AppendLine.
                Return stbControl.ToString
            End Get
        End Property
        ''' <summary>
        ''' 小数点位置（標準）
        ''' </summary>
        Public Property pshtDecimal As Short

        ''' <summary>
        ''' カンマ判定
        ''' </summary>
        Public Property pblnComma As Boolean

        ''' <summary>
        ''' 型数値
        ''' </summary>
        Public Property pshtType As Short

        ''' <summary>
        ''' 計算内容（標準）
        ''' </summary>
        Public Property pstrCalcMethod() As String()

        ''' <summary>
        ''' 明細内に位置するかどうか
        ''' </summary>
        Public Property pstrDetailCtrl As String

        ''' <summary>
        ''' 明細計算項目である場合集計方法
        ''' </summary>
        Public Property pstrDetailCalcType As Short

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The titled constructor creates a new form controller and defaults to zero decimal places
        ''' with comma grouping on. The parameterless one sets none of these, so after it
        ''' pshtDecimal is 0, pblnComma is False and pstrCalcMethod is Nothing.
        ''' </summary>
        Public Sub New(ByVal vstrTitle As String)
            pobjFormController = New Logic.FormCtrl.clsAdvFormControl
            pstrTitle = vstrTitle
            pshtDecimal = 0
            pblnComma = True
        End Sub

        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' No registration-info markup is produced for this control; the result is the
                ' empty string whatever vobjForm holds.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class

    ''' <summary>
    ''' チェック項目のクラス
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlCheck
        Inherits clsCtrlInputBase

        ''' <summary>
        ''' GetHTMLLayoutControl
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)

                ' When the line-break flag is set, a <br/> line is written first so the checkbox
                ' starts on a new line; both constructors leave the flag off.
                If pblnCarriageReturn Then
                    stbControl.AppendLine(vstrTab & "<br/>")
                End If
                ' The suffix text serves as both the checkbox value and its visible caption, and
                ' pstrPreFixFore is not rendered. In the attribute, & is replaced before the
                ' double quote so the &quot; entity is not escaped again: A&"B becomes
                ' A&amp;&quot;B. The suffix must not be Nothing here, since Replace is called on
                ' it; both constructors set it to 選択.
                stbControl.AppendLine(vstrTab & String.Format("<span style=""white-space:nowrap"" ><input type=""checkbox"" id=""{0}"" value=""{1}"" runat=""server""/>", strControlIDName, pstrPreFixBack.Replace("&", "&amp;").Replace("""", "&quot;")))
                ' The label's for attribute points at the checkbox ID, so the caption is tied to
                ' the box, and the caption text goes through mGetHTMLEncodeScript. The nowrap span
                ' opened on the previous line closes here, keeping box and caption together on one
                ' line.
                stbControl.AppendLine(vstrTab & String.Format("<label for=""{0}"" >{1}&nbsp;</label></span>", strControlIDName, clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack)))

                Return stbControl.ToString
            End Get
        End Property

        '---------ADD 2011/05/23------------------------------START
        ''' <summary>
        '''  印刷用Divタグ内に表示するHTMLを返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vblnPreview">プレビューフラグ</param>
        ''' <param name="venumBlockType">ブロック種別</param>
        ''' <param name="vintDetailLine">明細行インデックス（明細ブロック以外はNothing）</param>
        ''' <returns>レイアウトポジションに設定するスクリプト</returns>
        ''' <remarks>見た目：（▢レイアウトラベル）（レイアウトが定義された要素）</remarks>
        Public Overrides ReadOnly Property GetHTMLPrintLayoutControl(ByVal vstrTab As String, _
                                                                     ByVal vblnPreview As Boolean, _
                                                                     ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                     ByVal vintDetailLine As Integer?) As String
            Get
                Dim stbControl As New StringBuilder

                ' The print version is an empty label that only carries the control ID.
                ' runat="server" is added only outside preview, so in preview it is plain HTML.
                ' IIf evaluates both strings and returns Object, which String.Format turns back
                ' into text.
                stbControl.AppendLine(vstrTab & String.Format("<label id=""{0}"" {1}></label>", _
                                                               mGetHTMLControlID(venumBlockType, vintDetailLine), _
                                                               IIf(Not vblnPreview, "runat=""server""", "")))


                Return stbControl.ToString
            End Get
        End Property
        '---------ADD 2011/05/23------------------------------END

        '--------------Add 2011/09/05 PDF出力対応------------------STRAT
        ''' <summary>
        ''' PDF出力用HTMLを返す
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLPdfLayoutControl(ByVal vstrTab As String, ByVal vblnPreview As Boolean, ByVal venumBlockType As clsDefinition.enumBlockType, ByVal vintDetailLine As Integer?) As String
            Get
                Dim stbControl As New StringBuilder

                ' This is the same label as the print version, but it is appended without the tab
                ' prefix or a trailing newline, so the PDF fragment is a single inline tag.
                stbControl.Append(String.Format("<label id=""{0}"" {1}></label>", _
                                                               mGetHTMLControlID(venumBlockType, vintDetailLine), _
                                                               IIf(Not vblnPreview, "runat=""server""", "")))


                Return stbControl.ToString
            End Get
        End Property
        '--------------Add 2011/09/05 PDF出力対応------------------END

        Private _pstrPrefixBack As String
        ''' <summary>
        ''' 後置単ラベル（標準）
        ''' </summary>
        Public Overrides Property pstrPreFixBack As String
            Get
                ' The override keeps the suffix in this class's own field, so reads and writes
                ' here do not go through the base implementation.
                Return _pstrPrefixBack
            End Get
            Set(ByVal value As String)
                _pstrPrefixBack = value
            End Set
        End Property

        ''' <summary>
        ''' 初期値
        ''' </summary>
        Public Property pblnInitial As Boolean

        ''' <summary>
        ''' 改行挿入
        ''' </summary>
        Public Property pblnCarriageReturn As Boolean

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' The parameterless constructor sets the same defaults as the titled one, plus an
            ' empty title: unchecked, no line break, and suffix 選択, which becomes the checkbox
            ' caption and value.
            pobjFormController = New Logic.FormCtrl.clsAdvFormControl
            pblnInitial = False
            pstrTitle = ""
            pstrPreFixBack = "選択"
            pblnCarriageReturn = False

        End Sub

        ''' <summary>
        ''' Same defaults as above with the given title. Keeping the suffix non-null matters because
        ''' GetHTMLLayoutControl calls Replace on it.
        ''' </summary>
        Public Sub New(ByVal vstrTitle As String)
            pobjFormController = New Logic.FormCtrl.clsAdvFormControl
            pstrTitle = vstrTitle
            pblnInitial = False
            pstrPreFixBack = "選択"
            pblnCarriageReturn = False
        End Sub
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Returns the empty string for checkboxes in every case.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class

    ''' <summary>
    ''' 日付項目のクラス
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlDate
        Inherits clsCtrlInputBase

        ''' <summary>
        ''' GetHTMLLayoutControl
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)
                '接頭辞
                If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                    ' Prefix handling matches the calc control: skipped when empty, encoded with
                    ' mGetHTMLEncodeScript otherwise.
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
                End If

                '---------UPD 2011/09/11-------------------------START
                stbControl.AppendLine(vstrTab & String.Format("<span id=""{0}"" class=""{1}"" runat=""server"" ><%=mGetHtmlEncodeString({2})%></span>",
                                              mGetHTMLControlID(venumBlockType, vintDetailLine), "label_date", mGetHTMLControlID(venumBlockType, vintDetailLine) & "_result.Value"))
                ' The span written above shows the encoded Value of a server control whose ID is
                ' the control ID plus _result. This div with class disp_date repeats that value
                ' for display.
                stbControl.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_date"))
                ' The inner div is indented with the tab string twice, and its inline expression
                ' reads the same _result value as the span.
                stbControl.AppendLine(vstrTab & vstrTab & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1})%></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & "_result.Value"))
                stbControl.AppendLine(vstrTab & String.Format("</div>"))
                ' A hidden server-side input whose ID is the control ID plus SUFFIX_DATE_HIDDEN_ID
                ' is emitted beside the shown date.
                stbControl.AppendLine(vstrTab & String.Format("<input type=""hidden"" id=""{0}"" runat=""server"" />", _
                                      mGetHTMLControlID(venumBlockType, vintDetailLine) & SUFFIX_DATE_HIDDEN_ID))
                ' The clear button's ID is PREFIX_BUTTON_ID plus the full control ID, and it calls
                ' the client function mDateClear with the control ID in single quotes. For an ID
                ' date3 the handler is mDateClear('date3').
                stbControl.AppendLine(vstrTab & String.Format("<input type=""button"" id=""{0}"" value=""ｸﾘｱ"" runat=""server"" onclick=""{1}""/>", _
                                      PREFIX_BUTTON_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), String.Format("mDateClear('{0}')", mGetHTMLControlID(venumBlockType, vintDetailLine))))
                '---------UPD 2011/09/11-------------------------END
                '接尾辞
                If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                    ' The suffix follows the clear button, so it appears after all the date
                    ' elements.
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
                End If

                Return stbControl.ToString
            End Get
        End Property

        ''' <summary>
        ''' 初期値
        ''' </summary>
        Public Property pshtInitial As Short

        ''' <summary>
        '''  ButtonID
        ''' </summary>
        Public ReadOnly Property pstrButtonID(ByVal venumBlockType As clsDefinition.enumBlockType, ByVal vintDetailLine As Integer?) As String
            Get
                ' An empty or missing ID yields an empty button ID instead of going on to build
                ' one.
                If String.IsNullOrEmpty(pstrID) Then
                    Return ""
                End If
                ' The first four characters (the length of "date") are dropped from the control ID
                ' before PREFIX_BUTTON_ID is added, so date12 gives PREFIX_BUTTON_ID followed by
                ' 12. The control ID must therefore have at least four characters, or Substring
                ' throws ArgumentOutOfRangeException.
                Return PREFIX_BUTTON_ID & mGetHTMLControlID(venumBlockType, vintDetailLine).Substring("date".Length)
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Only the title is set; no form controller is created and pshtInitial keeps its default
        ''' of 0.
        ''' </summary>
        Public Sub New(ByVal vstrTitle As String)
            pstrTitle = vstrTitle
        End Sub
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Returns the empty string for date fields in every case.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class


    ''' <summary>
    ''' 数値（詳細）項目のクラス
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlDetailCalc
        Inherits clsCtrlInputBase

        '------------ADD 2011/08/29---------------------------------START
        ''' <summary>
        '''  計算項目の型は数値型
        ''' </summary>
        Public Overrides ReadOnly Property penumColumnTypeName As clsDefinition.ColumnType
            Get
                ' As with clsCtrlCalc, the column type is float regardless of the decimal or type
                ' settings.
                Return ColumnType.floatType
            End Get
        End Property
        '------------ADD 2011/08/29---------------------------------END

        ''' <summary>
        ''' GetHTMLLayoutControl
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                ' Produces the same markup as clsCtrlCalc: optional encoded prefix, readonly
                ' numeric input, a disp_num div showing its encoded value, and optional suffix.
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)
                '接頭辞
                If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
                End If

                '---------UPD 2011/04/19-------------------------START
                stbControl.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" readonly=""readonly"" runat=""server"" />",
                                                          mGetHTMLControlID(venumBlockType, vintDetailLine), "input_num"))
                stbControl.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_num"))
                stbControl.AppendLine(vstrTab & vbTab & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
                stbControl.AppendLine(vstrTab & "</div>")
                '---------UPD 2011/04/19-------------------------END

                '接尾辞
                If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
                End If
                Return stbControl.ToString
            End Get
        End Property
        ''' <summary>
        ''' 小数点位置（標準）
        ''' </summary>
        Public Property pshtDecimal As Short
        ''' <summary>
        ''' カンマ判定
        ''' </summary>
        Public Property pblnComma As Boolean

        ''' <summary>
        ''' 型数値
        ''' </summary>
        Public Property pshtType As Short
        ''' <summary>
        ''' 計算内容（標準）
        ''' </summary>
        Public Property pstrCalcMethod() As String()
        ''' <summary>
        ''' 明細内に位置するかどうか
        ''' </summary>
        Public Property pstrDetailCtrl As String

        ''' <summary>
        ''' 明細計算項目である場合集計方法
        ''' </summary>
        Public Property pstrDetailCalcType As Short
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The titled constructor matches clsCtrlCalc's and additionally gives pstrCalcMethod a
        ''' starting array.
        ''' </summary>
        Public Sub New(ByVal vstrTitle As String)
            pobjFormController = New Logic.FormCtrl.clsAdvFormControl
            pstrTitle = vstrTitle
            pshtDecimal = 0
            pblnComma = True

            '---UPD 2013/12/04
            Dim wkPunit(1) As String
            ' Dim wkPunit(1) declares upper bound 1, so the array has two elements, indexes 0 and
            ' 1, both Nothing. pstrCalcMethod therefore starts non-null here, while the
            ' parameterless constructor leaves it Nothing.
            pstrCalcMethod = wkPunit
            '--- END 2013/12/04
        End Sub

        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Returns the empty string in every case.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class
    ''' <summary>
    ''' 合計項目のクラス
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlDetailTally
        Inherits clsCtrlInputBase
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Only comma grouping is set here; pshtDecimal stays 0 and pstrSumColumn stays Nothing
            ' until assigned.
            pblnComma = True
        End Sub
        ''' <summary>
        ''' Titleは「合計」固定とする
        ''' </summary>
        Public Overrides Property pstrTitle() As String
            Get
                ' The title is derived, never stored. With a parent block it is the result of the
                ' parent's default property called with Nothing, followed by 合計; without a parent
                ' it is just 合計.
                If pobjParentBlock IsNot Nothing Then
                    Return pobjParentBlock(Nothing) & "合計"
                Else
                    Return "合計"
                End If
            End Get
            Set(ByVal value As String)
                ' Assignments are discarded without error, so setting pstrTitle on a tally has no
                ' effect and the getter always recomputes the title.
                Return
            End Set
        End Property
        ''' <summary>
        ''' 計算項目の型は数値型
        ''' </summary>
        Public Overrides ReadOnly Property penumColumnTypeName As clsDefinition.ColumnType
            Get
                ' Tallies report a float column, like the calc controls.
                Return ColumnType.floatType
            End Get
        End Property

        ''' <summary>
        '''  GetHTMLLayoutControl
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                ' The markup mirrors the calc controls: a readonly input with class input_num and
                ' a disp_num div showing its encoded value, between the optional prefix and
                ' suffix.
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)
                '接頭辞
                If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
                End If

                '---------UPD 2011/04/19-------------------------START
                stbControl.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" readonly=""readonly"" runat=""server"" />",
                                                          mGetHTMLControlID(venumBlockType, vintDetailLine), "input_num"))
                stbControl.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_num"))
                stbControl.AppendLine(vstrTab & vbTab & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
                stbControl.AppendLine(vstrTab & "</div>")
                '---------UPD 2011/04/19-------------------------END

                '接尾辞
                If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
                End If
                Return stbControl.ToString
            End Get
        End Property


        ''' <summary>
        ''' Holds the key ID of the control to total; pshtSumColumnIdx compares it with each
        ''' control's pstrCtrlKeyID.
        ''' </summary>
        Public Property pstrSumColumn As String
        ''' <summary>
        ''' Finds which column of the parent block holds the control named by pstrSumColumn,
        ''' returning -1 when there is none.
        ''' </summary>
        Public ReadOnly Property pshtSumColumnIdx As Short
            Get
                Dim intIdx As Integer
                Dim arrControls As clsControl()
                ' Any exception while walking the columns ends in -1 instead of propagating, for
                ' example when the column array is Nothing or a column returns no control array.
                Try
                    '興味があればラムダ式勉強してほしい
                    '制御している項目名で探す
                    If pobjParentBlock IsNot Nothing Then
                        ' The scan starts at index 1 and runs to the upper bound, so element 0 of
                        ' pobjColumn is never examined.
                        For intIdx = 1 To UBound(pobjParentBlock.pobjBlock.pobjColumn)
                            arrControls = pobjParentBlock.pobjBlock.pobjColumn(intIdx).GetControls
                            ' A column matches when any of its controls has a pstrCtrlKeyID equal
                            ' to pstrSumColumn. VB string equality treats Nothing and "" as equal,
                            ' so an unset sum column matches a control whose key is empty.
                            If arrControls.Where(Function(p) pstrSumColumn = p.pstrCtrlKeyID).Any Then
                                ' A match in the first scanned column is reported as -1, the same
                                ' as no match; a match in column 3 returns 3, and the first
                                ' matching column wins.
                                If intIdx = 1 Then
                                    Return -1
                                Else
                                    Return CShort(intIdx)
                                End If
                            End If
                        Next
                    End If
                    ' Reached when there is no parent block or no column matches.
                    Return -1
                Catch ex As Exception
                    Return -1
                End Try
            End Get
        End Property
        ''' <summary>
        ''' カラムタイトル
        ''' </summary>
        Public Property pstrSumTitle As String
        ''' <summary>
        ''' 小数点位置（標準）
        ''' </summary>
        Public Property pshtDecimal As Short
        ''' <summary>
        ''' カンマ判定
        ''' </summary>
        Public Property pblnComma As Boolean


        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Returns the empty string for tallies in every case.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class

    ''' <summary>
    ''' ＤＭ項目クラス
    ''' </summary>
    Public Class clsCtrlDMAttribute
        Inherits clsCtrlInputBase

        ''' <summary>
        ''' DM属性区分
        ''' </summary>
        Public Property penumDMAttributeType As clsDefinition.enumDMAttributeType


        ''' <summary>
        ''' The ID comes only from the attribute type: folder gives txtVFFolder, title gives
        ''' txtVFTitle, and any other value gives the empty string.
        ''' </summary>
        Public Overrides Property pstrID As String
            Get
                Select Case penumDMAttributeType
                    Case enumDMAttributeType.FolderType
                        Return "txtVFFolder"
                    Case enumDMAttributeType.TitleType
                        Return "txtVFTitle"
                    Case Else
                        Return ""
                End Select
            End Get
            Set(value As String)
                ' Any assignment throws, so code that sets or copies IDs across controls must skip
                ' this type.
                Throw New Exception("DM連携属性ではこのプロパティは読み取り専用です")
            End Set
        End Property

        ''' <summary>
        ''' The title follows the attribute type in the same way, and its setter enforces the same
        ''' read-only rule.
        ''' </summary>
        Public Overrides Property pstrTitle As String
            Get
                Select Case penumDMAttributeType
                    Case enumDMAttributeType.FolderType
                        Return "DM連携:フォルダ名"
                    Case enumDMAttributeType.TitleType
                        Return "DM連携:タイトル"
                    Case Else
                        Return ""
                End Select
            End Get
            Set(value As String)
                Throw New Exception("DM連携属性ではこのプロパティは読み取り専用です")
            End Set
        End Property

        ''' <summary>
        ''' HTMLタグ出力
        ''' </summary>
        ''' <param name="vstrTab">タブ</param>
        ''' <param name="vblnPreview">フォームプレビューフラグ</param>
        ''' <returns>出力タグ</returns>
        ''' <remarks>読み取り専用メンバー</remarks>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(vstrTab As String, vblnPreview As Boolean, _
                                                                venumBlockType As clsDefinition.enumBlockType, vintDetailLine As Integer?) As String
            Get
                ' This control is never rendered into the layout; calling this throws, so layout
                ' loops must leave it out.
                Throw New Exception("DM連携属性ではこのメソッドは使用しません")
            End Get
        End Property

        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------

        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Registration-info markup is not produced for this type either; any call throws.
                Throw New Exception("DM連携属性ではこのメソッドは使用しません")
            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------

        ''' <summary>
        '''  コンストラクタ
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        '''  コンストラクタ
        ''' </summary>
        Public Sub New(ByVal venumDMType As enumDMAttributeType)
            ' The type chosen here decides both the ID and the title; the parameterless
            ' constructor leaves the enum at its default value.
            penumDMAttributeType = venumDMType
        End Sub

        ''' <summary>
        ''' Each call builds a fresh pair of clsControl wrappers, folder first and title second,
        ''' each holding a new clsCtrlDMAttribute.
        ''' </summary>
        Public Shared Function CreateGetDMObject() As List(Of clsControl)
            Dim lstrtn As New List(Of clsControl)
            Dim wrkDMFolder As New clsControl
            Dim wrkDMTitle As New clsControl

            'フォルダ名
            wrkDMFolder.pobjCtrl = New clsCtrlDMAttribute(enumDMAttributeType.FolderType)
            'タイトル
            wrkDMTitle.pobjCtrl = New clsCtrlDMAttribute(enumDMAttributeType.TitleType)
            'オブジェクト返却用Listに追加
            lstrtn.Add(wrkDMFolder)
            ' The title is added after the folder, so callers indexing the list find the folder at
            ' 0 and the title at 1.
            lstrtn.Add(wrkDMTitle)
            Return lstrtn
        End Function

    End Class

    ''' <summary>
    ''' ドロップダウンメニュー(入力専用)
    ''' </summary>
    <Serializable()>
    Public Class clsCtrlDrop
        Inherits clsCtrlBase

        ''' <summary>
        ''' GetHTMLLayoutControl(コントロールは「SELECT」タグ)
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                '変数の候補（変数候補とコントロールタイプの候補は同じ）
                Dim varCandidate As String
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)
                '接頭辞
                If Not String.IsNullOrEmpty(pstrPreFixFore) Then
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixFore))
                End If

                ' The select carries only the control ID; its options depend on whether master
                ' data is configured.
                stbControl.AppendLine(vstrTab & String.Format("<select id=""{0}"" runat=""server"">", strControlIDName))
                ' Fixed options are written only when no master configuration is set; with one,
                ' the select is emitted with no options at all.
                If pobjMasterConfig Is Nothing Then
                    ' A null candidate list also yields an empty select, while an empty array
                    ' simply loops zero times.
                    If pstrValue IsNot Nothing Then
                        For Each varCandidate In pstrValue
                            ' Each candidate becomes one option in list order. In the value
                            ' attribute & is replaced before the double quote, so a"b is written
                            ' as value="a&quot;b".
                            stbControl.AppendLine(vstrTab & vbTab & String.Format("<option value=""{0}"">{1}</option>", varCandidate.Replace("&", "&amp;").Replace("""", "&quot;"), varCandidate))
                        Next
                    End If
                End If
                stbControl.AppendLine(vstrTab & "</select>")
                ' As with the other controls, a display div with class disp_str shows the encoded
                ' Value of the select when the page runs.
                stbControl.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_str"))
                stbControl.AppendLine(vstrTab & vbTab & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
                stbControl.AppendLine(vstrTab & "</div>")
                '接尾辞
                If Not String.IsNullOrEmpty(pstrPreFixBack) Then
                    ' The suffix is written after the display div, so it follows both the select
                    ' and its shown value.
                    stbControl.AppendLine(vstrTab & clsMethodMobile.mGetHTMLEncodeScript(pstrPreFixBack))
                End If
                Return stbControl.ToString
            End Get
        End Property

        ''' <summary>
        ''' Candidate strings, in display order, used for the select's options when no master
        ''' configuration is set.
        ''' </summary>
        Public Property pstrValue() As String()

        Public Property pstrInitial As String

        ''' <summary>
        '''  マスターデータ設定
        ''' </summary>
        Public Property pobjMasterConfig As clsAdvMasterData = Nothing


        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The titled constructor creates a form controller and sets the title; the parameterless
        ''' constructor does neither.
        ''' </summary>
        Public Sub New(ByVal vstrTitle As String)
            pobjFormController = New Logic.FormCtrl.clsAdvFormControl
            pstrTitle = vstrTitle

        End Sub
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Returns the empty string for drop-downs in every case.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class

    ''' <summary>
    '''  区切り専用項目のクラス
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlDummy : Inherits clsCtrlBase

        ''' <summary>
        '''  区切り用コントロールは今のところ内容なし
        ''' </summary>
        ''' <param name="vstrTab">タブ用文字列</param>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                ' A separator contributes no markup to the layout. Its GETRegistInfoHTML getter
                ' has no Return, so it yields Nothing rather than an empty string.
                Return ""
            End Get
        End Property

        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                '実装しない

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------

    End Class



    ''' <summary>
    ''' 標題項目（ラベル）のクラス
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlLabel : Inherits clsCtrlBase

        ''' <summary>
        ''' 標題項目はそれ自体で表示しないため空を返す
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                ' Labels render nothing here; the label text is kept only in pstrTitle, which the
                ' one-argument constructor sets.
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        '''  Title保持オーバーロード
        ''' </summary>
        ''' <param name="pstrLabelText">ラベル内容</param>
        Public Sub New(ByVal pstrLabelText As String)
            pstrTitle = pstrLabelText
        End Sub
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Registration info is not supported for labels; any call throws.
                Throw New Exception("未実装")
            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class

    ''' <summary>
    ''' Renders clsCtrlJobNo as a readonly text box with a display div, and exposes a clsAdvFrmJobNo
    ''' setting that is filled with a year-month default on first read.
    ''' </summary>
    <Serializable()>
    Public Class clsCtrlJobNo
        Inherits clsCtrlInputBase

        ''' <summary>
        ''' Stays Nothing until pobjJobNoSetting is first read or assigned.
        ''' </summary>
        Private _pobjJobNoSetting As clsAdvFrmJobNo

        ''' <summary>
        ''' 日付設定
        ''' </summary>
        Public Property pobjJobNoSetting As clsAdvFrmJobNo
            Get
                ''2014.01.06
                ''Mobileは「年・月」タイプでPC版と同様の内部処理を行うためここで選択値を設定する
                If _pobjJobNoSetting Is Nothing Then
                    ' On first read with no setting, a setting holding one clsYYYYMM item is
                    ' created and cached, so the getter never returns Nothing. Assigning Nothing
                    ' makes the next read rebuild this default.
                    Dim wraryJobNo() As clsAdvFrmJobNoItem = _
                                            {New clsAdvFrmJobNoItem(clsAdvFrmJobNo.enumJobNumberType.clsYYYYMM)}
                    _pobjJobNoSetting = New clsAdvFrmJobNo(wraryJobNo)
                End If
                '---|***************【版管理】2013/003 START [2014/01/06]****************
                Return _pobjJobNoSetting
                '---|***************【版管理】2013/003 E N D [2014/01/00]****************
            End Get
            Set(value As clsAdvFrmJobNo)
                _pobjJobNoSetting = value
            End Set
        End Property

        ''' <summary>
        ''' 枝番値
        ''' </summary>
        Public Property pblnConvertFlag As Boolean

        ''' <summary>
        ''' GetHTMLLayoutControl
        ''' </summary>
        Public Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                                ByVal vblnPreview As Boolean, _
                                                                ByVal venumBlockType As clsDefinition.enumBlockType, _
                                                                ByVal vintDetailLine As Integer?) As String
            Get
                Dim strControlIDName As String
                Dim stbControl As New StringBuilder
                ' No prefix or suffix text is written here. The field is a readonly text input
                ' with class input_str, followed by a disp_str div showing its encoded value.
                strControlIDName = mGetHTMLControlID(venumBlockType, vintDetailLine)


                stbControl.AppendLine(vstrTab & String.Format("<input type=""text"" id=""{0}"" class=""{1}"" readonly=""readonly"" runat=""server"" />",
                                                          strControlIDName, "input_str"))
                stbControl.AppendLine(vstrTab & String.Format("<div id=""{0}"" class=""{1}"" runat=""server"" >", PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine), "disp_str"))
                stbControl.AppendLine(vstrTab & vbTab & String.Format("<div class=""{0}"" ><%=mGetHtmlEncodeString({1}) %></div>", "disp_val", mGetHTMLControlID(venumBlockType, vintDetailLine) & ".Value"))
                stbControl.AppendLine(vstrTab & "</div>")

                Return stbControl.ToString

            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Both constructors start with the flag off, and neither creates a form controller.
            pblnConvertFlag = False
        End Sub

        Public Sub New(ByVal vstrTitle As String)
            pblnConvertFlag = False
            pstrTitle = vstrTitle
        End Sub
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 START----------
        ''' <summary>
        ''' 登録情報取得HTMLの内容を返す
        ''' </summary>
        ''' <param name="vstrTab">ディスプレイのタブ文字列</param>
        ''' <param name="vobjForm">呼び出し元のフォーム</param>
        ''' <returns>タグ文字列</returns>
        Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
            Get
                ' Returns the empty string in every case.
                Dim stbHTML As New StringBuilder

                Return stbHTML.ToString

            End Get
        End Property
        '----ADD 2013/10/02 共通モジュール作成に伴う追加 E N D----------
    End Class
End Namespace
