' Models one detail line of a layout as a title cell stacked over a column of equally spaced
' detail rows, and handles its geometry, painting, hit testing and the single detail control it
' can hold. Position is derived from the parent block and the line number unless pshtX has been
' set explicitly, and the input area is always placed just below the title, so the title height
' must be known before anything reads pshtInputY. pGetLayout measures preferred title and input
' sizes from the style and text, pSetLayout applies a chosen size and passes it on to each held
' control, and pPaint draws the line from the stored sizes. Controls live in pobjCtrl slots 1 to
' pshtCtrlCnt; each slot is an item whose own array holds the edit control at index 1.
' pChkContains writes its result into the shared pobjAdvSelect state, while pChkPoint only returns
' a code.
Option Strict Off
Option Explicit On

Imports System.Drawing


Imports System.Xml.Serialization
Imports AdvFormEditor.Entity

Namespace View.Line
''' <summary>
''' Serializable lets instances go through .NET serialization. The XmlElement names below matter
''' only to XmlSerializer, which writes public read/write properties and skips read-only derived
''' ones such as pshtTitleX and pshtInputY.
''' </summary>
<Serializable()> Public Class clsAdvDetailLineCtrl
    Inherits clsAdvLineCtrlBase

    ''' <summary>
    ''' Index inside each item's own pobjCtrl array where the edit control is kept. The other
    ''' methods index that array with a literal 1, which matches this value, so both must change
    ''' together.
    ''' </summary>
    Public Const ITEMINDEX As Integer = 1

    '増加データ***********************************************************************
    Public Overrides Property pshtX() As Short
        Get
            ' While the override is unset, X is computed from the parent block, so the line moves
            ' with its block. Once the setter has run (mInit, pSetLayout or pCopy), the stored
            ' value is used instead, and nothing here resets it to Nothing.
            If Not _pshtX.HasValue Then
                Return pobjParentBlock.pobjBlock.pshtX + 2 + (151 * (pintLineNumber - 1)) + 20
            Else
                Return _pshtX

            End If
        End Get
        Set(ByVal Value As Short)
            _pshtX = Value
        End Set
    End Property
    ''' <summary>
    ''' Nullable so that "never set" can be told apart from an explicit 0.
    ''' </summary>
    Private _pshtX As Short? = Nothing
    ''' <summary>
    ''' Always two pixels below the parent block's top and never stored, so every detail line in a
    ''' block shares the same top edge.
    ''' </summary>
    Public Overrides ReadOnly Property pshtY() As Short
        Get
            Return pobjParentBlock.pobjBlock.pshtY + 2
        End Get
    End Property
    '各パーツ用 タイトル部のプロパティ
    <XmlElement("pshtTitleX")> Public ReadOnly Property pshtTitleX() As Short
        Get
            ' The title cell's origin is the line origin itself.
            Return pshtX
        End Get
    End Property
    <XmlElement("pshtTitleY")> Public ReadOnly Property pshtTitleY() As Short
        Get
            Return pshtY
        End Get
    End Property
    ''' <summary>
    ''' Set only through mInit, pSetLayout or the setter; mInit gives it 149.
    ''' </summary>
    Private _pshtTitleWidth As Short
    <XmlElement("pshtTitleWidth")> Public Property pshtTitleWidth() As Short
        Get
            Return _pshtTitleWidth
        End Get
        Set(ByVal Value As Short)
            _pshtTitleWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Both mInit and pSetLayout store two less than the title size they are given.
    ''' </summary>
    Private _pshtTitleHeight As Short
    <XmlElement("pshtTitleHeight")> Public Property pshtTitleHeight() As Short
        Get
            Return _pshtTitleHeight
        End Get
        Set(ByVal Value As Short)
            _pshtTitleHeight = Value
        End Set
    End Property
    '各パーツ用 入力部のプロパティ
    <XmlElement("pshtInputX")> Public ReadOnly Property pshtInputX() As Short
        Get
            ' The input area shares the title's left edge.
            Return pshtTitleX
        End Get
    End Property
    <XmlElement("pshtInputY")> Public ReadOnly Property pshtInputY() As Short
        Get
            ' Example: pshtY 12 and title height 26 put the input area at 12 + 26 + 2 = 40.
            ' Changing the title height therefore moves the whole input area and every control
            ' laid out from it.
            Return pshtTitleY + _pshtTitleHeight + 2
        End Get
    End Property
    Private _pshtInputWidth As Short
    <XmlElement("pshtInputWidth")> Public Property pshtInputWidth() As Short
        Get
            Return _pshtInputWidth
        End Get
        Set(ByVal Value As Short)
            _pshtInputWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' pSetLayout reads this for the controls' height without changing it, so it keeps the value
    ''' set by mInit or pCopy.
    ''' </summary>
    Private _pshtInputHeight As Short
    <XmlElement("pshtInputHeight")> Public Property pshtInputHeight() As Short
        Get
            Return _pshtInputHeight
        End Get
        Set(ByVal Value As Short)
            _pshtInputHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of detail rows. pPaint draws this many row bands and hands the same number to each
    ''' control as pshtLineNum.
    ''' </summary>
    Private _pshtDetailCtrlCnt As Short
    <XmlElement("pshtDetailCtrlCnt")> Public Property pshtDetailCtrlCnt() As Short
        Get
            Return _pshtDetailCtrlCnt
        End Get
        Set(ByVal Value As Short)
            _pshtDetailCtrlCnt = Value
        End Set
    End Property
    '***********************************************************************************

    Public Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, _
                     ByVal vshtHeight As Short, ByVal vshtTitleSize As Short, ByVal vshtDetailLine As Short)
        'ラインステータス初期化
        pshtX = vshtX
        ' X was pinned just above, so a line set up here no longer follows its block's X; Y still
        ' does, because it is always derived.
        pshtWidth = vshtWidth
        pshtHeight = vshtHeight
        'タイトル部初期化（各パーツ用）
        _pshtTitleWidth = 149
        ' Title width is fixed at 149 whatever vshtWidth is, and the input width copies it. The
        ' title height is two pixels less than the requested title size.
        _pshtTitleHeight = vshtTitleSize - 2
        '入力部初期化（各パーツ用）
        _pshtInputWidth = _pshtTitleWidth

        ' Example: vshtHeight 100 and vshtTitleSize 28 give title height 26 and input height 100 -
        ' 28 - 1 = 71.
        _pshtInputHeight = vshtHeight - vshtTitleSize - 1

        '明細行数（各パーツ用）
        _pshtDetailCtrlCnt = vshtDetailLine
        'ライン種類
        pshtType = 2
        'ラインキンド
        pshtKind = 3
    End Sub
    ''' <summary>
    ''' Hit test used for selection: returns whether the point falls on this line and records in
    ''' pobjAdvSelect which control, if any, was hit. With no column entity it returns False and
    ''' leaves the selection untouched.
    ''' </summary>
    Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        Dim r As Rectangle
        Dim r2 As Rectangle

        'ライン内にコントロールが存在するか

        Dim blnRtn As Boolean = False
        Dim objCol As Entity.Item.clsColumn


        'Entity 項目エンティティの中から該当ラインのColumn情報を取得
        objCol = pobjEntLine.pobjColumn

        If Not IsNothing(objCol) Then
            ' Calculated columns skip the control tests entirely and are tested only as a whole
            ' line, in the Else branch.
            If objCol.pblnCalc = False Then

                If pshtCtrlCnt > 0 Then

                    Dim intCtrlIndex As Short

                    ' The first hit wins, in slot order, because of the Exit For below.
                    For intCtrlIndex = 1 To pshtCtrlCnt

                        ' Items with no inner array are skipped; slot 0 is never tested because
                        ' the loop starts at 1.
                        If Not pobjCtrl(intCtrlIndex).pobjCtrl Is Nothing Then


                            ' Only the edit control at item index 1 is tested.
                            If pobjCtrl(intCtrlIndex).pobjCtrl(1).pobjCtrl.pChkContains(vintX, vintY) Then

                                '選択状態を設定（選択コントロール値）
                                pobjAdvSelect.pshtSelectCtrl = intCtrlIndex

                                '選択状態を設定（明細行のインデックス）
                                pobjAdvSelect.pshtSelectLineItem = 0
                                pobjAdvSelect.pshtSelectCtrlType = pobjCtrl(intCtrlIndex).pobjCtrl(1).pobjCtrl.pshtType

                                '選択状態を設定（選択範囲矩形）
                                pobjAdvSelect.prcSelectRect.X = pshtX
                                ' The recorded rectangle covers the line minus the title band.
                                ' Example: a line at Y 12 with height 120 and title height 26
                                ' gives a rectangle starting at Y 38 with height 94.
                                pobjAdvSelect.prcSelectRect.Y = pshtY + pshtTitleHeight
                                pobjAdvSelect.prcSelectRect.Width = pshtWidth
                                pobjAdvSelect.prcSelectRect.Height = pshtHeight - pshtTitleHeight



                                blnRtn = True

                                Exit For
                            End If

                        End If

                    Next

                End If

                ' When no control was hit, or there are no controls, the control selection is
                ' cleared before falling back to the whole-line rectangle, so a control index from
                ' an earlier click does not remain.
                If blnRtn = False Then
                    pobjAdvSelect.pshtSelectCtrl = 0
                    pobjAdvSelect.pshtSelectCtrlType = 0
                    '選択状態を設定（明細行のインデックス）
                    pobjAdvSelect.pshtSelectLineItem = 0
                    '선택 범위 설정 (구형)
                    r.X = pshtX
                    r.Y = pshtY
                    r.Width = pshtWidth
                    r.Height = pshtHeight
                    ' Rectangle.Contains includes the left and top edges but excludes X + Width
                    ' and Y + Height.
                    blnRtn = r.Contains(vintX, vintY)

                    ' The selection rectangle is replaced only on a hit, so on a miss it keeps
                    ' whatever an earlier test stored.
                    If blnRtn = True Then
                        pobjAdvSelect.prcSelectRect = r

                    End If

                End If

            Else
                ' Same whole-line test as above, but the control index is cleared without looking
                ' at any controls.
                pobjAdvSelect.pshtSelectCtrl = 0
                pobjAdvSelect.pshtSelectCtrlType = 0
                '選択状態を設定（明細行のインデックス）
                pobjAdvSelect.pshtSelectLineItem = 0
                '선택 범위 설정 (구형)
                r2.X = pshtX
                r2.Y = pshtY
                r2.Width = pshtWidth
                r2.Height = pshtHeight
                blnRtn = r2.Contains(vintX, vintY)

                If blnRtn = True Then
                    pobjAdvSelect.prcSelectRect = r2

                End If

            End If
        End If

        pChkContains = blnRtn

    End Function

    ''' <summary>
    ''' Classifies the point rather than selecting it. It returns the positive code of the first
    ''' control that claims the point; otherwise 3 for the line body, 4 for a calculated column that
    ''' has a calc control, and 0 when the point is outside. Selection state is not touched.
    ''' </summary>
    Public Overrides Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
        Dim objCol As Entity.Item.clsColumn
        Dim shtRtn As Short = 0

        Dim r As Rectangle
        Dim intCtrlIndex As Short
        Dim objCtrl As Control.clsAdvDetailCtrlBase


        'Entity 項目エンティティの中から該当ラインのColumn情報を取得
        objCol = pobjEntLine.pobjColumn


        If pshtCtrlCnt > 0 Then

            ' Each control reports its own code, and the loop stops at the first positive one, so
            ' earlier slots take precedence.
            For intCtrlIndex = 1 To pshtCtrlCnt

                'コントロール取得
                objCtrl = pobjCtrl(intCtrlIndex).pobjCtrl(1).pobjCtrl

                'コントロール内にカーソルが位置しているか判定
                shtRtn = objCtrl.pChkPoint(vintX, vintY)

                'カーソルが位置していたらループ終了
                If shtRtn > 0 Then
                    Exit For
                End If

            Next

        End If

        If shtRtn = 0 Then
            '選択範囲を設定
            r.X = pshtX
            r.Y = pshtY
            r.Width = pshtWidth
            r.Height = pshtHeight

            ' Example: for a line at X 10 with width 151, X 160 is inside and X 161 is outside,
            ' because Contains excludes the right edge.
            If r.Contains(vintX, vintY) Then
                'ラインの出力情報設定なし
                shtRtn = 3
                ' The column entity is checked for Nothing here, so a missing column yields 3
                ' rather than an error.
                If Not IsNothing(objCol) AndAlso objCol.pblnCalc AndAlso Not IsNothing(objCol.pobjCalcCtrl) Then
                    shtRtn = 4

                End If

            End If

        End If

        pChkPoint = shtRtn

    End Function

    ''' <summary>
    ''' Paints the title cell, then the detail row bands (with a calc placeholder on each row for
    ''' calculated columns), then disposes its own drawing objects, and finally asks each held
    ''' control to paint itself. objCol is used without a Nothing check, so a column entity must
    ''' exist before painting.
    ''' </summary>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs)
        '※オブジェクト配列版
        Dim objFontItem As Font
        Dim objFontDetail As Font
        Dim objFontPreFix As Font

        Dim objFontStyle As FontStyle
        Dim objFontStyleDetail As FontStyle
        Dim objBorderBrush As SolidBrush
        Dim objBackBrush As SolidBrush
        Dim objTitleFontBrush As SolidBrush

        Dim objTitleFormat As StringFormat
        Dim objInputFormat As StringFormat
        Dim objTitleFormatVertical As StringFormat

        Dim objBorderPen As Pen
        Dim objBorderPen2 As Pen
        Dim objDetailBandPen As Pen

        Dim r As Rectangle
        Dim rCalc As Rectangle
        Dim rd As RectangleF
        Dim rdBack As RectangleF
        Dim rf As RectangleF
        Dim rfCalc As RectangleF
        Dim objInputBackBrush As SolidBrush
        Dim objInputInBackBrush As SolidBrush
        Dim objInputFontBrush As SolidBrush

        Dim objCol As Entity.Item.clsColumn
        Dim objAdv As Control.clsAdvDetailCtrlBase

        Dim shtDetailLineCtrlCnt As Short

        Dim intRed As Integer
        Dim intGreen As Integer
        Dim intBlue As Integer
        Dim intPreFixWidth As Integer = 0
        Dim intPostFixWidth As Integer = 0
        Dim labelPrefixWidth As SizeF
        Dim labelPostfixWidth As SizeF

        'ラインデータの取得
        Dim intRowCnt As Short = 1

        objCol = pobjEntLine.pobjColumn

        '枠を描画するためのＰｅｎを作成（1px）
        objBorderPen = New Pen(SystemColors.Control, 1.0F)

        ' A lighter full border plus darker top and left lines gives each cell a sunken edge.
        objBorderPen2 = New Pen(SystemColors.ControlDark, 1.0F)

        ' pshtMust 0 selects the optional-input style set and any other value selects the
        ' mandatory set, for background, font, alignment and text colour alike.
        If objCol.pshtMust = 0 Then
            ' Colour strings are read from index 1 as three two-digit hex pairs, so the first
            ' character is skipped. Example: "#FF8000" gives red 255, green 128 and blue 0. A
            ' string shorter than seven characters makes Substring throw.
            intRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptInputColor.Substring(1, 2), Long)
            intGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptInputColor.Substring(3, 2), Long)
            intBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptInputColor.Substring(5, 2), Long)
        Else
            intRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustInputColor.Substring(1, 2), Long)
            intGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustInputColor.Substring(3, 2), Long)
            intBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustInputColor.Substring(5, 2), Long)
        End If

        objBackBrush = New SolidBrush(Color.FromArgb(intRed, intGreen, intBlue))

        ' The outline drawn next reaches one pixel further right and down than this fill.
        vArgs.Graphics.FillRectangle(objBackBrush, pshtTitleX, pshtTitleY, pshtTitleWidth, pshtTitleHeight)

        vArgs.Graphics.DrawRectangle(objBorderPen, pshtTitleX, pshtTitleY, pshtTitleWidth, pshtTitleHeight)
        ' The dark lines stop one pixel short of the far corner, so they end on the last filled
        ' row and column.
        vArgs.Graphics.DrawLine(objBorderPen2, pshtTitleX, pshtTitleY, pshtTitleX, (pshtTitleY + pshtTitleHeight) - 1)
        vArgs.Graphics.DrawLine(objBorderPen2, pshtTitleX, pshtTitleY, pshtTitleX + pshtTitleWidth - 1, pshtTitleY)

        objTitleFormat = New System.Drawing.StringFormat
        objTitleFormatVertical = New System.Drawing.StringFormat

        ' Vertically centred, left-aligned format, used later for the prefix and suffix labels.
        objTitleFormatVertical.LineAlignment = StringAlignment.Center
        objTitleFormatVertical.Alignment = StringAlignment.Near
        objTitleFormat.LineAlignment = StringAlignment.Center



        ' An unrecognised decoration falls back to Regular, and an unrecognised alignment falls
        ' back to Center.
        If objCol.pshtMust = 0 Then
            Select Case pobjAdvForm.pobjStyle.pstrCtrlOptFontDecoration
                Case "bold"
                    objFontStyle = FontStyle.Bold
                Case "underline"
                    objFontStyle = FontStyle.Underline
                Case "italic"
                    objFontStyle = FontStyle.Italic
                Case "normal"
                    objFontStyle = FontStyle.Regular
                Case Else
                    objFontStyle = FontStyle.Regular
            End Select

            Select Case pobjAdvForm.pobjStyle.pstrCtrlOptAlign
                Case "right"
                    objTitleFormat.Alignment = StringAlignment.Far
                Case "center"
                    objTitleFormat.Alignment = StringAlignment.Center
                Case "left"
                    objTitleFormat.Alignment = StringAlignment.Near
                Case Else
                    objTitleFormat.Alignment = StringAlignment.Center
            End Select

            ' When the face or size equals the fixed sentinel string, the default face and size 12
            ' are used; a size that is not numeric makes CSng throw. Pixel units keep the glyph
            ' size independent of screen DPI.
            objFontItem = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontSize, "12").ToString), objFontStyle, GraphicsUnit.Pixel)

            intRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptFontColor.Substring(1, 2), Long)
            intGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptFontColor.Substring(3, 2), Long)
            intBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptFontColor.Substring(5, 2), Long)
        Else


            Select Case pobjAdvForm.pobjStyle.pstrCtrlMustFontDecoration
                Case "bold"
                    objFontStyle = FontStyle.Bold
                Case "underline"
                    objFontStyle = FontStyle.Underline
                Case "italic"
                    objFontStyle = FontStyle.Italic
                Case "normal"
                    objFontStyle = FontStyle.Regular
                Case Else
                    objFontStyle = FontStyle.Regular
            End Select

            Select Case pobjAdvForm.pobjStyle.pstrCtrlMustAlign
                Case "right"
                    objTitleFormat.Alignment = StringAlignment.Far
                Case "center"
                    objTitleFormat.Alignment = StringAlignment.Center
                Case "left"
                    objTitleFormat.Alignment = StringAlignment.Near
                Case Else
                    objTitleFormat.Alignment = StringAlignment.Center
            End Select

            objFontItem = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontSize, "12").ToString), objFontStyle, GraphicsUnit.Pixel)

            intRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(1, 2), Long)
            intGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(3, 2), Long)
            intBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(5, 2), Long)

        End If

        ' Format for the calc placeholder text: centred vertically, with horizontal alignment
        ' taken from the general control style.
        objInputFormat = New System.Drawing.StringFormat
        objInputFormat.LineAlignment = StringAlignment.Center

        Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
            Case "bold"
                objFontStyleDetail = FontStyle.Bold
            Case "underline"
                objFontStyleDetail = FontStyle.Underline
            Case "italic"
                objFontStyleDetail = FontStyle.Italic
            Case "normal"
                objFontStyleDetail = FontStyle.Regular
            Case Else
                objFontStyleDetail = FontStyle.Regular
        End Select

        Select Case pobjAdvForm.pobjStyle.pstrCtrlAlign
            Case "right"
                objInputFormat.Alignment = StringAlignment.Far
            Case "center"
                objInputFormat.Alignment = StringAlignment.Center
            Case "left"
                objInputFormat.Alignment = StringAlignment.Near
            Case Else
                objInputFormat.Alignment = StringAlignment.Center
        End Select
        'ラベルのフォント設定
        objFontDetail = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, CSng("12"), objFontStyleDetail, GraphicsUnit.Pixel)

        ' intRed, intGreen and intBlue still hold the title font colour from the branch above, so
        ' this brush must be created before those variables are overwritten below.
        objTitleFontBrush = New SolidBrush(Color.FromArgb(intRed, intGreen, intBlue))

        rf.X = pshtTitleX
        rf.Y = pshtTitleY

        rf.Width = pshtTitleWidth
        rf.Height = pshtTitleHeight

        ' Each "|" in the title becomes a line break, so one title can span several lines within
        ' the cell.
        vArgs.Graphics.DrawString(objCol.pstrTitle.Replace("|", vbNewLine), objFontItem, objTitleFontBrush, rf, objTitleFormat)

        '詳細部 背景色
        shtDetailLineCtrlCnt = _pshtDetailCtrlCnt

        Dim intDetailLineWidth As Short

        intDetailLineWidth = 1

        objDetailBandPen = New Pen(SystemColors.GrayText, intDetailLineWidth)

        intRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(1, 2), Long)
        intGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(3, 2), Long)
        intBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(5, 2), Long)
        objInputBackBrush = New SolidBrush(Color.FromArgb(intRed, intGreen, intBlue))

        objInputInBackBrush = New SolidBrush(Color.White)

        ' The prefix and suffix font takes its face and size from the general control style but
        ' the decoration chosen for the title above.
        objFontPreFix = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), objFontStyle, GraphicsUnit.Pixel)

        'フォント色を取得・設定
        intRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2), Long)
        intGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2), Long)
        intBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2), Long)

        ' Used to draw the prefix and suffix text in the control font colour.
        objBorderBrush = New SolidBrush(Color.FromArgb(intRed, intGreen, intBlue))

        objInputFontBrush = New SolidBrush(SystemColors.GrayText)

        ' Each band is 26 - 2 = 24 pixels tall and bands start 26 apart, leaving a 2-pixel gap.
        ' With three rows and input Y 40, the bands start at 40, 66 and 92.
        r.X = pshtInputX
        r.Y = pshtInputY
        r.Width = _pshtInputWidth
        ' A detail count of 0 draws no bands and no calc placeholders.
        r.Height = 26 - intDetailLineWidth * 2

        '明細の枠線を順次描画
        For intRowCnt = 1 To shtDetailLineCtrlCnt
            'バンド枠線描画

            vArgs.Graphics.FillRectangle(objInputBackBrush, r)

            vArgs.Graphics.DrawRectangle(objBorderPen, r)

            vArgs.Graphics.DrawLine(objBorderPen2, r.X, r.Y, r.X, r.Y + r.Height - intDetailLineWidth)
            vArgs.Graphics.DrawLine(objBorderPen2, r.X, r.Y, r.X + r.Width - intDetailLineWidth, r.Y)

            'ラインの入力部Y座標を増加
            r.Y = r.Y + 26

            ' Calc decoration is drawn on every row. Row n's placeholder top is input Y + 2 + 26 *
            ' (n - 1), computed independently of r.Y, which has already advanced.
            If Not IsNothing(objCol) AndAlso objCol.pblnCalc AndAlso Not IsNothing(objCol.pobjCalcCtrl) Then
                If objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixFore <> "" Then
                    labelPrefixWidth = vArgs.Graphics.MeasureString(objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixFore, objFontPreFix)
                    ' The measured width is rounded into an Integer under Option Strict Off; for
                    ' example, 20.4 measured gives 21.4, stored as 21. The value is kept between
                    ' rows, and each row measures the same text again.
                    intPreFixWidth = labelPrefixWidth.Width + 1
                    rd.X = pshtInputX + 1 + intDetailLineWidth
                    rd.Y = pshtInputY + 2 + (26 * (intRowCnt - 1))
                    rd.Width = intPreFixWidth
                    rd.Height = 22 - intDetailLineWidth
                    vArgs.Graphics.DrawString(objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixFore, objFontPreFix, objBorderBrush, rd, objTitleFormatVertical)
                End If

                If (objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixBack) <> "" Then
                    labelPostfixWidth = vArgs.Graphics.MeasureString(objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixBack, objFontPreFix)
                    intPostFixWidth = labelPostfixWidth.Width + 1
                End If

                ' The placeholder box starts after the prefix width and is 93 wide (100 - 7) and
                ' 21 tall. Example: input X 10 and prefix width 21 put it at X 33.
                rCalc.X = pshtInputX + 2 + intPreFixWidth
                rCalc.Y = pshtInputY + 2 + (26 * (intRowCnt - 1))
                rCalc.Width = 100 - intDetailLineWidth * 7
                rCalc.Height = 22 - intDetailLineWidth

                rfCalc.X = rCalc.X
                rfCalc.Y = rCalc.Y
                rfCalc.Width = rCalc.Width
                rfCalc.Height = rCalc.Height

                vArgs.Graphics.FillRectangle(objInputInBackBrush, rCalc)
                vArgs.Graphics.DrawRectangle(objDetailBandPen, rCalc)
                ' A fixed placeholder label is drawn in grey in place of a value.
                vArgs.Graphics.DrawString("（　計算結果　）", objFontDetail, objInputFontBrush, rfCalc, objInputFormat)

                If (objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixBack) <> "" Then
                    ' The suffix sits right after the box. Example: input X 10, prefix 21 and box
                    ' width 93 give X 10 + 21 + 2 + 93 + 1 = 127.
                    rdBack.X = pshtInputX + intPreFixWidth + 2 + rCalc.Width + intDetailLineWidth
                    rdBack.Y = pshtInputY + 2 + (26 * (intRowCnt - 1))

                    rdBack.Width = intPostFixWidth
                    rdBack.Height = 22 - intDetailLineWidth

                    vArgs.Graphics.DrawString(objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixBack, objFontPreFix, objBorderBrush, rdBack, objTitleFormatVertical)

                End If
            End If


        Next intRowCnt

        '生成したフォントを破棄
        objTitleFontBrush.Dispose()
        ' Brushes, pens and fonts made above are released here, before the held controls paint,
        ' since those controls receive only the event arguments and their entity.
        objBorderBrush.Dispose()
        objInputFontBrush.Dispose()
        objTitleFormat.Dispose()
        objTitleFormatVertical.Dispose()
        objFontItem.Dispose()
        objFontPreFix.Dispose()
        objFontDetail.Dispose()
        objBackBrush.Dispose()
        objInputBackBrush.Dispose()
        objInputInBackBrush.Dispose()
        objDetailBandPen.Dispose()
        objBorderPen.Dispose()
        objBorderPen2.Dispose()


        '###### コントロールの描画処理 ######

        If pshtCtrlCnt > 0 Then

            For intCtrlIndex As Short = 1 To pshtCtrlCnt

                If Not pobjCtrl(intCtrlIndex).pobjCtrl Is Nothing Then

                    objAdv = pobjCtrl(intCtrlIndex).pobjCtrl(1).pobjCtrl
                    ' Each control is told the row count before it paints.
                    objAdv.pshtLineNum = _pshtDetailCtrlCnt
                    ' The control paints from its own layout plus the control entity held by the
                    ' same edit-control wrapper.
                    objAdv.pPaint(vArgs, pobjCtrl(intCtrlIndex).pobjCtrl(1).pobjEntControl.pobjCtrl)

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Ensures pobjCtrl exists with an unused slot 0 before the first control is added, so that
    ''' real controls start at slot 1, as every loop here expects.
    ''' </summary>
    Public Sub AddDummyCtrl()
        If pobjCtrl Is Nothing Then
            ReDim Preserve pobjCtrl(0)
            pobjCtrl(0) = Nothing

        ElseIf pobjCtrl(0) Is Nothing Then
            pobjCtrl(0) = Nothing

        End If
    End Sub

    ''' <summary>
    ''' 指定した種類の明細コントロールを行の末尾（項目 ITEMINDEX）に追加します。
    ''' 明細用の表示クラスがない種類、または列にコントロールがすでにある場合は追加せず False を返します
    ''' （列のコントロールは１つ：pobjEntControl は項目 1 の実データを引く）。
    ''' </summary>
    Public Overrides Function AddCtrl(ByVal vshtCtrlType As Short, ByRef rshtSize As Short) As Boolean
        ' mCreateCtrl is called with True and its result is narrowed with TryCast, so any type
        ' that does not yield a clsAdvDetailCtrlBase produces Nothing and the add is refused.
        Dim objCtrl As Control.clsAdvDetailCtrlBase = TryCast(Control.clsAdvCtrlBase.mCreateCtrl(vshtCtrlType, True), Control.clsAdvDetailCtrlBase)
        If objCtrl Is Nothing OrElse pshtCtrlCnt > 0 Then Return False
        ' 高さは明細１行分（pPaint と同じく行の間隔 26 のうち 22）。コントロールは行数分を繰り返して描く
        objCtrl.mInit(CShort(pshtInputX + 2), CShort(pshtInputY + 2), CShort(_pshtInputWidth - 2), CShort(ADV_EDIT_BATR_DROWHEIGHT - 4))

        ' The mInit call above reads pshtInputX, pshtInputY and the input width, so the line's
        ' geometry must already be set for the control's first position to be right.
        AddDummyCtrl()
        Dim objItem As New Item.clsAdvDetailLineItemCtrl
        ' Redimensioning to ITEMINDEX makes the inner array 0..1, leaving index 0 empty and the
        ' edit control at index 1.
        ReDim objItem.pobjCtrl(ITEMINDEX)
        objItem.pobjCtrl(ITEMINDEX) = New Control.clsAdvEditCtrl
        objItem.pobjCtrl(ITEMINDEX).pshtCtrlType = vshtCtrlType
        objItem.pobjCtrl(ITEMINDEX).pobjCtrl = objCtrl
        ' The outer array grows by one, and the new item goes into the slot that pshtCtrlCnt names
        ' when it is read after that growth.
        ReDim Preserve pobjCtrl(pshtCtrlCnt + 1)
        pobjCtrl(pshtCtrlCnt) = objItem
        Return True
    End Function

    ''' <summary>
    ''' Removes the control at slot vshtCtrlCount by shifting later controls down and then dropping
    ''' the last slot, and always returns True. rshtSize is written only on the shifting path.
    ''' </summary>
    Public Function DelCtrl(ByVal vshtCtrlCount As Short, ByRef rshtSize As Short) As Boolean
        Dim blnRtn As Boolean = False
        Dim shtCnt As Short
        Dim shtNo As Short
        Dim shtSize As Short

        Dim objCtrl As Control.clsAdvEditCtrl

        'コントロールカウントが、削除対象コントロールのインデックスより大きい場合（複数ある場合）
        If pshtCtrlCnt > 1 And vshtCtrlCount <> pshtCtrlCnt Then

            ' Example: with three controls, deleting slot 1 makes slot 1 copy slot 2 and slot 2
            ' copy slot 3; slot 3 is then cleared and the array shrinks to 0..2. rshtSize starts
            ' at the deleted control's X and adds each shifted control's width after it is copied.
            shtSize = pobjCtrl(vshtCtrlCount).pobjCtrl(1).pobjCtrl.pshtX

            'まず全体をずらす。
            For shtNo = vshtCtrlCount To pshtCtrlCnt - 1

                '次のコントロールをコピー
                objCtrl = pobjCtrl(shtNo).pobjCtrl(1)

                ' pCopy overwrites the existing wrapper in place rather than moving references, so
                ' the objects in earlier slots are reused.
                objCtrl.pCopy(pobjCtrl(shtNo + 1).pobjCtrl(1))

                shtSize = shtSize + objCtrl.pobjCtrl.pshtWidth

            Next

            rshtSize = shtSize
            shtCnt = pshtCtrlCnt

        Else
            ' When the target is the last slot, or the line has only one control, that slot is
            ' simply cleared with no shifting.
            shtCnt = vshtCtrlCount

        End If

        '最後のインデックスを書き換え
        pobjCtrl(shtCnt).pobjCtrl = Nothing
        pobjCtrl(shtCnt) = Nothing

        ' Shrinks the array by one from pshtCtrlCnt as read before this resize.
        ReDim Preserve pobjCtrl(pshtCtrlCnt - 1)

        blnRtn = True

        DelCtrl = blnRtn

    End Function

    ''' <summary>
    ''' Copies layout values from another detail line and copies each of its held controls into new
    ''' wrappers. objFrom is narrowed implicitly under Option Strict Off, so passing another line
    ''' type throws InvalidCastException.
    ''' </summary>
    Public Overrides Sub pCopy(ByRef objFrom As clsAdvLineCtrlBase)
        Dim shtIndex As Short
        Dim objAdvTo As Control.clsAdvEditCtrl
        Dim objAdvFrom As Control.clsAdvEditCtrl

        Dim clsAdvFrom As clsAdvDetailLineCtrl = objFrom

        '各パーツ用項目の設定
        pstrName = clsAdvFrom.pstrName
        pshtType = clsAdvFrom.pshtType
        pshtKind = clsAdvFrom.pshtKind
        ' Reading the source's pshtX returns its computed value when unset, and assigning it pins
        ' that value here, so the copy no longer follows its own block's X. pshtY is not copied
        ' because it always comes from the parent block.
        pshtX = clsAdvFrom.pshtX
        pshtWidth = clsAdvFrom.pshtWidth
        pshtHeight = clsAdvFrom.pshtHeight
        pshtTitleWidth = clsAdvFrom.pshtTitleWidth
        pshtTitleHeight = clsAdvFrom.pshtTitleHeight
        pshtInputWidth = clsAdvFrom.pshtInputWidth
        pshtInputHeight = clsAdvFrom.pshtInputHeight
        pshtDetailCtrlCnt = clsAdvFrom.pshtDetailCtrlCnt

        'コントロール数を追加
        ReDim Preserve pobjCtrl(clsAdvFrom.pshtCtrlCnt)

        'コントロールコピー
        If pshtCtrlCnt > 0 Then

            ' Every slot from 1 is rebuilt with a fresh item and a fresh inner array, so no item
            ' is shared between the source and the copy.
            For shtIndex = 1 To pshtCtrlCnt

                If Not pobjCtrl(shtIndex) Is Nothing Then
                    pobjCtrl(shtIndex) = Nothing

                End If

                pobjCtrl(shtIndex) = New Item.clsAdvDetailLineItemCtrl
                ReDim pobjCtrl(shtIndex).pobjCtrl(ITEMINDEX)
                objAdvFrom = clsAdvFrom.pobjCtrl(shtIndex).pobjCtrl(1)
                objAdvTo = New Control.clsAdvEditCtrl()
                ' A source control of type 0 is copied as a Nothing edit control.
                If objAdvFrom.pshtCtrlType = 0 Then
                    objAdvTo = Nothing
                Else
                    objAdvTo.pCopy(objAdvFrom)

                End If
                pobjCtrl(shtIndex).pobjCtrl(ITEMINDEX) = objAdvTo


            Next

        End If

        '使用参照を解放
        mResetMemory()
        clsAdvFrom = Nothing
    End Sub

    ''' <summary>
    ''' Measures the sizes this line would like: title width and height from the title text, and
    ''' input width from the held controls or from the calc decoration, returned through the ByRef
    ''' arguments.
    ''' </summary>
    Public Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtTitle As Short, ByRef rshtInput As Short, ByRef rshtTitleHeight As Short)
        Dim objFont As Font
        Dim objFontDetail As Font

        Dim objCol As Entity.Item.clsColumn

        'Sizeオブジェクトの生成
        Dim sizeObj As SizeF

        'Entity 項目エンティティの中から該当ラインのColumn情報を取得
        objCol = pobjEntLine.pobjColumn

        'ラベルのフォント設定
        Dim objFontStyle As FontStyle
        ' This detail font is built before objFontStyle is assigned, so it uses the enum's default
        ' value, Regular.
        objFontDetail = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), objFontStyle, GraphicsUnit.Pixel)

        Dim shtMaxInputWidth As Short
        Dim shtBorderWidth As Short = 1
        Dim shtInputWidth As Short

        ' The base placeholder width is 100 - 7 = 93, the same as the box pPaint draws.
        shtInputWidth = 100 - (shtBorderWidth * 7)
        shtMaxInputWidth = 146

        If shtInputWidth > shtMaxInputWidth Then
            shtInputWidth = shtMaxInputWidth
        End If

        If objCol.pshtMust = 0 Then
            Select Case pobjAdvForm.pobjStyle.pstrCtrlOptFontDecoration
                Case "bold"
                    objFontStyle = FontStyle.Bold
                Case "underline"
                    objFontStyle = FontStyle.Underline
                Case "italic"
                    objFontStyle = FontStyle.Italic
                Case "normal"
                    objFontStyle = FontStyle.Regular
                Case Else
                    objFontStyle = FontStyle.Regular
            End Select
            objFont = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontSize, "12").ToString), objFontStyle, GraphicsUnit.Pixel)
        Else
            Select Case pobjAdvForm.pobjStyle.pstrCtrlMustFontDecoration
                Case "bold"
                    objFontStyle = FontStyle.Bold
                Case "underline"
                    objFontStyle = FontStyle.Underline
                Case "italic"
                    objFontStyle = FontStyle.Italic
                Case "normal"
                    objFontStyle = FontStyle.Regular
                Case Else
                    objFontStyle = FontStyle.Regular
            End Select
            objFont = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontSize, "12").ToString), objFontStyle, GraphicsUnit.Pixel)
        End If

        ' "|" becomes a line break exactly as in pPaint, so the measured box matches the painted
        ' one.
        sizeObj = formGraphics.MeasureString(objCol.pstrTitle.Replace("|", vbNewLine), objFont)

        objFont.Dispose()

        ' Example: a title measuring 80.3 by 15 gives width 85.3, rounded to 85, and height 26
        ' because 15 + 2 is under 26; a two-line title measuring 30 high gives height 32.
        rshtTitle = sizeObj.Width + 5

        If (sizeObj.Height + 2) > 26 Then
            rshtTitleHeight = sizeObj.Height + 2
        Else
            rshtTitleHeight = 26

        End If

        If pshtCtrlCnt > 0 Then
            'アドバンスコントロールの情報取得
            Dim objItemCtrl As Control.clsAdvEditCtrl
            Dim intIndex As Short
            Dim shtNowSize As Short

            intIndex = 1
            shtNowSize = 0

            rshtInput = 0

            ' rshtInput ends as whatever shtNowSize holds after the last control's pGetLayout
            ' call.
            For intIndex = 1 To pshtCtrlCnt

                objItemCtrl = pobjCtrl(intIndex).pobjCtrl(1)

                objItemCtrl.pobjCtrl.pGetLayout(formGraphics, shtNowSize, objItemCtrl.pobjEntControl.pobjCtrl)

                rshtInput = shtNowSize

            Next

        Else
            ' Without controls, a calculated column widens the 93-pixel box by each non-empty
            ' prefix or suffix width plus 1, then adds 5. Example: prefix 12 and no suffix give 93
            ' + 13 + 5 = 111. Other columns get a fixed 150.
            If objCol.pblnCalc AndAlso Not IsNothing(objCol.pobjCalcCtrl) Then

                If objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixFore <> "" Then
                    sizeObj = formGraphics.MeasureString(objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixFore, objFontDetail)
                    shtInputWidth = shtInputWidth + sizeObj.Width + shtBorderWidth

                End If

                If objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixBack <> "" Then
                    sizeObj = formGraphics.MeasureString(objCol.pobjCalcCtrl.pobjCtrl.pstrPreFixBack, objFontDetail)
                    shtInputWidth = shtInputWidth + sizeObj.Width + shtBorderWidth

                End If

                objFont.Dispose()

                rshtInput = shtInputWidth + shtBorderWidth * 5

            Else
                rshtInput = 150


            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies a chosen size: X is pinned, the title and input widths become vshtWidth - 2, the
    ''' title height becomes vshtTitleHeight - 2, and then each held control is laid out inside the
    ''' new input area.
    ''' </summary>
    Public Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short, ByVal vshtTitleHeight As Short)

        pshtX = vshtX
        pshtX = vshtX
        pshtWidth = vshtWidth
        pshtHeight = vshtHeight

        '各パーツ用タイトル部のプロパティ設定
        _pshtTitleWidth = vshtWidth - 2

        '各パーツ用入力部のプロパティ設定
        _pshtInputWidth = vshtWidth - 2

        'タイトル/入力共通の高さ
        _pshtTitleHeight = vshtTitleHeight - 2

        ' The title height is stored before this loop because pshtInputY is computed from it.
        ' Example: pshtY 12 and vshtTitleHeight 28 give title height 26 and place controls at Y 12
        ' + 26 + 2 + 2 = 42.
        If pshtCtrlCnt > 0 Then
            'アドバンスコントロールの情報取得
            Dim objItemCtrl As Control.clsAdvDetailCtrlBase
            Dim intIndex As Short
            Dim shtInputX As Short

            intIndex = 1
            shtInputX = pshtInputX + 2

            For intIndex = 1 To pshtCtrlCnt

                objItemCtrl = pobjCtrl(intIndex).pobjCtrl(1).pobjCtrl

                ' Each control gets the same origin, the input width minus 2, and the stored
                ' _pshtInputHeight minus 2.
                objItemCtrl.pSetLayout(shtInputX, pshtInputY + 2, _pshtInputWidth - 2, _pshtInputHeight - 2)

            Next

        End If
    End Sub

End Class
End Namespace
