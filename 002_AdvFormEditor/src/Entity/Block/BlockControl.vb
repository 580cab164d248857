' Defines the block types that the form editor places on a form: a detail block with repeating
' rows and an optional totals control, a dummy block, a label block, a multi-line block and a
' plain line block. Each type overrides the GetHTML… properties of clsBlockBase. Only the detail,
' label and multi-line blocks emit mobile HTML for the layout; the print and PDF variants return
' empty strings. The detail block keeps all of its totals settings on one lazily created control,
' _pobjDetailTally, and its typed properties read from or create that control. Option Strict Off
' lets the IIf results, which are typed Object, be assigned to String, Boolean and clsForm
' variables without explicit casts.
Option Strict Off
Option Explicit On

Imports AdvFormEditor.Entity.Line
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Logic.FormControl
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Text
Namespace Entity.Block


    ''' <summary>
    ''' クラス：チェック・明細ブロック
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class clsBlockDetail
        Inherits clsBlockBase
#Region "ANDROID用"
        ''' <summary>
        ''' HTML配置用
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Dim strHTMLCD As New StringBuilder
                Dim strRunServer As String

                strRunServer = IIf(vblnPreview = False, " runat=""server""", "")
                Dim blnIndexDspFlg As Boolean = IIf(pshtIndexDspFlg = 1, True, False)
                Dim strRequired As String = String.Empty
                Dim intColstart As Integer = 1

                '行分ループ
                For intRow = intColstart To pintLineCount
                    ' Emits one collapsible box per row, from 1 to pintLineCount; when
                    ' pintLineCount is 0, no rows are written and only the totals control can
                    ' appear. Every element ID joins the block index and the row with an
                    ' underscore, so block 3, row 2 gives hdnDispDetail3_2, divRowBox3_2,
                    ' divDetail3_2 and img3_2. The script on the title looks up those same IDs.
                    strHTMLCD.AppendLine(vstrTab & String.Format("<input type=""hidden"" id=""hdnDispDetail{0}_{1}"" runat=""server"" />", pintBlockIndex.ToString, intRow.ToString))
                    strHTMLCD.AppendLine(vstrTab & String.Format("<div class=""{0}"" id=""divRowBox{1}_{2}"" runat=""server"">", "row_box", pintBlockIndex.ToString, intRow.ToString))
                    ' Clicking the row title passes the row's detail div and its icon to
                    ' ChangeRowDisplay, so the detail div below must use the same
                    ' divDetail{block}_{row} ID.
                    strHTMLCD.AppendLine(vstrTab & "	" & String.Format("<div class=""{0}"" onclick=""javascript:ChangeRowDisplay(getElementById('divDetail{1}_{2}'),getElementById('img{1}_{2}'));"">", "row_title", pintBlockIndex.ToString, intRow.ToString))
                    ' The row caption is the block name, passed through the mobile encoding
                    ' helper, followed directly by the row number, for example the name plus "2"
                    ' for row 2.
                    strHTMLCD.AppendLine(vstrTab & "		" & String.Format("<img alt="""" src=""<%=ResolveUrl(""~/images/workflow/iconItemListPlusColor14.gif"")%>"" id=""img{0}_{1}"" />{2}{1}", pintBlockIndex.ToString, intRow.ToString, clsMethodMobile.mGetHTMLEncodeScript(pstrBlockName)))
                    strHTMLCD.AppendLine(vstrTab & "	" & String.Format("</div>"))

                    ' The detail div begins hidden and only becomes visible through the title's
                    ' click handler.
                    strHTMLCD.AppendLine(vstrTab & "	" & String.Format("<div id=""divDetail{0}_{1}"" style=""display:none"" >", pintBlockIndex.ToString, intRow.ToString))
                    ' Starts at index 1 because slot 0 of pobjColumn holds the placeholder column
                    ' created by the constructor. Empty slots and lines that are not DetailColumn
                    ' are skipped.
                    For intCol = 1 To UBound(pobjColumn)
                        Dim objColumm As clsLineCtrlBase = pobjColumn(intCol)
                        If objColumm Is Nothing OrElse objColumm.penumLineType <> clsDefinition.enumLineType.DetailColumn Then
                            Continue For
                        End If

                        ' A column marked as required (pshtMust = 1) gets a red-asterisk span
                        ' appended after its label. The marker is reset on every column so that it
                        ' does not carry over to the next one.
                        If objColumm.pobjColumn.pshtMust = 1 Then
                            strRequired = String.Format("<span class=""{0}"">*</span>", "lbl_req")
                        Else
                            strRequired = String.Empty
                        End If
                        ' Only row 1 wraps the label in a server-side span whose ID is the first
                        ' control's pstrID. This keeps that ID unique on the page, because later
                        ' rows output the bare label text. Any "|" in the title becomes a line
                        ' break.
                        If intRow = 1 Then
                            strHTMLCD.AppendLine(vstrTab & "		" & String.Format("<div class=""{0}"" ><span id=""{1}"" runat=""server"" >{2}</span>{3}：</div>", "label_input", objColumm.pobjColumn.pobjControl(1).pobjCtrl.pstrID, objColumm.pobjColumn.pobjControl(1).pobjCtrl.pstrTitle.Replace("|", "<br/>"), strRequired))
                        Else
                            strHTMLCD.AppendLine(vstrTab & "		" & String.Format("<div class=""{0}"" >{1}{2}：</div>", "label_input", objColumm.pobjColumn.pobjControl(1).pobjCtrl.pstrTitle.Replace("|", "<br/>"), strRequired))
                        End If

                        ' Control 1 of a column supplies the label, and the input controls start
                        ' at index 2. A column with no control beyond index 1 gets a non-breaking
                        ' space so that its row still has content under the label.
                        Dim objControls As AdvFormEditor.Entity.Control.clsControl() = objColumm.pobjColumn.pobjControl
                        '2015/03/13 暫定処置(確定まで)
                        '明細行のコントロールIDがセットされてなかったので追加　動作の問題なし。AF携帯画面動作
                        If UBound(objControls) < 2 Then
                            strHTMLCD.AppendLine(vstrTab & "		" & "&nbsp;")
                        Else
                            For intEndCol = 2 To UBound(objControls)
                                ' The current row number is passed down so that each control can
                                ' build an ID for this row.
                                strHTMLCD.Append(objControls(intEndCol).GetHTMLLayoutControl(vstrTab & "		", vblnPreview, clsDefinition.enumBlockType.DetailBlock, intRow))
                            Next
                        End If
                    Next

                    strHTMLCD.AppendLine(vstrTab & "	</div>")
                    strHTMLCD.AppendLine(vstrTab & "</div>")
                Next

                ' The totals label and control are written once, after all rows, and only while a
                ' tally control exists. The label text is the tally's pstrSumTitle.
                If Not (_pobjDetailTally Is Nothing) Then
                    strHTMLCD.AppendLine(vstrTab & _
                                            String.Format("<div class=""{0}"" >{1}：</div>", _
                                                          "label_input", _
                                                          CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally).pstrSumTitle))
                    ' Nothing is passed as the row because the totals control belongs to the block
                    ' as a whole, not to a single row.
                    strHTMLCD.AppendLine(_pobjDetailTally.GetHTMLLayoutControl(vstrTab, vblnPreview, clsDefinition.enumBlockType.DetailBlock, Nothing))
                End If

                Return strHTMLCD.ToString
            End Get
        End Property
#End Region


#Region "携帯 出力用"
        ''' <summary>
        ''' HTML配置用(印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPrintLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                ' No print markup is produced for detail blocks; the overload with a block number
                ' below behaves the same way.
                Dim strHTMLCD As New StringBuilder

                Return strHTMLCD.ToString
            End Get
        End Property

        ''' <summary>
        ''' HTML配置用(pdf印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Dim strHTMLCD As New StringBuilder

                Return strHTMLCD.ToString
            End Get
        End Property

        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean, ByVal vintBlockNumber As Integer) As String
            Get

                Dim strHTMLCD As New StringBuilder

                Return strHTMLCD.ToString
            End Get
        End Property

#End Region


#Region "プロパティ"
        Private _pstrID As String
        Private _pstrTitle As String
        Private _pintLineCount As Integer
        ''' <summary>
        ''' ブロックID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pstrID() As String
            Get
                pstrID = _pstrID
            End Get
            Set(ByVal Value As String)
                _pstrID = Value
            End Set
        End Property


        ''' <summary>
        ''' ブロックタイトル
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pstrTitle() As String
            Get
                pstrTitle = _pstrTitle
            End Get
            Set(ByVal Value As String)
                _pstrTitle = Value
            End Set
        End Property

        ''' <summary>
        ''' 行数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pintLineCount() As Integer
            Get
                pintLineCount = _pintLineCount
            End Get
            Set(ByVal Value As Integer)
                _pintLineCount = Value
            End Set
        End Property

        ''' <summary>
        ''' Auto-implemented property. Both constructors set it to 1, and the HTML output here does
        ''' not read it.
        ''' </summary>
        Public Property pintCheckLineCount() As Integer

        ''' <summary>
        ''' 単一ディスプレイフラグ　0:複数表示 1:単一表示
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pshtIndexDspFlg() As Short

        ''' <summary>
        ''' The flag is derived rather than stored. It reads 1 only when a tally control exists and
        ''' that control reports a sum column index other than -1. So setting 1 on a tally with no
        ''' sum column still reads back as 0.
        ''' </summary>
        Public Property pshtSumRecordFlg() As Short
            Get
                If _pobjDetailTally Is Nothing Then Return 0
                If pshtSumColumnIdx = -1 Then Return 0
                Return 1
            End Get
            Set(ByVal Value As Short)
                ' 1 creates the tally control if it is missing, 0 discards it together with every
                ' totals setting held on it, and any other value leaves the block unchanged.
                Select Case Value
                    Case 1
                        mDetailTallyNew()
                    Case 0
                        _pobjDetailTally = Nothing
                End Select
            End Set
        End Property

#Region "明細集計"

        ''' <summary>
        ''' Idempotent: it creates the DetailSum control only when none exists, so the setters below
        ''' can call it in any order and all write to one shared tally. Every cast to
        ''' clsCtrlDetailTally in this class relies on the pobjCtrl of this control.
        ''' </summary>
        Public Sub mDetailTallyNew()

            If _pobjDetailTally Is Nothing Then
                _pobjDetailTally = New clsControl(enumControlType.DetailSum, "")
            End If
        End Sub

        ''' <summary>
        ''' Marked XmlIgnore because it is computed from pshtSumRecordFlg and has no state of its
        ''' own: none when the flag reads 0, otherwise sumRecode.
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property penumSumRecodeFlag() As enumSumRecodeFlag
            Get
                If pshtSumRecordFlg = 0 Then
                    Return enumSumRecodeFlag.none
                End If
                Return enumSumRecodeFlag.sumRecode
            End Get
        End Property

        ''' <summary>
        ''' 集計列名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pstrSumColumn() As String
            Get
                If _pobjDetailTally Is Nothing Then Return ""
                Return CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally).pstrSumColumn
            End Get
            Set(ByVal Value As String)
                ' Nothing and empty strings are ignored, so this setter can create a tally but
                ' never clear an existing sum column.
                If Not String.IsNullOrEmpty(Value) Then
                    mDetailTallyNew()
                    Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                    obj.pstrSumColumn = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' 集計列インデックス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property pshtSumColumnIdx() As Short
            Get
                ' -1 means there is no tally; pshtSumRecordFlg treats -1 as "no totals".
                If _pobjDetailTally Is Nothing Then
                    Return -1
                End If
                Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                Return obj.pshtSumColumnIdx
            End Get
        End Property

        ''' <summary>
        ''' 集計タイトル
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pstrSumTitle() As String
            Get
                If _pobjDetailTally Is Nothing Then Return ""
                Return CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally).pstrSumTitle
            End Get
            Set(ByVal Value As String)
                ' Nothing is always ignored. An empty string is ignored while no tally exists, so
                ' it does not create one. Once a tally exists, an empty string is stored and
                ' clears the title.
                If Not Value Is Nothing AndAlso Not (_pobjDetailTally Is Nothing And String.IsNullOrEmpty(Value)) Then
                    mDetailTallyNew()
                    Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                    obj.pstrSumTitle = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' 小数点位置
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pshtDecimal() As Short
            Get
                If _pobjDetailTally Is Nothing Then Return 0
                Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                Return obj.pshtDecimal
            End Get
            Set(ByVal Value As Short)
                ' Applied only when a tally already exists; with no tally the value is dropped and
                ' no tally is created.
                If _pobjDetailTally IsNot Nothing Then
                    mDetailTallyNew()
                    Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                    obj.pshtDecimal = Value
                End If
            End Set
        End Property

        Public Property pstrPrefixFore() As String
            Get
                If _pobjDetailTally Is Nothing Then Return ""
                Return CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally).pstrPreFixFore
            End Get
            Set(ByVal Value As String)
                ' Same rule as pstrSumTitle: a non-empty value creates the tally, and an empty
                ' value only clears an existing one.
                If Not Value Is Nothing AndAlso Not (_pobjDetailTally Is Nothing And String.IsNullOrEmpty(Value)) Then
                    mDetailTallyNew()
                    Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                    obj.pstrPreFixFore = Value
                End If
            End Set
        End Property

        Public Property pstrPrefixBack() As String
            Get
                If _pobjDetailTally Is Nothing Then Return ""
                Return CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally).pstrPreFixBack
            End Get
            Set(ByVal Value As String)

                ' Same rule as pstrPrefixFore, applied to the text placed after the total.
                If Not Value Is Nothing AndAlso Not (_pobjDetailTally Is Nothing And String.IsNullOrEmpty(Value)) Then
                    mDetailTallyNew()
                    Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                    obj.pstrPreFixBack = Value
                End If
            End Set
        End Property

        Public Property pblnComma() As Boolean
            Get
                ' With no tally the getter reports True, so comma grouping reads as on by default.
                If _pobjDetailTally Is Nothing Then Return True
                Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                Return obj.pblnComma
            End Get
            Set(ByVal Value As Boolean)
                ' Like pshtDecimal, this is stored only on an existing tally and never creates
                ' one.
                If _pobjDetailTally IsNot Nothing Then

                    Dim obj As clsCtrlDetailTally = CType(_pobjDetailTally.pobjCtrl, clsCtrlDetailTally)
                    obj.pblnComma = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' 明細集計
        ''' </summary>
        ''' <remarks></remarks>
        Public Property pobjDetailTally() As clsControl

#End Region

#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' 明細グリッドブロック クラスコンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            ' The backing field of the auto-property is set directly. Assigning 0 to
            ' pshtSumRecordFlg drops any tally, so a new block starts without totals.
            _pshtIndexDspFlg = 1
            pshtSumRecordFlg = 0
            pintCheckLineCount = 1
        End Sub
        ''' <summary>
        ''' 明細グリッドブロック クラスコンストラクタ
        ''' </summary>
        ''' <param name="vshtRow">行</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal vshtRow As Short)
            ' Builds vshtRow columns with spreadsheet-style letters. intDir is the last letter, 0
            ' to 25, and intCntRow is the leading letter, where 0 means none. Three columns become
            ' A, B and C. At column 27 the candidate is Chr(91), which fails the intDir > 25 test,
            ' so the position rolls over to intCntRow 1 and intDir 0, giving "AA".
            Dim intChr As Integer
            Dim blnStrFlag As Boolean = False
            Dim intDir As Integer, intRow As Integer, intCntRow As Integer
            Dim strCol As String = ""
            Dim shtColumn As Short
            Dim intColumn As Integer
            Dim blnPercent As Boolean
            Dim objLine As clsColumnCtrl
            Dim asrtColumName() As String

            '初期化
            intColumn = 0
            _pshtIndexDspFlg = 1
            pshtSumRecordFlg = 0
            ' Only this constructor sets a line count, five rows. The parameterless constructor
            ' leaves it at the Integer default of 0.
            _pintLineCount = 5
            pintCheckLineCount = 1

            ' Sized vshtRow + 1 so that slot 0 can hold a placeholder while the real columns use
            ' indexes 1 to vshtRow.
            ReDim pobjColumn(vshtRow)

            ' The placeholder column that the rendering loop skips by starting at index 1.
            pobjColumn(intColumn) = New clsColumnCtrl("ダミー", 0)
            intDir = 0
            ReDim Preserve asrtColumName(vshtRow - 1)
            For intRow = 1 To vshtRow
                blnPercent = False
                ' Without a leading letter the candidate is a single letter, Chr(65 + intDir).
                ' Otherwise Chr(64 + intCntRow) supplies the leading letter, so intCntRow 1 gives
                ' "A".
                If intCntRow = 0 Then
                    strCol = Chr(65 + CDbl(intDir.ToString))
                Else
                    strCol = Chr(64 + CDbl(intCntRow.ToString)) & Chr(65 + CDbl(intDir.ToString))
                End If

                ' Keeps advancing the candidate until it is neither a name already given to an
                ' earlier column nor outside the A to Z range for the last letter.
                Do Until blnPercent
                    blnStrFlag = True
                    For intChr = 0 To intRow - 1
                        If asrtColumName(intChr) = strCol Then
                            blnStrFlag = False
                        End If
                    Next
                    ' An empty candidate, a repeated name or a last letter past Z moves to the
                    ' next position. Going beyond 26 wraps intDir back by 27 and increments the
                    ' leading letter.
                    If strCol = "" Or blnStrFlag = False Or intDir > 25 Then
                        intDir = intDir + 1
                        If intDir > 26 Then
                            intCntRow = intCntRow + 1
                            intDir = intDir - 27
                        End If
                        If intCntRow <= 0 Then
                            strCol = Chr(65 + CDbl(intDir.ToString))
                        Else
                            strCol = Chr(64 + CDbl(intCntRow.ToString)) & Chr(65 + CDbl(intDir.ToString))
                        End If
                    Else
                        blnPercent = True
                    End If
                Loop
                ' The name is recorded for the duplicate check of later columns. Each column is
                ' then created with the argument 2, while the placeholder used 0.
                asrtColumName(intRow - 1) = strCol
                pobjColumn(intRow) = New clsColumnCtrl(strCol, 2)
                intDir = intDir + 1
            Next
        End Sub
#End Region

#Region "関数"
        ''' <summary>
        ''' StringをByte変換する関数
        ''' </summary>
        ''' <param name="vstrValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function pdfLenB(ByVal vstrValue As String) As Integer
            'byte数チェック
            Dim bytMax As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(vstrValue)
            ' Counts bytes under Shift_JIS, where ASCII characters take one byte and full-width
            ' Japanese characters take two. So "AB" gives 2 and two full-width characters give 4.
            ' Passing Nothing makes GetByteCount throw.
            Return bytMax
        End Function
#End Region

#Region "列挙定数"
        ''' <summary>
        ''' <b>明細集計記録フラグ</b><br/>
        ''' <br/>
        ''' ※クラス：<see cref="clsBlockDetail">clsBlockDetail</see> の <see cref="clsBlockDetail.pshtSumRecordFlg">pshtSumRecordFlg</see> プロパティで使用する定数です。<br/>
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum enumSumRecodeFlag
            ''' <summary>なし</summary>
            none
            ''' <summary>集計記録</summary>
            sumRecode
        End Enum
#End Region

    End Class

    ''' <summary>
    ''' クラス：ダミーブロック
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class clsBlockDummy
        Inherits clsBlockBase

        '***********************************************
        'メンバ名    ：Sub New
        'イベント名  ：クラスコンストラクタ
        'チェック内容：
        '***********************************************
        Public Sub New()
            MyBase.New()
            ' Allocates two line slots, but only slot 0 receives a placeholder line; slot 1 stays
            ' Nothing.
            ReDim pobjLine(1)
            pobjLine(0) = New clsLineCtrlDummy()
        End Sub

#Region "ANDROID用"
        ''' <summary>
        ''' HTML配置用
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get
                ' A dummy block renders nothing in any output; all four properties return an empty
                ' string.
                Return ""
            End Get
        End Property
#End Region

#Region "携帯 出力用"
        ''' <summary>
        ''' HTML配置用(印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPrintLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' HTML配置用(pdf印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean, ByVal vintBlockNumber As Integer) As String
            Get
                Return ""
            End Get
        End Property
#End Region

    End Class


    ''' <summary>
    ''' コントロールクラス：ラベル
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class clsBlockLabel
        Inherits clsBlockBase

        ''' <summary>
        ''' Leaves every field unset. The style is created on first read through pobjLabelStyle, and
        ''' the other fields stay Nothing until they are assigned.
        ''' </summary>
        Public Sub New()

        End Sub

        '***********************************************
        'メンバ名    ：Sub New
        'イベント名  ：クラスコンストラクタ
        'チェック内容：
        '***********************************************
        Public Sub New(ByVal vstrTitle As String)
            ' The displayed text starts as a copy of the title and can change independently
            ' afterwards. The URL starts empty, so the label renders as plain text until a link is
            ' set.
            _pstrTitle = vstrTitle
            _pstrText = vstrTitle
            _pstrURL = ""
            _pblnStyleSet = False
            _pobjLabelStyle = New clsStyleBlockLabel
        End Sub

        '***********************************************
        'メンバ名    ：Clone
        'イベント名  ：クローン
        'チェック内容：
        '***********************************************
        Public Function Clone() As clsBlockLabel
            ' Copies the backing fields directly, the style as a copy of its own. A style that was
            ' never read is passed on as Nothing and is created on the copy's first read.
            Dim obj As clsBlockLabel
            obj = New clsBlockLabel
            obj.pstrID = _pstrID
            obj.pstrText = _pstrText
            obj.pstrTitle = _pstrTitle
            obj.pstrURL = _pstrURL
            obj.pblnStyleSet = _pblnStyleSet
            If _pobjLabelStyle IsNot Nothing Then obj.pobjLabelStyle = _pobjLabelStyle.Clone()
            Clone = obj
        End Function

#Region "ANDROID用"
        ''' <summary>
        ''' HTML配置用
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get
                Dim strHTMLCD As String
                Dim strTitle As String

                ' Builds a single div with no trailing newline and puts vstrTab in front of it
                ' only once. The text is inserted as it stands, without encoding.
                strHTMLCD = "<div>"
                strTitle = Me.pstrText
                If Not String.IsNullOrEmpty(Me.pstrURL) Then
                    ' When a URL is set, the text is placed into WFS_STR_HTML_LBL_LINK with the
                    ' URL as {0} and the text as {1}.
                    strHTMLCD += String.Format(WFS_STR_HTML_LBL_LINK, Me.pstrURL, strTitle)
                Else
                    strHTMLCD += strTitle
                End If
                strHTMLCD = strHTMLCD + "</div>"

                GetHTMLLayoutBlock = vstrTab & strHTMLCD
            End Get
        End Property
#End Region

#Region "携帯 出力用"
        ''' <summary>
        ''' HTML配置用(印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPrintLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Dim strHTMLCD As New StringBuilder

                Return strHTMLCD.ToString
            End Get
        End Property

        ''' <summary>
        ''' HTML配置用(pdf印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Dim strHTMLCD As New StringBuilder

                Return strHTMLCD.ToString
            End Get
        End Property

        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean, ByVal vintBlockNumber As Integer) As String
            Get

                Dim strHTMLCD As New StringBuilder

                Return strHTMLCD.ToString
            End Get
        End Property
#End Region

#Region "プロパティ"
        Private _pstrID As String
        Private _pstrTitle As String
        Private _pstrText As String
        Private _pstrURL As String
        Private _pblnStyleSet As Boolean
        Private _pobjLabelStyle As clsStyleBlockLabel
        Public Property pstrID() As String
            Get
                pstrID = _pstrID
            End Get
            Set(ByVal Value As String)
                _pstrID = Value
            End Set
        End Property

        Public Property pstrTitle() As String
            Get
                pstrTitle = _pstrTitle
            End Get
            Set(ByVal Value As String)
                _pstrTitle = Value
            End Set
        End Property

        Public Property pstrText() As String
            Get
                pstrText = _pstrText
            End Get
            Set(ByVal Value As String)
                _pstrText = Value
            End Set
        End Property

        Public Property pstrURL() As String
            Get
                pstrURL = _pstrURL
            End Get
            Set(ByVal Value As String)
                _pstrURL = Value
            End Set
        End Property

        Public Property pblnStyleSet() As Boolean
            Get
                pblnStyleSet = _pblnStyleSet
            End Get
            Set(ByVal Value As Boolean)
                _pblnStyleSet = Value
            End Set
        End Property

        Public Property pobjLabelStyle() As clsStyleBlockLabel
            Get
                ' Creates the style on first read, so callers never get Nothing from this getter
                ' even after the parameterless constructor or a Clone of an unread style.
                If _pobjLabelStyle Is Nothing Then _pobjLabelStyle = New clsStyleBlockLabel
                pobjLabelStyle = _pobjLabelStyle
            End Get
            Set(ByVal Value As clsStyleBlockLabel)
                _pobjLabelStyle = Value
            End Set
        End Property
#End Region

    End Class

    ''' <summary>
    ''' ブロッククラス：明細ブロック
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class clsBlockMultiLine
        Inherits clsBlockBase


#Region "ANDROID用"
        ''' <summary>
        ''' HTML配置用
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                ' Starts at index 1, skipping the placeholder in slot 0. Each MultiLine line
                ' renders itself one tab deeper than the block, and lines of any other type, or
                ' empty slots, add nothing.
                Dim strHTMLCD As New StringBuilder
                For intCol = 1 To UBound(pobjLine)
                    Dim objLine As clsLineCtrlBase = pobjLine(intCol)
                    If objLine Is Nothing OrElse objLine.penumLineType <> clsDefinition.enumLineType.MultiLine Then
                        Continue For
                    End If
                    strHTMLCD.Append(DirectCast(objLine, clsMultiLineCtrl).GetHTMLLayoutLine(vstrTab & vbTab, vblnPreview))
                Next

                Return strHTMLCD.ToString
            End Get
        End Property
#End Region


#Region "携帯 出力用"
        ''' <summary>
        ''' HTML配置用(印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPrintLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Dim strHTMLCD As New StringBuilder
                Return strHTMLCD.ToString
            End Get
        End Property

        ''' <summary>
        ''' HTML配置用(pdf印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Dim strHTMLCD As New StringBuilder
                Return strHTMLCD.ToString
            End Get
        End Property

        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean, _
                                                                        ByVal vintBlockNumber As Integer) As String
            Get

                Dim strHTMLCD As New StringBuilder
                Return strHTMLCD.ToString
            End Get
        End Property
#End Region

#Region "プロパティ"
        Private _pshtSize As Short
        Private _pshtTitleSize() As Short
        Private _pshtInputSize() As Short
        Private _pblnFullBrowser As Boolean
        ''' <summary>
        ''' 幅
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pshtSize() As Short
            Get
                pshtSize = _pshtSize
            End Get
            Set(ByVal Value As Short)
                _pshtSize = Value
            End Set
        End Property

        Public Property pshtTitleSize() As Short()
            Get
                Return _pshtTitleSize
            End Get
            Set(ByVal value As Short())
                ' Keeps the array at exactly ADVMULTILINEITEMMAX + 1 entries. A shorter array
                ' keeps its values and gets 150 in every new slot; a four-element array, for
                ' example, gets 150 at indexes 4 up to the maximum. A longer array is cut back by
                ' ReDim Preserve.
                _pshtTitleSize = value
                If value.Length - 1 <> clsDefinition.ADVMULTILINEITEMMAX Then
                    Dim intMax As Integer = value.Length
                    ReDim Preserve _pshtTitleSize(clsDefinition.ADVMULTILINEITEMMAX)
                    For intColumn As Integer = intMax To clsDefinition.ADVMULTILINEITEMMAX
                        _pshtTitleSize(intColumn) = 150
                    Next
                End If
            End Set
        End Property
        Public Property pshtInputSize() As Short()
            Get
                Return _pshtInputSize
            End Get
            Set(ByVal value As Short())
                ' Same resizing as pshtTitleSize, but new slots get the input default of 110.
                _pshtInputSize = value
                If value.Length - 1 <> clsDefinition.ADVMULTILINEITEMMAX Then
                    Dim intMax As Integer = value.Length

                    ReDim Preserve _pshtInputSize(clsDefinition.ADVMULTILINEITEMMAX)
                    For intColumn As Integer = intMax To clsDefinition.ADVMULTILINEITEMMAX
                        _pshtInputSize(intColumn) = 110
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' 検索タイプ登録
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pblnFullBrowser() As Boolean
            Get
                pblnFullBrowser = _pblnFullBrowser
            End Get
            Set(ByVal Value As Boolean)
                _pblnFullBrowser = Value
            End Set
        End Property

        ''' <summary>
        ''' テーブル名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Property pstrTableName(Optional ByVal vobjForm As clsForm = Nothing) As String
            Get
                ' The table name is not stored on the block. Reads and writes go to the form that
                ' is passed in, or to pobjAdvForm when none is given, so every block on one form
                ' sees the same name.
                Dim objForm As clsForm = IIf(vobjForm Is Nothing, pobjAdvForm, vobjForm)
                Return objForm.pstrTableName
            End Get
            Set(ByVal value As String)
                Dim objForm As clsForm = IIf(vobjForm Is Nothing, pobjAdvForm, vobjForm)
                objForm.pstrTableName = value
            End Set
        End Property
        Public Overrides Property pstrXMLSaveTableName() As String
            Get
                ' Always returns Nothing, and the setter discards its value, so this block never
                ' contributes a table name of its own to the saved XML.
                Return Nothing
            End Get
            Set(ByVal value As String)
            End Set
        End Property

#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' 明細ブロック クラスコンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' 明細ブロック クラスコンストラクタ（各行１項目、幅指定なし）
        ''' </summary>
        ''' <param name="vshtLine">行</param>
        Sub New(ByVal vshtLine As Short)
            Me.New(vshtLine, 1, 0)
        End Sub
        ''' <summary>
        ''' 明細ブロック クラスコンストラクタ
        ''' </summary>
        ''' <param name="vshtLine">行</param>
        ''' <param name="vshtItem">列</param>
        ''' <param name="vshtSize">幅</param>
        ''' <remarks></remarks>
        Sub New(ByVal vshtLine As Short, ByVal vshtItem As Short, ByVal vshtSize As Short)
            ' Builds vshtLine lines, each with vshtItem items, and names every line "項目" plus the
            ' form-wide control counter. With the counter at 5 and three lines, the names are 項目5,
            ' 項目6 and 項目7, and the counter ends at 8. pobjAdvForm must therefore be available
            ' before this constructor runs.
            Dim blnStrFlag As Boolean = False
            Dim blnPercent As Boolean = False
            Dim intColumn As Integer
            Dim shtNo As Short
            Dim strNo As String = ""
            Dim asrtFolder() As String
            Dim strFolderName As String = ""

            'タイトルの初期化
            ReDim _pshtTitleSize(clsDefinition.ADVMULTILINEITEMMAX)
            ReDim _pshtInputSize(clsDefinition.ADVMULTILINEITEMMAX)
            ' Index 0 of both size arrays stays 0; the item sizes start at index 1 with the
            ' defaults 150 for titles and 110 for inputs.
            For intColumn = 1 To clsDefinition.ADVMULTILINEITEMMAX
                _pshtTitleSize(intColumn) = 150
                _pshtInputSize(intColumn) = 110
            Next

            '改行時のコントロールの幅
            '明細にある分だけコントロールを作成
            ReDim pobjLine(vshtLine)
            ' Slot 0 holds a DummyLine placeholder, which the layout loop skips because of both
            ' its index and its type.
            pobjLine(0) = New clsMultiLineCtrl("ダミー", clsDefinition.enumLineType.DummyLine, 1)
            _pshtSize = vshtSize

            'フォルダー名を重複しないように設定
            ReDim Preserve asrtFolder(vshtLine - 1)
            'ページに存在するフォルダ数だけ繰り返し
            For intColumn = 1 To vshtLine
                blnPercent = False
                ' The candidate name comes from the shared counter, so lines get names that follow
                ' on from controls already numbered on the form.
                strFolderName = "項目" & pobjAdvForm.pintControlIDCnt.ToString
                'フォルダ名が使用されているので、違う名前を付与する
                Do Until blnPercent
                    blnStrFlag = True
                    For shtNo = 0 To intColumn - 1
                        If asrtFolder(shtNo) = strFolderName Then
                            blnStrFlag = False
                        End If
                    Next

                    ' On a clash with a name given earlier in this block, the counter moves
                    ' forward and the loop tests the new name again.
                    If blnStrFlag = False Then
                        pobjAdvForm.pintControlIDCnt += 1
                        strFolderName = "項目" & pobjAdvForm.pintControlIDCnt.ToString
                    Else
                        blnPercent = True
                    End If
                Loop

                asrtFolder(intColumn - 1) = strFolderName
                ' The line is named from the current counter, which equals the accepted candidate.
                ' The counter then advances so that the next line and the next control on the form
                ' start from a new number.
                pobjLine(intColumn) = New clsMultiLineCtrl("項目" & pobjAdvForm.pintControlIDCnt.ToString, clsDefinition.enumLineType.MultiLine, vshtItem)
                pobjAdvForm.pintControlIDCnt += 1
            Next
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' XmlRoot fixes the element name used when this block is serialized. The TypeConverter,
    ''' together with the Category and PropertyDisplayName attributes below, controls how the
    ''' properties appear in a property grid.
    ''' </summary>
    <Serializable(),
        XmlRoot("clsBlockLine"),
        TypeConverter(GetType(PropertyDisplayConverter))> _
    Public Class clsBlockLine
        Inherits clsBlockBase

#Region "コンストラクタ"
        ''' <summary>
        ''' インスタンス作成時に空のメニューの配列を作る
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            MyBase.New()
        End Sub

        Sub New(ByVal vshtLine As Short)

            ' Only slot 0 is filled, with a placeholder line; slots 1 to vshtLine stay Nothing.
            ReDim _pobjLine(vshtLine)
            _pobjLine(0) = New clsLineCtrl("ダミー", 0)
            For intCol = 1 To vshtLine
                ' Reserves one control number per line on the form-wide counter, so vshtLine 4
                ' advances it by 4 even though no line objects are created here.
                pobjAdvForm.pintControlIDCnt += 1
            Next


        End Sub

#End Region

#Region "ANDROID用"
        ''' <summary>
        ''' HTML配置用
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get
                Return ""
            End Get
        End Property
#End Region


#Region "携帯 出力用"
        ''' <summary>
        ''' HTML配置用(印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPrintLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Return ""
            End Get
        End Property

        ''' <summary>
        ''' HTML配置用(pdf印刷用)
        ''' </summary>
        ''' <param name="vstrTab"></param>
        ''' <param name="vblnPreview"></param>
        ''' <returns></returns>
        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean) As String
            Get

                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, ByVal vblnPreview As Boolean, _
                                                         ByVal vintBlockNumber As Integer) As String
            Get

                Return ""
            End Get
        End Property
#End Region

#Region "プロパティ"
        Private _pstrID As String
        Private _pstrTitle As String

        ''' <summary>
        ''' ブロックに対するコントロールのID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("ブロック"), _
        XmlElement("pstrID"), _
        PropertyDisplayName("コントロールID")> _
        Public Property pstrID() As String
            Get
                pstrID = _pstrID
            End Get
            Set(ByVal Value As String)
                _pstrID = Value
            End Set
        End Property


        ''' <summary>
        ''' ブロックに対するコントロールの名前
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("ブロック"), _
        XmlElement("pstrTitle"), _
        PropertyDisplayName("コントロール名")> _
        Public Property pstrTitle() As String
            Get
                pstrTitle = _pstrTitle
            End Get
            Set(ByVal Value As String)
                _pstrTitle = Value
            End Set
        End Property


        ''' <summary>
        ''' 行
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <PropertyDisplayName("行"), XmlElement("pobjLine"), Category("ブロック")> _
        Public Overloads Property pobjLine() As clsLineCtrl()
            Get
                ' Overloads exposes the shared _pobjLine storage as a clsLineCtrl() array, giving
                ' serialization and the property grid the concrete line type.
                pobjLine = _pobjLine
            End Get
            Set(ByVal Value As clsLineCtrl())
                _pobjLine = Value
            End Set
        End Property

#End Region

    End Class


End Namespace
