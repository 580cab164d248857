' Models one multi-line form item in the layout editor: a title cell drawn at the item's origin,
' followed by an input cell that holds child edit controls. The children live in the inherited
' pobjCtrl array from index 1 on, with slot 0 kept as a placeholder. Horizontal position is never
' stored; it comes from the parent line and from the preceding item's input end, so the items in a
' line chain from left to right. A caller sizes the item with mInit or pSetLayout, after measuring
' through pGetLayout and pGetHeight, and adds or removes children with AddCtrl, AddCtrlObject and
' DelCtrl. It then draws with pPaint and hit-tests with pChkContains or pChkPoint, while check-box
' children follow their own row-wrapping layout of 26 pixels per row.
Option Explicit On 

Imports System.Xml.Serialization

Namespace View.Item
    <Serializable()> Partial Public Class clsAdvMultiLineItemCtrl
        Inherits clsAdvItemCtrlBase

        ''' <summary>
        ''' Backing fields for the properties below, all held as Short. Sums such as X plus a width
        ''' pass through CShort, so a result above 32767 raises an OverflowException instead of
        ''' wrapping.
        ''' </summary>
        Private _pstrName As String
        Private _pshtType As Short
        Private _pshtKind As Short
        Private _pshtWidth As Short
        Private _pshtHeight As Short
        Private _pshtTitleWidth As Short
        Private _pshtTitleHeight As Short
        Private _pshtInputWidth As Short
        Private _pshtInputHeight As Short
        ''' <summary>
        ''' Number of child controls. Children occupy pobjCtrl(1) through pobjCtrl(_pshtCtrlCnt),
        ''' and every add or delete changes this count before ReDim Preserve resizes the array to
        ''' the same bound.
        ''' </summary>
        Private _pshtCtrlCnt As Short
        ''' <summary>
        ''' Width of the measured title text, refreshed by both pGetLayout and pGetHeight. Its
        ''' property is marked XmlIgnore, so the value is recomputed at each measurement and never
        ''' persisted.
        ''' </summary>
        Private _pshtTitleMeasureStringSize As Short
        ''' <summary>
        ''' Persisted by XmlSerializer under the element names given; the plain read/write
        ''' properties below only pass values through to their backing fields.
        ''' </summary>
        <XmlElement("pstrName")> Public Property pstrName() As String
            Get
                pstrName = _pstrName
            End Get
            Set(ByVal Value As String)
                _pstrName = Value
            End Set
        End Property
        <XmlElement("pshtType")> Public Property pshtType() As Short
            Get
                pshtType = _pshtType
            End Get
            Set(ByVal Value As Short)
                _pshtType = Value
            End Set
        End Property
        <XmlElement("pshtKind")> Public Property pshtKind() As Short
            Get
                pshtKind = _pshtKind
            End Get
            Set(ByVal Value As Short)
                _pshtKind = Value
            End Set
        End Property

        ''' <summary>
        ''' The first item in a line starts at the line's X. Each later item starts 2 pixels after
        ''' the last input column of the item before it, which is found in the parent line's
        ''' pobjCtrl at pintItemNumber - 1. Example: a previous input X of 90 and input width of 218
        ''' give an end of 307, so this item starts at 309. Each call recurses back through all
        ''' earlier items in the line. The CType needs the previous entry to be a
        ''' clsAdvMultiLineItemCtrl, otherwise it throws InvalidCastException. XmlSerializer writes
        ''' only read/write properties, so this derived value is not stored.
        ''' </summary>
        <XmlElement("pshtX")> Public ReadOnly Property pshtX() As Short
            Get
                If Me.pintItemNumber = 1 Then
                    Return Me.pobjParentLine.pshtX
                Else
                    Return CType(Me.pobjParentLine.pobjCtrl(Me.pintItemNumber - 1), clsAdvMultiLineItemCtrl).pshtInputEndX + 2
                End If
            End Get
        End Property
        ''' <summary>
        ''' Every item in a line shares the line's top edge, so all title and input cells start at
        ''' the same Y.
        ''' </summary>
        <XmlElement("pshtY")> Public ReadOnly Property pshtY() As Short
            Get
                pshtY = Me.pobjParentLine.pshtY
            End Get
        End Property
        <XmlElement("pshtWidth")> Public Property pshtWidth() As Short
            Get
                pshtWidth = _pshtWidth
            End Get
            Set(ByVal Value As Short)
                _pshtWidth = Value
            End Set
        End Property
        <XmlElement("pshtHeight")> Public Property pshtHeight() As Short
            Get
                pshtHeight = _pshtHeight
            End Get
            Set(ByVal Value As Short)
                _pshtHeight = Value
            End Set
        End Property
        ''' <summary>
        ''' The title cell sits at the item origin, so a change to this item's X, or to any earlier
        ''' item in the line, moves the title as well.
        ''' </summary>
        <XmlElement("pshtTitleX")> ReadOnly Property pshtTitleX() As Short
            Get
                pshtTitleX = pshtX
            End Get
        End Property
        <XmlElement("pshtTitleY")> ReadOnly Property pshtTitleY() As Short
            Get
                pshtTitleY = pshtY
            End Get
        End Property
        <XmlElement("pshtTitleWidth")> Public Property pshtTitleWidth() As Short
            Get
                pshtTitleWidth = _pshtTitleWidth
            End Get
            Set(ByVal Value As Short)
                _pshtTitleWidth = Value
            End Set
        End Property
        <XmlElement("pshtTitleHeight")> Public Property pshtTitleHeight() As Short
            Get
                pshtTitleHeight = _pshtTitleHeight
            End Get
            Set(ByVal Value As Short)
                _pshtTitleHeight = Value
            End Set
        End Property
        ''' <summary>
        ''' The input cell begins 2 pixels after the title cell. Because mInit and pSetLayout set
        ''' the title width to the title size minus 2, the input X equals the item X plus the title
        ''' size. Example: X 10 with a title size of 80 gives a title width of 78 and an input X of
        ''' 90.
        ''' </summary>
        <XmlElement("pshtInputX")> ReadOnly Property pshtInputX() As Short
            Get
                pshtInputX = CShort(pshtX + pshtTitleWidth) + 2
            End Get
        End Property

        ''' <summary>
        ''' Last pixel column covered by the input cell, counted inclusively, hence the minus 1: an
        ''' input X of 90 and width of 218 end at 307. The next item's pshtX and the top edge line
        ''' in pPaint both read this value.
        ''' </summary>
        ReadOnly Property pshtInputEndX() As Short
            Get
                pshtInputEndX = CShort(pshtInputX + pshtInputWidth) - 1I
            End Get
        End Property

        <XmlElement("pshtInputY")> ReadOnly Property pshtInputY() As Short
            Get
                pshtInputY = pshtY
            End Get
        End Property
        <XmlElement("pshtInputWidth")> Public Property pshtInputWidth() As Short
            Get
                pshtInputWidth = _pshtInputWidth
            End Get
            Set(ByVal Value As Short)
                _pshtInputWidth = Value
            End Set
        End Property
        <XmlElement("pshtInputHeight")> Public Property pshtInputHeight() As Short
            Get
                pshtInputHeight = _pshtInputHeight
            End Get
            Set(ByVal Value As Short)
                _pshtInputHeight = Value
            End Set
        End Property
        <XmlElement("pshtCtrlCnt")> Public Property pshtCtrlCnt() As Short
            Get
                pshtCtrlCnt = _pshtCtrlCnt
            End Get
            Set(ByVal Value As Short)
                _pshtCtrlCnt = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept out of XML because the value depends on the font and the Graphics object used when
        ''' measuring.
        ''' </summary>
        <XmlIgnore()> Public Property pshtTitleMeasureStringSize() As Short
            Get
                pshtTitleMeasureStringSize = _pshtTitleMeasureStringSize
            End Get
            Set(ByVal Value As Short)
                _pshtTitleMeasureStringSize = Value
            End Set
        End Property


#Region "クラス定義"
        ''' <summary>
        ''' Runs only the base constructor, so all sizes stay zero until mInit or pSetLayout runs.
        ''' XmlSerializer needs this parameterless constructor to rebuild the item.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub
#End Region

#Region "項目設定"
        ''' <summary>
        ''' Sizes the item from a total width, a height and a title size, then marks it as type 1,
        ''' kind 5 and sets the child count to 0. Example: width 300, height 26 and title size 80
        ''' give a title cell of 78 by 25 and an input cell of 219 by 25. The input starts at X + 80
        ''' and ends at X + 298, so the next item's pshtX lands at X + 300, exactly one item width
        ''' further on. The cells are one pixel shorter than the item because DrawRectangle covers
        ''' height + 1 rows.
        ''' </summary>
        Public Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short, ByVal vshtTitleSize As Short)

            pshtWidth = vshtWidth
            pshtHeight = vshtHeight
            pshtTitleWidth = CShort(vshtTitleSize - 2)
            pshtTitleHeight = CShort(vshtHeight - 1I)
            pshtInputWidth = CShort(vshtWidth - vshtTitleSize - 1)
            pshtInputHeight = CShort(vshtHeight - 1I)
            ' Setting the count to 0 does not clear pobjCtrl; existing entries stay until
            ' AddCtrlObject resizes the array.
            pshtCtrlCnt = 0
            pshtType = 1
            pshtKind = 5
        End Sub
#End Region

#Region "座標チェック"
        '----------------------------------------------------------------------------------------------
        '概要: 座標チェック処理
        '
        '機能: 引数に指定された座標が項目の範囲内の場合、Trueを返す。
        '
        '引数: 
        '      vintX:   座標(x)
        '      vintY:   座標(y)
        '----------------------------------------------------------------------------------------------
        Public Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            ' Tests the children first and then the item body, recording the outcome in
            ' pobjAdvSelect. On a child hit it stores the child's 1-based index, its type and its
            ' rectangle. Otherwise it sets the child index and type to 0 and, only when the point
            ' lies inside the item, replaces the selection rectangle with the item's bounds. A
            ' complete miss therefore leaves the previous rectangle in pobjAdvSelect.
            Dim blnValid As Boolean
            Dim intCnt As Short
            Dim objRect As System.Drawing.Rectangle

            pChkContains = False
            blnValid = False

            '----- コントロールのチェック -----
            If pshtCtrlCnt > 0 Then
                ' Children are tested in ascending index order and the loop stops at the first
                ' hit, so where two children overlap the lower index wins.
                For intCnt = 1 To pshtCtrlCnt
                    If pobjCtrl(intCnt).pobjCtrl.pChkContains(vintX, vintY) Then
                        pobjAdvSelect.pshtSelectCtrl = intCnt
                        pobjAdvSelect.pshtSelectCtrlType = pobjCtrl(intCnt).pobjCtrl.pshtType
                        pobjAdvSelect.prcSelectRect.X = pobjCtrl(intCnt).pobjCtrl.pshtX
                        pobjAdvSelect.prcSelectRect.Y = pobjCtrl(intCnt).pobjCtrl.pshtY
                        pobjAdvSelect.prcSelectRect.Width = pobjCtrl(intCnt).pobjCtrl.pshtWidth
                        pobjAdvSelect.prcSelectRect.Height = pobjCtrl(intCnt).pobjCtrl.pshtHeight

                        blnValid = True
                        Exit For
                    End If
                Next
            End If

            '----- グループボックスのチェック -----
            If Not blnValid Then
                pobjAdvSelect.pshtSelectCtrl = 0
                pobjAdvSelect.pshtSelectCtrlType = 0

                ' Rectangle.Contains includes the left and top edges but excludes the right and
                ' bottom ones: with X 10 and width 300, x 309 hits and x 310 misses.
                objRect = New System.Drawing.Rectangle(pshtX, pshtY, pshtWidth, pshtHeight)

                blnValid = objRect.Contains(vintX, vintY)
                If blnValid = True Then
                    pobjAdvSelect.prcSelectRect = objRect
                End If
            End If
            pChkContains = blnValid


        End Function

        '----------------------------------------------------------------------------------------------
        '概要: 座標チェック処理
        '
        '引数: 
        '      vintX:   座標(x)
        '      vintY:   座標(y)
        '----------------------------------------------------------------------------------------------
        Public Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
            ' Returns a hit code and does not itself write pobjAdvSelect: 4 when a child reports
            ' the point, 3 when only the item rectangle contains it, and 0 otherwise. Because the
            ' child test runs first, a point inside both gives 4.
            Dim intPoint As Short
            Dim intCnt As Short
            Dim objRect As System.Drawing.Rectangle

            pChkPoint = 0S
            intPoint = 0S

            '----- コントロールのチェック -----
            If pshtCtrlCnt > 0 Then
                For intCnt = 1 To pshtCtrlCnt
                    If pobjCtrl(intCnt).pobjCtrl.pChkContains(vintX, vintY) Then
                        intPoint = 4S
                        Exit For
                    End If
                Next
            End If

            '----- グループボックスのチェック -----
            If intPoint = 0S Then
                ' Uses the same bounds as pChkContains, so the two methods agree on whether the
                ' item body was hit.
                objRect = New System.Drawing.Rectangle(pshtX, pshtY, pshtWidth, pshtHeight)

                If objRect.Contains(vintX, vintY) Then
                    intPoint = 3S
                End If
            End If

            pChkPoint = intPoint

        End Function
#End Region

#Region "項目描画"
        '----------------------------------------------------------------------------------------------
        '概要: 項目描画処理
        '----------------------------------------------------------------------------------------------
        Public Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs)
            ' Draws the title cell, the input cell and the title text, then each child on top.
            ' Colors, font and alignment come from pobjAdvForm.pobjStyle and switch between the
            ' optional and mandatory sets on the entity's pshtMust, where 0 selects the optional
            ' set. Every GDI+ object created here is disposed before the children are painted.
            Dim objItem As Entity.Item.clsMultiLine

            Dim objGraphic As System.Drawing.Graphics = vArgs.Graphics()
            Dim objFont As System.Drawing.Font
            Dim hatchTitleBrush As System.Drawing.SolidBrush
            Dim hatchInputBrush As System.Drawing.SolidBrush
            Dim hatchFontBrush As System.Drawing.SolidBrush
            Dim nFormat As System.Drawing.StringFormat
            Dim prcPaint As System.Drawing.RectangleF

            ' Both pens are 1 pixel wide. The light pen outlines each cell, and the dark pen then
            ' redraws the cell's left and top edges.
            Dim light, dark As System.Drawing.Pen
            light = New System.Drawing.Pen(System.Drawing.SystemColors.Control, 1)
            dark = New System.Drawing.Pen(System.Drawing.SystemColors.ControlDark, 1)
            Dim style As System.Drawing.FontStyle

            Dim r, g, b As Integer

            ' pobjEntItem must hold an Entity.Item.clsMultiLine; any other type makes this CType
            ' throw InvalidCastException before anything is drawn.
            objItem = CType(pobjEntItem, Entity.Item.clsMultiLine)

            ' Each color is parsed from a string by skipping its first character and reading three
            ' two-digit hex pairs; for example, "#FF8000" gives r 255, g 128 and b 0. A string
            ' shorter than seven characters makes Substring throw ArgumentOutOfRangeException, and
            ' a pair that is not hex makes CLng throw InvalidCastException.
            If objItem.pshtMust = 0S Then
                r = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptInputColor.Substring(1, 2))
                g = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptInputColor.Substring(3, 2))
                b = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptInputColor.Substring(5, 2))
            Else
                r = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustInputColor.Substring(1, 2))
                g = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustInputColor.Substring(3, 2))
                b = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustInputColor.Substring(5, 2))
            End If
            hatchTitleBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(r, g, b))
            ' The title background uses the optional or mandatory input color chosen above, so
            ' mandatory and optional items get different title fills.
            objGraphic.FillRectangle(hatchTitleBrush, pshtTitleX, pshtTitleY, pshtTitleWidth, pshtTitleHeight)
            objGraphic.DrawRectangle(light, pshtTitleX, pshtTitleY, pshtTitleWidth, pshtTitleHeight)
            ' The dark lines stop one pixel short of the outline: for a height of 25, the left
            ' line runs from Y to Y + 24.
            objGraphic.DrawLine(dark, pshtTitleX, pshtTitleY, pshtTitleX, pshtTitleY + pshtTitleHeight - 1S)   '左線
            objGraphic.DrawLine(dark, pshtTitleX, pshtTitleY, pshtTitleX + pshtTitleWidth - 1S, pshtTitleY)  '上線

            ' The input cell always uses the single input color, whatever pshtMust holds.
            r = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(1, 2))
            g = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(3, 2))
            b = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(5, 2))
            hatchInputBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(r, g, b))
            objGraphic.FillRectangle(hatchInputBrush, pshtInputX, pshtInputY, pshtInputWidth, pshtInputHeight)

            objGraphic.DrawRectangle(light, pshtInputX, pshtInputY, pshtInputWidth, pshtInputHeight)
            objGraphic.DrawLine(dark, pshtInputX, pshtInputY, pshtInputX, pshtInputY + pshtInputHeight - 1S)   '左線
            ' The top edge ends at pshtInputEndX, which is pshtInputX + pshtInputWidth - 1, the
            ' same length rule as the title's top edge.
            objGraphic.DrawLine(dark, pshtInputX, pshtInputY, pshtInputEndX, pshtInputY)  '上線

            ' Title text is always centered vertically. Horizontal alignment comes from the style,
            ' and any value not listed falls back to center.
            nFormat = New System.Drawing.StringFormat()
            nFormat.LineAlignment = System.Drawing.StringAlignment.Center

            ' Any decoration string other than bold, underline or italic, including an empty one,
            ' maps to Regular; only one style is ever applied, never a combination.
            If objItem.pshtMust = 0S Then
                Select Case pobjAdvForm.pobjStyle.pstrCtrlOptFontDecoration
                    Case "bold"
                        style = CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle)
                    Case "underline"
                        style = CType(System.Drawing.FontStyle.Underline, System.Drawing.FontStyle)
                    Case "italic"
                        style = CType(System.Drawing.FontStyle.Italic, System.Drawing.FontStyle)
                    Case "normal"
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                    Case Else
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                End Select
                Select Case pobjAdvForm.pobjStyle.pstrCtrlOptAlign
                    Case "right"
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Far, System.Drawing.StringAlignment)
                    Case "center"
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Center, System.Drawing.StringAlignment)
                    Case "left"
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Near, System.Drawing.StringAlignment)
                    Case Else
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Center, System.Drawing.StringAlignment)
                End Select
                ' When the face or size equals the marker string compared here, a fixed face or a
                ' size of 12 is used instead. The size string goes through CSng, so a non-numeric
                ' value throws InvalidCastException. GraphicsUnit.Pixel makes the size a height in
                ' pixels.
                objFont = New System.Drawing.Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontFace, "ＭＳ Ｐゴシック").ToString(), CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontSize, "12").ToString()), style, System.Drawing.GraphicsUnit.Pixel)

                ' The text color is parsed with the same seven-character rule as the fill colors,
                ' here from the optional font color.
                r = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptFontColor.Substring(1, 2))
                g = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptFontColor.Substring(3, 2))
                b = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlOptFontColor.Substring(5, 2))
            Else
                Select Case pobjAdvForm.pobjStyle.pstrCtrlMustFontDecoration
                    Case "bold"
                        style = CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle)
                    Case "underline"
                        style = CType(System.Drawing.FontStyle.Underline, System.Drawing.FontStyle)
                    Case "italic"
                        style = CType(System.Drawing.FontStyle.Italic, System.Drawing.FontStyle)
                    Case "normal"
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                    Case Else
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                End Select
                Select Case pobjAdvForm.pobjStyle.pstrCtrlMustAlign
                    Case "right"
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Far, System.Drawing.StringAlignment)
                    Case "center"
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Center, System.Drawing.StringAlignment)
                    Case "left"
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Near, System.Drawing.StringAlignment)
                    Case Else
                        nFormat.Alignment = CType(System.Drawing.StringAlignment.Center, System.Drawing.StringAlignment)
                End Select
                objFont = New System.Drawing.Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontFace, "ＭＳ Ｐゴシック").ToString(), CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontSize, "12").ToString()), style, System.Drawing.GraphicsUnit.Pixel)

                r = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(1, 2))
                g = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(3, 2))
                b = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(5, 2))
            End If

            ' r, g and b now hold whichever font color the branch above parsed.
            hatchFontBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(r, g, b))

            ' The text is laid out inside the title cell's rectangle, so DrawString wraps a long
            ' title within that box and clips whatever falls outside it.
            prcPaint = New System.Drawing.RectangleF
            prcPaint.X = pshtTitleX
            prcPaint.Y = pshtTitleY
            prcPaint.Width = pshtTitleWidth
            prcPaint.Height = pshtTitleHeight

            ' A vertical bar in the title marks a line break. pGetLayout and pGetHeight apply the
            ' same replacement, so the measured text matches the drawn text.
            objGraphic.DrawString(objItem.pstrTitle.Replace("|", vbCrLf), objFont, hatchFontBrush, prcPaint, nFormat)

            ' The brushes, pens, font and format are all local to this call, so disposing them
            ' here ends their use.
            hatchFontBrush.Dispose()
            nFormat.Dispose()
            objFont.Dispose()

            'ブラシを解放する
            hatchTitleBrush.Dispose()
            hatchInputBrush.Dispose()
            light.Dispose()
            dark.Dispose()
            Dim idx As Short
            ' Children draw after the item so they appear over the input cell; each receives the
            ' paint arguments and its own entity control from pobjEntControl.
            If pshtCtrlCnt > 0 Then
                For idx = 1S To pshtCtrlCnt
                    pobjCtrl(idx).pobjCtrl.pPaint(vArgs, pobjCtrl(idx).pobjEntControl.pobjCtrl)
                Next
            End If

        End Sub
#End Region

#Region "コントロール追加"
        ''' <summary>
        ''' Makes sure pobjCtrl exists with at least slot 0, so a later ReDim Preserve to the child
        ''' count keeps children at index 1 and up. ReDim Preserve on a Nothing array creates a new
        ''' one-element array.
        ''' </summary>
        Public Sub AddDummyCtrl()

            If pobjCtrl Is Nothing Then
                ReDim Preserve pobjCtrl(0)
                pobjCtrl(0S) = Nothing
            Else
                If pobjCtrl(0S) Is Nothing Then
                    pobjCtrl(0) = Nothing
                End If
            End If

        End Sub

        ''' <summary>
        ''' 指定した種類の新しいコントロールを入力域の大きさで作成し、AddCtrlObject で追加します。
        ''' </summary>
        Public Function AddCtrl(ByVal vshtCtrlType As Short, ByRef rshtSize As Short) As Boolean
            ' Sizes the new control to the input cell, inset by 2. Example: an input cell at X 90,
            ' Y 10 measuring 219 by 25 gives a control at 92, 12 measuring 217 by 23.
            Dim objCtrl As Control.clsAdvCtrlBase = Control.clsAdvCtrlBase.mCreateCtrl(vshtCtrlType, False)
            ' A Nothing from mCreateCtrl ends the call with False and leaves the item unchanged.
            If objCtrl Is Nothing Then Return False
            objCtrl.mInit(CShort(pshtInputX + 2), CShort(pshtInputY + 2), CShort(pshtInputWidth - 2), CShort(pshtInputHeight - 2))
            Return AddCtrlObject(objCtrl, rshtSize)
        End Function

        ''' <summary>
        ''' Adds a copy of robjCtrl as a new child, wrapped in a clsAdvEditCtrl that carries its
        ''' type and a next X margin of 1, and returns whether that type's rule allowed it. robjCtrl
        ''' itself is never stored, only a fresh typed copy made through pCopy. Each type has a
        ''' limit on the current child count, and types 4 and 5 also require matching earlier
        ''' children. A type without a case below is refused.
        ''' </summary>
        Public Function AddCtrlObject(ByRef robjCtrl As Control.clsAdvCtrlBase, ByRef rshtSize As Short) As Boolean
            Dim blnValid As Boolean
            Dim shtKind As Short

            AddCtrlObject = False
            blnValid = False

            shtKind = robjCtrl.pshtType

            ' Runs first so that slot 0 exists before the first child lands at index 1.
            AddDummyCtrl()

            ' rshtSize is written only in the text-area case; for every other type the caller's
            ' value comes back unchanged.
            Select Case shtKind
                Case 1
                    Dim ctrlText As Control.clsAdvTextCtrl

                    ' A text control is accepted only into an empty item; once any child exists,
                    ' even one of another type, the add fails.
                    If pshtCtrlCnt < 1 Then
                        blnValid = True
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)

                        ctrlText = New Control.clsAdvTextCtrl
                        ctrlText.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlText
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1
                    End If

                Case 4
                    Dim ctrlDate As Control.clsAdvDateTextCtrl
                    Dim ctrlText As Control.clsAdvDateTextCtrl

                    ' Allows up to two date controls. The first needs an empty item, and the
                    ' second is accepted only when the existing first child is also a date
                    ' control. Example: with one date child the count goes from 1 to 2 and the new
                    ' control lands in slot 2; a third date control is refused by the limit.
                    If pshtCtrlCnt < 2 Then
                        Select Case pshtCtrlCnt + 1S
                            Case 1S
                                blnValid = True
                            Case 2S
                                If (pobjCtrl(1).pobjCtrl.pshtType = 4) Then
                                    ctrlDate = CType(pobjCtrl(1).pobjCtrl, Control.clsAdvDateTextCtrl)
                                    blnValid = True
                                End If
                        End Select

                        If blnValid Then
                            pshtCtrlCnt += 1S
                            ReDim Preserve pobjCtrl(pshtCtrlCnt)
                            ctrlText = New Control.clsAdvDateTextCtrl
                            ctrlText.pCopy(robjCtrl)

                            pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                            pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                            pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlText
                            pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                            blnValid = True
                        End If
                    End If

                Case 2
                    Dim ctrlTextArea As Control.clsAdvTextAreaCtrl

                    ' A text area also needs an empty item. Unlike the other types, it resizes the
                    ' item to fit its height before it is stored.
                    If pshtCtrlCnt < 1 Then
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)

                        ' The item height follows the text area: a control 60 high makes the item
                        ' 63 high. rshtSize reports control height + 3 minus the old item height,
                        ' here 37 when the item was 26, so the caller can move what lies below.
                        rshtSize = CInt(robjCtrl.pshtHeight + 3 - pshtHeight)
                        pshtHeight = CInt(robjCtrl.pshtHeight + 3)

                        ' Both cells take the new height minus 1, the same rule mInit uses, so
                        ' their outlines still span the item.
                        pshtTitleHeight = CShort(pshtHeight - 1)
                        pshtInputHeight = CShort(pshtHeight - 1)

                        ctrlTextArea = New Control.clsAdvTextAreaCtrl
                        ctrlTextArea.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlTextArea
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                        blnValid = True
                    End If

                Case 6
                    Dim ctrlRadio As Control.clsAdvRadioButtonCtrl

                    ' The radio button here and the drop-down, type 9, 7, 10 and 11 cases below
                    ' all share the single-child rule: each is accepted only when the item has no
                    ' children yet.
                    If pshtCtrlCnt < 1 Then
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlRadio = New Control.clsAdvRadioButtonCtrl
                        ctrlRadio.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlRadio
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                        blnValid = True
                    End If

                Case 5
                    Dim ctrlCheck As Control.clsAdvCheckBoxCtrl
                    Dim intCnt As Short
                    Dim ctrlCheckBack As Control.clsAdvCheckBoxCtrl

                    ' Allows up to 20 check boxes. The first needs an empty item, the second needs
                    ' a check box in slot 1, and the third onward needs a check box in slot 2.
                    ' From the second on, the new control's pshtX must also be under 790, so a
                    ' check box at 790 or further right is refused. Example: with three check
                    ' boxes in place and the new one at X 600, it becomes child 4.
                    If pshtCtrlCnt < 20 Then
                        intCnt = pshtCtrlCnt + 1S
                        Select Case intCnt
                            Case 1S
                                blnValid = True
                            Case 2S
                                If (pobjCtrl(1).pobjCtrl.pshtType = 5) Then
                                    ctrlCheck = CType(pobjCtrl(1).pobjCtrl, Control.clsAdvCheckBoxCtrl)

                                    '2009/06/29 最終比較
                                    If robjCtrl.pshtX < 790 Then
                                        blnValid = True
                                    Else
                                        blnValid = False
                                    End If

                                End If
                            Case Is >= 3
                                If (pobjCtrl(2).pobjCtrl.pshtType = 5) Then
                                    ctrlCheckBack = CType(pobjCtrl(intCnt - 1).pobjCtrl, Control.clsAdvCheckBoxCtrl)

                                    '2009/06/29 最終比較
                                    If robjCtrl.pshtX < 790 Then
                                        blnValid = True
                                    Else
                                        blnValid = False
                                    End If
                                End If
                        End Select

                        If blnValid Then
                            pshtCtrlCnt += 1S
                            ReDim Preserve pobjCtrl(pshtCtrlCnt)

                            ctrlCheck = New Control.clsAdvCheckBoxCtrl
                            ctrlCheck.pCopy(robjCtrl)

                            pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                            pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                            pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlCheck
                            pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1
                        End If
                    End If

                Case 3
                    Dim ctrlDropDown As Control.clsAdvDropDownCtrl

                    If pshtCtrlCnt < 1 Then
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlDropDown = New Control.clsAdvDropDownCtrl
                        ctrlDropDown.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlDropDown
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                        blnValid = True
                    End If

                Case 9
                    Dim ctrlJobNum As Control.clsAdvJobNumCtrl

                    If pshtCtrlCnt < 1 Then
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlJobNum = New Control.clsAdvJobNumCtrl
                        ctrlJobNum.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlJobNum
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                        blnValid = True
                    End If

                Case 7
                    Dim ctrlCalcText As Control.clsAdvCalcTextCtrl

                    If pshtCtrlCnt < 1 Then
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlCalcText = New Control.clsAdvCalcTextCtrl
                        ctrlCalcText.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlCalcText
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                        blnValid = True
                    End If

                Case 10
                    Dim ctrlRouteFinder As Control.clsAdvRouteFinderCtrl
                    Dim intCnt As Short

                    If pshtCtrlCnt < 1 Then
                        intCnt = pshtCtrlCnt + 1S
                        blnValid = True
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlRouteFinder = New Control.clsAdvRouteFinderCtrl
                        ctrlRouteFinder.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlRouteFinder
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1

                        blnValid = True
                    End If

                    'ラベル印刷
                Case 11
                    Dim ctrlMasterRefer As Control.clsAdvMasterReferCtrl

                    If pshtCtrlCnt < 1 Then
                        blnValid = True
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlMasterRefer = New Control.clsAdvMasterReferCtrl
                        ctrlMasterRefer.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlMasterRefer
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1
                    End If

                Case 15
                    Dim ctrlReference As Control.clsAdvReferenceCtrl

                    ' Allows up to 15 reference controls and checks no earlier child's type, so
                    ' one can follow children of any type as long as the count is under 15.
                    If pshtCtrlCnt < 15 Then
                        blnValid = True
                        pshtCtrlCnt += 1S
                        ReDim Preserve pobjCtrl(pshtCtrlCnt)
                        ctrlReference = New Control.clsAdvReferenceCtrl
                        ctrlReference.pCopy(robjCtrl)

                        pobjCtrl(pshtCtrlCnt) = New Control.clsAdvEditCtrl
                        pobjCtrl(pshtCtrlCnt).pshtCtrlType = shtKind
                        pobjCtrl(pshtCtrlCnt).pobjCtrl = ctrlReference
                        pobjCtrl(pshtCtrlCnt).pshtNextXMargin = 1
                    End If

            End Select

            ' False means pobjCtrl and the count are unchanged, apart from slot 0, which
            ' AddDummyCtrl may have created.
            AddCtrlObject = blnValid

        End Function

        '----------------------------------------------------------------------------------------------
        '概要: コントロール削除処理
        '
        '引数: vshtCtrlCount:    コントロール番号
        '----------------------------------------------------------------------------------------------
        Public Function DelCtrl(ByVal vshtCtrlCount As Short, ByRef rshtSize As Short) As Boolean
            ' Removes child vshtCtrlCount, counted from 1, and always returns True. When several
            ' children exist and the target is not the last, each later child's data moves one
            ' slot down and the final slot is released; otherwise the target slot itself is
            ' released. The count then drops by one, and the array shrinks to match. rshtSize
            ' starts at 0.
            Dim blnValid As Boolean
            Dim shtCounter As Short
            Dim shtIdx As Short
            Dim shtX As Short
            Dim ctrlCheck As Entity.Control.clsCtrlCheck

            DelCtrl = False
            rshtSize = 0S
            blnValid = False
            shtCounter = 0S

            If pshtCtrlCnt > 1 And vshtCtrlCount <> pshtCtrlCnt Then

                ' When the first of several check boxes is removed, the second becomes first, so
                ' its carriage-return flag is cleared. Otherwise pGetCheckBoxHeight would count an
                ' extra 26-pixel row and pSetCheckBoxLayout would push that check box down a row.
                If pobjCtrl(2).pshtCtrlType = 5 And vshtCtrlCount = 1 Then
                    ctrlCheck = CType(pobjCtrl(2S).pobjEntControl.pobjCtrl, Entity.Control.clsCtrlCheck)
                    If ctrlCheck.pblnCarriageReturn = True Then
                        ctrlCheck.pblnCarriageReturn = False
                    End If
                End If

                shtX = pobjCtrl(vshtCtrlCount).pobjCtrl.pshtX

                ' Each slot keeps its own clsAdvEditCtrl and takes the next slot's data through
                ' pCopy. Example: deleting child 2 of 4 copies 3 into 2 and 4 into 3, then
                ' releases slot 4.
                For shtIdx = vshtCtrlCount To CShort(pshtCtrlCnt - 1)
                    pobjCtrl(shtIdx).pCopy(pobjCtrl(shtIdx + 1))
                    shtX += pobjCtrl(shtIdx).pobjCtrl.pshtWidth
                Next
                shtCounter = pshtCtrlCnt
            Else
                shtCounter = vshtCtrlCount
            End If
            ' When the control found at this index is a text area, the item returns to the default
            ' height of 26 and both cells to 25. rshtSize then gets 26 minus the old height, for
            ' example 26 - 63 = -37.
            If pobjCtrl(vshtCtrlCount).pshtCtrlType = 2 Then

                rshtSize = CShort(26I - _pshtHeight)
                _pshtHeight = 26S
                pshtTitleHeight = CShort(_pshtHeight - 1)
                pshtInputHeight = CShort(_pshtHeight - 1)
            End If


            ' shtCounter is the last slot after a shift, or the target slot when no shift
            ' happened. Both the wrapper's control and the wrapper are released before the bound
            ' shrinks.
            pobjCtrl(shtCounter).pobjCtrl = Nothing
            pobjCtrl(shtCounter) = Nothing

            pshtCtrlCnt -= 1S

            ' ReDim Preserve drops the last slot; removing the only child leaves just slot 0.
            ReDim Preserve pobjCtrl(pshtCtrlCnt)

            blnValid = True

            DelCtrl = blnValid

        End Function

#End Region

#Region "項目コピー"
        ''' <summary>
        ''' Copies name, type, kind, sizes and child count from objFrom, then rebuilds pobjCtrl from
        ''' slot 0 up to the count with fresh clsAdvEditCtrl objects filled through their own pCopy.
        ''' Slots that are Nothing in the source, such as slot 0 left by AddDummyCtrl, stay Nothing
        ''' here. pobjEntItem, the parent line and the item number are not copied, so X and Y keep
        ''' following this item's own line. When the source has no children, the existing pobjCtrl
        ''' is left as it is.
        ''' </summary>
        Public Sub pCopy(ByRef objFrom As clsAdvMultiLineItemCtrl)
            Dim objThis As clsAdvMultiLineItemCtrl
            Dim intCnt As Short

            objThis = CType(objFrom, clsAdvMultiLineItemCtrl)

            pstrName = objThis.pstrName
            pshtType = objThis.pshtType
            pshtKind = objThis.pshtKind
            pshtWidth = objThis.pshtWidth
            pshtHeight = objThis.pshtHeight
            pshtTitleWidth = objThis.pshtTitleWidth
            pshtTitleHeight = objThis.pshtTitleHeight
            pshtInputWidth = objThis.pshtInputWidth
            pshtInputHeight = objThis.pshtInputHeight
            pshtCtrlCnt = objThis.pshtCtrlCnt
            ' ReDim Preserve first sets the array to the source's bound, so any extra slots beyond
            ' it are dropped before the remaining slots are replaced.
            If pshtCtrlCnt > 0 Then
                ReDim Preserve pobjCtrl(pshtCtrlCnt)
                For intCnt = 0S To pshtCtrlCnt
                    If pobjCtrl(intCnt) IsNot Nothing Then
                        pobjCtrl(intCnt) = Nothing
                    End If
                    pobjCtrl(intCnt) = New Control.clsAdvEditCtrl
                    If objThis.pobjCtrl(intCnt) Is Nothing Then
                        pobjCtrl(intCnt) = Nothing
                    Else
                        pobjCtrl(intCnt).pCopy(objThis.pobjCtrl(intCnt))
                    End If
                Next
            End If

            Dim objItem As Entity.Item.clsMultiLine
            objItem = CType(objThis.pobjEntItem, Entity.Item.clsMultiLine)

            objThis = Nothing

        End Sub
#End Region

#Region "項目レイアウト"
        ''' <summary>
        ''' Measures what the item needs. rshtTitle gets the title text width plus 8. rshtInput gets
        ''' 1 for an empty item, the check-box row rule when the first child is a check box, or
        ''' otherwise the sum of the values each child reports through its own pGetLayout. The font
        ''' is chosen as in pPaint, so measurement matches drawing. Example: a measured width of
        ''' 70.6 is cached as 71 and gives an rshtTitle of 79.
        ''' </summary>
        Public Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtTitle As Short, ByRef rshtInput As Short)
            Dim objItem As Entity.Item.clsMultiLine

            Dim objFont As System.Drawing.Font
            Dim style As System.Drawing.FontStyle
            Dim text As System.Drawing.SizeF
            Dim intCnt As Short
            Dim shtHeightTmp As Short

            objItem = CType(pobjEntItem, Entity.Item.clsMultiLine)
            ' Same style and font choice as pPaint. These three copies, here, in pGetHeight and in
            ' pPaint, must change together, or measured and drawn text will differ.
            If objItem.pshtMust = 0S Then
                Select Case pobjAdvForm.pobjStyle.pstrCtrlOptFontDecoration
                    Case "bold"
                        style = CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle)
                    Case "underline"
                        style = CType(System.Drawing.FontStyle.Underline, System.Drawing.FontStyle)
                    Case "italic"
                        style = CType(System.Drawing.FontStyle.Italic, System.Drawing.FontStyle)
                    Case "normal"
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                    Case Else
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                End Select
                objFont = New System.Drawing.Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontFace, "ＭＳ Ｐゴシック").ToString(), CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontSize, "12").ToString()), style, System.Drawing.GraphicsUnit.Pixel)
            Else
                Select Case pobjAdvForm.pobjStyle.pstrCtrlMustFontDecoration
                    Case "bold"
                        style = CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle)
                    Case "underline"
                        style = CType(System.Drawing.FontStyle.Underline, System.Drawing.FontStyle)
                    Case "italic"
                        style = CType(System.Drawing.FontStyle.Italic, System.Drawing.FontStyle)
                    Case "normal"
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                    Case Else
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                End Select
                objFont = New System.Drawing.Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontFace, "ＭＳ Ｐゴシック").ToString(), CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontSize, "12").ToString()), style, System.Drawing.GraphicsUnit.Pixel)
            End If
            text = formGraphics.MeasureString(objItem.pstrTitle.Replace("|", vbCrLf), objFont)
            pshtTitleMeasureStringSize = CShort(text.Width)
            objFont.Dispose()

            rshtTitle = CShort(text.Width + 8)

            If _pshtCtrlCnt > 0 Then
                ' Only the first child's type is checked; an item whose first child is a check box
                ' is measured entirely by the check-box rule.
                If pobjCtrl(1).pshtCtrlType = 5 Then
                    pGetCheckBoxLayout(formGraphics, rshtInput)
                Else
                    intCnt = CShort(1S)
                    shtHeightTmp = 0S
                    rshtInput = 0S
                    For intCnt = 1 To _pshtCtrlCnt
                        ' Each child's reported value is added to rshtInput, which starts from 0
                        ' for this loop.
                        pobjCtrl(intCnt).pobjCtrl.pGetLayout(formGraphics, shtHeightTmp, pobjCtrl(intCnt).pobjEntControl.pobjCtrl)
                        rshtInput += shtHeightTmp
                    Next

                End If
            Else
                rshtInput = 1
            End If

        End Sub

        ''' <summary>
        ''' Returns the item height: 26 for an empty item, the check-box row total, or the first
        ''' child's own height, raised to the title text height plus 4 when the title needs more.
        ''' Example: a three-line title measured at 45 high gives 49, which exceeds the empty item's
        ''' 26, so 49 is returned. Like pGetLayout, it also refreshes the cached title width.
        ''' </summary>
        Public Function pGetHeight(ByRef formGraphics As System.Drawing.Graphics) As Short
            Dim objItem As Entity.Item.clsMultiLine

            Dim objFont As System.Drawing.Font
            Dim style As System.Drawing.FontStyle
            Dim text As System.Drawing.SizeF
            Dim shtHeight As Short

            objItem = CType(pobjEntItem, Entity.Item.clsMultiLine)
            If objItem.pshtMust = 0S Then
                Select Case pobjAdvForm.pobjStyle.pstrCtrlOptFontDecoration
                    Case "bold"
                        style = CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle)
                    Case "underline"
                        style = CType(System.Drawing.FontStyle.Underline, System.Drawing.FontStyle)
                    Case "italic"
                        style = CType(System.Drawing.FontStyle.Italic, System.Drawing.FontStyle)
                    Case "normal"
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                    Case Else
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                End Select
                objFont = New System.Drawing.Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontFace, "ＭＳ Ｐゴシック").ToString(), CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlOptFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlOptFontSize, "12").ToString()), style, System.Drawing.GraphicsUnit.Pixel)
            Else
                Select Case pobjAdvForm.pobjStyle.pstrCtrlMustFontDecoration
                    Case "bold"
                        style = CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle)
                    Case "underline"
                        style = CType(System.Drawing.FontStyle.Underline, System.Drawing.FontStyle)
                    Case "italic"
                        style = CType(System.Drawing.FontStyle.Italic, System.Drawing.FontStyle)
                    Case "normal"
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                    Case Else
                        style = CType(System.Drawing.FontStyle.Regular, System.Drawing.FontStyle)
                End Select
                objFont = New System.Drawing.Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontFace, "ＭＳ Ｐゴシック").ToString(), CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlMustFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlMustFontSize, "12").ToString()), style, System.Drawing.GraphicsUnit.Pixel)
            End If
            text = formGraphics.MeasureString(objItem.pstrTitle.Replace("|", vbCrLf), objFont)
            pshtTitleMeasureStringSize = CShort(text.Width)
            objFont.Dispose()

            If _pshtCtrlCnt > 0 Then
                If pobjCtrl(1).pshtCtrlType = 5 Then
                    shtHeight = CShort(pGetCheckBoxHeight())
                Else
                    ' Only the first child sets the height here; later children are not consulted.
                    shtHeight = CShort(pobjCtrl(1).pobjCtrl.pGetHeight(pobjCtrl(1).pobjEntControl.pobjCtrl))
                End If
            Else
                shtHeight = 26S
            End If

            ' The comparison uses Single values, and CShort rounds halves to even: a text height
            ' of 22.5 gives 26.5, which exceeds 26 but still stores as 26.
            If text.Height + 4 > shtHeight Then
                shtHeight = CShort(text.Height + 4)
            End If

            pGetHeight = shtHeight

        End Function

        ''' <summary>
        ''' Applies the final size from the line layout. Height and title width come straight from
        ''' the arguments, while the width depends on this item's place in the parent line. An item
        ''' that is not last, or is the only item in its line, gets vshtWidth and an input width of
        ''' vshtWidth - vshtTitle - 2, while the last item of a longer line is widened. Children are
        ''' then placed inside the input cell.
        ''' </summary>
        Public Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtTitle As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            Dim intCnt As Short
            Dim shtX As Short
            Dim shtWidth As Short

            _pshtHeight = vshtHeight
            _pshtTitleWidth = CShort(vshtTitle - 2S)
            _pshtTitleHeight = CShort(vshtHeight - 1S)

            ' Array.IndexOf finds this object's index in the parent line and compares it with the
            ' upper bound; a bound of 1 means the line holds only this item, in slot 1.
            If Array.IndexOf(Me.pobjParentLine.pobjCtrl, Me) = UBound(Me.pobjParentLine.pobjCtrl, 1) Then
                Select Case UBound(Me.pobjParentLine.pobjCtrl, 1)
                    Case Is = 1
                        _pshtWidth = vshtWidth
                        '項目間のスペース分にテキスト幅を伸ばす 2009/06/24
                        _pshtInputWidth = CShort(vshtWidth - vshtTitle) - 2S
                    Case Else
                        '項目間のスペース分にテキスト幅を伸ばす 2009/06/24
                        _pshtWidth = CShort((vshtWidth + 5) + ((1 * (UBound(Me.pobjParentLine.pobjCtrl, 1) - 4)) * 2))
                        _pshtInputWidth = CShort((vshtWidth - vshtTitle) + 3 + ((1 * (UBound(Me.pobjParentLine.pobjCtrl, 1) - 4)) * 2))
                End Select
            Else
                _pshtWidth = vshtWidth
                '項目間のスペース分にテキスト幅を伸ばす 2009/06/24
                _pshtInputWidth = CShort(vshtWidth - vshtTitle) - 2S
            End If
            ' Input height is one less than the item height, the same rule as mInit.
            _pshtInputHeight = CShort(vshtHeight - 1S)

            ' Check boxes go through the row rule. All other children are placed left to right
            ' from input X + 2 at input Y + 2, each given its slot width minus 2 and the input
            ' height minus 2, with the next child starting the slot width plus 3 further right.
            If _pshtCtrlCnt > 0 Then
                If pobjCtrl(1).pshtCtrlType = 5 Then
                    Me.pSetCheckBoxLayout(CShort(pshtInputX + 2), CShort(pshtInputY + 2), CShort(_pshtInputWidth - 2), CShort(_pshtInputHeight - 2))
                Else

                    intCnt = CShort(1S)
                    shtX = CShort(pshtInputX + 2)

                    For intCnt = 1 To _pshtCtrlCnt
                        ' Date controls (4) and check boxes (5) keep their own current width,
                        ' while every other listed type takes the full input width. Because
                        ' shtWidth is not reset, a type with no case keeps the previous child's
                        ' width, or 0 for the first child.
                        Select Case pobjCtrl(intCnt).pobjCtrl.pshtType
                            Case 1
                                shtWidth = _pshtInputWidth
                            Case 2
                                shtWidth = _pshtInputWidth
                            Case 3
                                shtWidth = _pshtInputWidth
                            Case 4
                                shtWidth = pobjCtrl(intCnt).pobjCtrl.pshtWidth
                            Case 5
                                shtWidth = pobjCtrl(intCnt).pobjCtrl.pshtWidth
                            Case 6
                                shtWidth = _pshtInputWidth
                            Case 7
                                shtWidth = _pshtInputWidth
                            Case 8
                                shtWidth = _pshtInputWidth
                            Case 9
                                shtWidth = _pshtInputWidth
                            Case 10
                                shtWidth = _pshtInputWidth
                            Case 11
                                shtWidth = _pshtInputWidth
                            Case 15
                                shtWidth = _pshtInputWidth
                        End Select
                        ' Example: with an input X of 90 and two date controls 100 wide, the first
                        ' goes to 92 with width 98 and the second to 195 with width 98.
                        pobjCtrl(intCnt).pobjCtrl.pSetLayout(shtX, CShort(pshtInputY + 2), CShort(shtWidth - 2), CShort(_pshtInputHeight - 2))
                        shtX = shtX + shtWidth + 3
                    Next
                End If

            End If
        End Sub

        ''' <summary>
        ''' Splits the children into rows at each child whose carriage-return flag is set and sums
        ''' the values the children report through pGetLayout along each row. It returns the largest
        ''' row total in rshtWidth. Example: values 40, 50 and 60 with the flag on the third child
        ''' give rows of 90 and 60, so 90 is returned.
        ''' </summary>
        Public Sub pGetCheckBoxLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short)
            Dim intCnt As Short
            Dim ctrlCheck As Entity.Control.clsCtrlCheck
            Dim shtCarriage As Short
            Dim shtTmp As Short
            Dim shtHeight As Short

            shtTmp = 0S
            shtCarriage = 0S
            For intCnt = 1 To _pshtCtrlCnt
                ctrlCheck = CType(pobjCtrl(intCnt).pobjEntControl.pobjCtrl, Entity.Control.clsCtrlCheck)
                shtHeight = 0S
                If ctrlCheck.pblnCarriageReturn = True Then
                    ' A flag on the first child starts a new row while the running total is still
                    ' 0, so it changes nothing here.
                    If shtCarriage <= shtTmp Then
                        shtCarriage = shtTmp
                    End If
                    shtTmp = 0
                End If
                pobjCtrl(intCnt).pobjCtrl.pGetLayout(formGraphics, shtHeight, pobjCtrl(intCnt).pobjEntControl.pobjCtrl)
                shtTmp += shtHeight
            Next
            ' The last row is compared only after the loop, because no later flag closes it.
            If shtCarriage < shtTmp Then
                shtCarriage = shtTmp
            End If

            rshtWidth = shtCarriage

        End Sub

        ''' <summary>
        ''' Counts 26 pixels for the first row plus 26 for each child whose carriage-return flag is
        ''' set, the first child included. Example: three check boxes with the flag on two of them
        ''' give 78. The children's own heights do not affect the result.
        ''' </summary>
        Public Function pGetCheckBoxHeight() As Short
            Dim intCnt As Short
            Dim shtHeight As Short
            Dim ctrlCheck As Entity.Control.clsCtrlCheck

            shtHeight = 26S
            For intCnt = 1 To _pshtCtrlCnt
                ctrlCheck = CType(pobjCtrl(intCnt).pobjEntControl.pobjCtrl, Entity.Control.clsCtrlCheck)
                If ctrlCheck.pblnCarriageReturn = True Then
                    shtHeight += 26
                End If
            Next

            pGetCheckBoxHeight = shtHeight

        End Function

        ''' <summary>
        ''' Places check boxes in rows, each keeping its own width and height. The next one starts
        ''' its width plus 4 to the right, and a child with the carriage-return flag returns to
        ''' vshtX one 26-pixel row lower. Example: starting at 92, 12 with widths 60 and 70 and the
        ''' flag on the second, the first sits at 92, 12, the second at 92, 38, and an unflagged
        ''' third at 166, 38.
        ''' </summary>
        Public Sub pSetCheckBoxLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            Dim intCnt As Short
            Dim shtX As Short
            Dim shtY As Short
            Dim shtWidth As Short
            Dim shtHeight As Short
            Dim ctrlCheck As Entity.Control.clsCtrlCheck

            shtX = vshtX
            shtY = vshtY

            For intCnt = 1 To _pshtCtrlCnt
                ctrlCheck = CType(pobjCtrl(intCnt).pobjEntControl.pobjCtrl, Entity.Control.clsCtrlCheck)
                shtWidth = pobjCtrl(intCnt).pobjCtrl.pshtWidth
                shtHeight = pobjCtrl(intCnt).pobjCtrl.pshtHeight
                ' This 26-pixel row step matches pGetCheckBoxHeight, so the height computed there
                ' covers every row placed here.
                If ctrlCheck.pblnCarriageReturn = True Then
                    shtX = vshtX
                    shtY += 26
                End If
                pobjCtrl(intCnt).pobjCtrl.pSetLayout(shtX, shtY, shtWidth, shtHeight)
                shtX += shtWidth + 4
            Next
        End Sub
#End Region

    End Class
End Namespace
