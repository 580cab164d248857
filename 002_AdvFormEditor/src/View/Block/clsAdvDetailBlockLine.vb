' Defines a detail block whose line controls are laid out side by side as columns, and handles
' their drawing, hit-testing, layout and editing. mInit or mReset build the 1-based pobjCtrl array
' of clsAdvDetailLineCtrl objects, and mReset also copies control types from the entity columns in
' pobjEntLine. pLayout measures every line to size the block and reposition them. pPaint draws the
' frame, an optional sum row and a row-number column, then asks each line to paint itself.
' pChkContains and pChkPoint test the mouse against the lines first and the whole block second,
' writing the selection into pobjAdvSelect, while AddLine and DelLine resize pobjCtrl and
' pshtCtrlCnt together so the count stays equal to the array's upper bound.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports AdvFormEditor.Entity.Line
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Entity
Imports AdvFormEditor.View.Line

Namespace View.Block

    ''' <summary>
    ''' 詳細明細ブロック(行単位)のクラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), XmlRoot("clsAdvDetailBlockLine")>
    Public Class clsAdvDetailBlockLine
        Inherits clsAdvBlockBase

        ''' <summary>
        ''' Control配列の要素数(行数)を保持
        ''' </summary>
        ''' <remarks></remarks>
        <XmlElement("pshtCtrlCnt")>
        Public Property pshtCtrlCnt As Short

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' ブロックの初期化
        ''' </summary>
        ''' <param name="vshtX">レイアウト左上のX座標</param>
        ''' <param name="vshtY">レイアウト左上のY座標</param>
        ''' <param name="vshtWidth">ブロック初期幅</param>
        ''' <param name="vshtHeight">ブロック初期高</param>
        ''' <remarks></remarks>
        Public Sub mInit(vshtX As Short, vshtY As Short, vshtWidth As Short, vshtHeight As Short, vshtRow As Short, vshtLine As Short)
            ' Stores the block origin; the line controls below are placed from the same
            ' vshtX/vshtY parameters rather than from these fields.
            pshtX = vshtX
            pshtY = vshtY
            ' The extra 20 matches the 20-pixel offset given to every line's X below, so the lines
            ' start after a strip kept free for row numbers.
            pshtWidth = vshtWidth + 20 '単票のポジション指定の場合のpshtIndexDspFlg対応処理も含めて幅を２０追加
            pshtHeight = vshtHeight
            'デフォルトタイトル高さは設定しておく。後でタイトル列がある場合にはタイトル部分の高さを量って置き換える。
            pshtTitleHeight = 26
            ' vshtRow is the number of line controls, which are placed as columns; the number of
            ' data rows comes from the entity's pintLineCount at paint and layout time.
            pshtCtrlCnt = vshtRow
            ' pobjCtrl is used 1-based: ReDim to pshtCtrlCnt gives slots 0 to pshtCtrlCnt and slot
            ' 0 is left unused; Preserve keeps any controls already held in the lower slots.
            ReDim Preserve pobjCtrl(pshtCtrlCnt)
            '-------------------------------------------------------------------------------
            '   エンティティ明細行を生成します
            '-------------------------------------------------------------------------------
            AddDummyDetailLine()
            ' Each line is 150 wide with a 1-pixel gap, so line n starts at vshtX + 2 + 151*(n-1)
            ' + 20; for vshtX = 10 the third line starts at 10 + 2 + 302 + 20 = 334. The 26 passed
            ' is the default title height, and every line gets the same vshtLine.
            For shtCnt As Short = 1 To pshtCtrlCnt
                pobjCtrl(shtCnt) = New clsAdvDetailLineCtrl
                CType(pobjCtrl(shtCnt), clsAdvDetailLineCtrl).mInit(CType(vshtX + 2 + 151 * (shtCnt - 1) + 20, Short), CType(vshtY + 2, Short), 150, vshtHeight, 26, vshtLine)
                ' Counts one detail title per created line; this class never resets the counter,
                ' so calling mInit again keeps adding to it.
                pshtDetailTitleNum = CType(pshtDetailTitleNum + 1, Short)
            Next

            ' Marks the block as a detail block of the per-line kind; mReset sets the same pair
            ' again after rebuilding.
            pshtType = clsDefinition.enumBlockType.DetailBlock
            pshtKind = basAdvEditCommon.enumAdvBlockKind.detailLine
        End Sub

        ''' <summary>
        ''' 行挿入後にレイアウト再構成した上で再度レイアウト情報を保存する
        '''  ※一度DB参照した上で再度レイアウト情報を保存する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub mReset(vshtRow As Short, vshtLine As Short)
            Dim shtCnt As Short
            Dim intCnt1 As Integer
            Dim intCnt2 As Integer
            Dim objEntLineBase As clsLineCtrlBase
            Dim objCtrl As clsControl

            '-------------------------------------------------------------------------------
            '   ブロック内のエンティティデータをDBから削除します
            '-------------------------------------------------------------------------------
            mResetParentEntBlock()

            '-------------------------------------------------------------------------------
            '   レイアウト情報を初期化する
            '-------------------------------------------------------------------------------
            'デフォルトタイトル高さは設定しておく。後でタイトル列がある場合にはタイトル部分の高さを量って置き換える。
            pshtTitleHeight = 26
            ' Unlike mInit, the block keeps its current position and size here; only the line
            ' count is replaced.
            pshtCtrlCnt = vshtRow
            ' Erase drops every existing line control first, so the ReDim Preserve below starts
            ' from an empty array and all lines are rebuilt instead of reused.
            Erase pobjCtrl
            ReDim Preserve pobjCtrl(pshtCtrlCnt)
            '-------------------------------------------------------------------------------
            '   エンティティ明細行を生成します
            '-------------------------------------------------------------------------------
            '右端へダミー行を追加する
            AddDummyDetailLine()
            ' Lines are placed from the stored pshtX/pshtY and pshtHeight instead of parameters,
            ' using the same 151-pixel stride and 20-pixel row-number offset as mInit.
            For shtCnt = 1 To pshtCtrlCnt
                pobjCtrl(shtCnt) = New clsAdvDetailLineCtrl
                CType(pobjCtrl(shtCnt), clsAdvDetailLineCtrl).mInit(CType(pshtX + 2 + 151 * (shtCnt - 1) + 20, Short), CType(pshtY + 2, Short), 150, pshtHeight, 26, vshtLine)
                pshtDetailTitleNum = CType(pshtDetailTitleNum + 1, Short)
            Next
            pshtType = clsDefinition.enumBlockType.DetailBlock
            pshtKind = basAdvEditCommon.enumAdvBlockKind.detailLine

            '-------------------------------------------------------------------------------
            '   レイアウト情報を追加する(DBに保存する情報)
            '-------------------------------------------------------------------------------
            For intCnt1 = 1 To pobjEntLine.pobjColumn.Count - 1
                ' Entity column intCnt1 feeds line control intCnt1, so the entity must not have
                ' more columns past index 0 than pshtCtrlCnt; both collections are read from index
                ' 1, skipping slot 0.
                objEntLineBase = pobjEntLine.pobjColumn(intCnt1)

                ' Columns without an entity or without a control collection are skipped and leave
                ' their line control empty.
                If objEntLineBase IsNot Nothing AndAlso _
                    objEntLineBase.pobjColumn.pobjControl IsNot Nothing Then

                    For intCnt2 = 1 To objEntLineBase.pobjColumn.pobjControl.Count - 1
                        objCtrl = objEntLineBase.pobjColumn.pobjControl(intCnt2)

                        ' Only input control types are recreated: dummy, label, row-calculation
                        ' and sum controls are left out, so a column holding only those gets no
                        ' controls from this loop.
                        Select Case objCtrl.pshtType
                            Case basAdvEditCommon.enumControlType.DummyControl, _
                                 basAdvEditCommon.enumControlType.LabelControl, _
                                 basAdvEditCommon.enumControlType.DetailCalc, _
                                 basAdvEditCommon.enumControlType.DetailSum
                                '-------------------------------------------------------------------------------
                                '   何もしません
                                '-------------------------------------------------------------------------------

                            Case Else
                                ' Recreates the control from its type alone, passing 0 as the
                                ' second argument; nothing else from objCtrl is passed on here.
                                pobjCtrl(intCnt1).AddCtrl(CType(objCtrl.pshtType, Short), 0)
                        End Select
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' レイアウト移動
        ''' </summary>
        ''' <param name="vshtX">X軸移動量</param>
        ''' <param name="vshtY">Y軸移動量</param>
        ''' <remarks></remarks>
        Public Overrides Sub pSetRect(vshtX As Short, vshtY As Short)
            ' Shifts only the block's own origin by the given deltas; the line controls'
            ' coordinates are untouched here, and pLayout is the method that positions them from
            ' pshtX/pshtY.
            pshtX = pshtX + vshtX
            pshtY = pshtY + vshtY
        End Sub

        ''' <summary>
        ''' レイアウト再描画
        ''' </summary>
        ''' <param name="vArgs">再描画時の引数</param>
        ''' <remarks></remarks>
        Public Overrides Sub pPaint(vArgs As PaintEventArgs)
            Dim shtCnt As Integer
            Dim tlrEntBlock As clsBlockDetail
            Dim intLineCount As Integer


            '-------------------------------------------------------------------------------
            '   エンティティから行挿入数を取得します
            '-------------------------------------------------------------------------------
            tlrEntBlock = CType(pobjEntLine, clsBlockDetail)
            ' pintLineCount is the number of data rows shown; it drives the row-number cells and
            ' is handed to every line control before it paints.
            intLineCount = tlrEntBlock.pintLineCount

            '-------------------------------------------------------------------------------
            '   ブロックを描画します
            '-------------------------------------------------------------------------------
            Const shtDLINE_SIZE As Short = 1
            ' Light pen for highlights and dark pen for outlines: the outer frame gets a dark
            ' rectangle with light top and left edges, while the inner cells swap the pens so they
            ' look sunken.
            Dim objPen As Pen = New Pen(SystemColors.Control, shtDLINE_SIZE)
            Dim objDarkPen As Pen = New Pen(SystemColors.ControlDark, shtDLINE_SIZE)
            ' pstrCtrlInputColor is read as a #RRGGBB string: characters 1-2, 3-4 and 5-6 are
            ' parsed as hex, so #FF8000 gives R 255, G 128, B 0; a shorter string makes Substring
            ' throw.
            Dim intR As Integer = CInt("&H" + pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(1, 2))
            Dim intG As Integer = CInt("&H" + pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(3, 2))
            Dim intB As Integer = CInt("&H" + pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(5, 2))
            Dim objColor As SolidBrush = New SolidBrush(Color.FromArgb(intR, intG, intB))
            Dim rclBlock As Rectangle

            rclBlock.X = CType(pshtX, Integer)
            rclBlock.Y = CType(pshtY, Integer)
            ' One pixel is taken off the height and width because DrawRectangle covers Width+1 by
            ' Height+1 pixels, so the outline stays inside the block.
            rclBlock.Height = CType(pshtHeight - shtDLINE_SIZE, Integer)
            rclBlock.Width = CType(pshtWidth - shtDLINE_SIZE, Integer)

            vArgs.Graphics.FillRectangle(objColor, rclBlock)
            vArgs.Graphics.DrawRectangle(objDarkPen, rclBlock)
            vArgs.Graphics.DrawLine(objPen, rclBlock.X, rclBlock.Y, rclBlock.X, rclBlock.Y + rclBlock.Height - shtDLINE_SIZE)
            vArgs.Graphics.DrawLine(objPen, rclBlock.X, rclBlock.Y, rclBlock.X + rclBlock.Width - shtDLINE_SIZE, rclBlock.Y)
            '-------------------------------------------------------------------------------
            '   計算式の表示
            '-------------------------------------------------------------------------------
            If tlrEntBlock.pshtSumRecordFlg = 1 Then

                '-------------------------------------------------------------------------------
                '   計算式の枠用の領域を算出します
                '-------------------------------------------------------------------------------
                rclBlock.X = pshtX + shtDLINE_SIZE * 2
                ' Places the 26-pixel sum row at the bottom of the block: Y = pshtY + (pshtHeight
                ' - 1) - 26 + 4 - 5, that is pshtY + pshtHeight - 28, so for pshtY 100 and height
                ' 134 it starts at 206. This matches the 26 + 2 that pLayout adds to the height
                ' when the sum row is on.
                rclBlock.Y = pshtY + rclBlock.Height - 26 + shtDLINE_SIZE * 4 - 5
                rclBlock.Height = 26 - shtDLINE_SIZE
                ' The caption box runs from the block's left edge up to the sum column, so
                ' pshtSumColumnIdx must be a valid 1-based index into pobjCtrl.
                rclBlock.Width = pobjCtrl(tlrEntBlock.pshtSumColumnIdx).pshtX - pshtX - shtDLINE_SIZE * 4

                '-------------------------------------------------------------------------------
                '   計算式の枠を描画します
                '-------------------------------------------------------------------------------
                vArgs.Graphics.FillRectangle(objColor, rclBlock)
                vArgs.Graphics.DrawRectangle(objPen, rclBlock)
                vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X, rclBlock.Y + rclBlock.Height - shtDLINE_SIZE)
                vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X + rclBlock.Width - shtDLINE_SIZE, rclBlock.Y)
                Dim objStf As StringFormat
                Dim objStf2 As StringFormat
                objStf = New StringFormat
                objStf2 = New StringFormat
                ' objStf right-aligns the sum caption against the sum column; objStf2 left-aligns
                ' the prefix and suffix texts.
                objStf.LineAlignment = StringAlignment.Center
                objStf.Alignment = StringAlignment.Far
                objStf2.LineAlignment = StringAlignment.Center
                objStf2.Alignment = StringAlignment.Near
                Dim FontStyle As System.Drawing.FontStyle

                ' Any decoration other than bold, underline or italic, including normal, falls
                ' back to Regular.
                Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                    Case "bold"
                        FontStyle = System.Drawing.FontStyle.Bold
                    Case "underline"
                        FontStyle = System.Drawing.FontStyle.Underline
                    Case "italic"
                        FontStyle = System.Drawing.FontStyle.Italic
                    Case "normal"
                        FontStyle = System.Drawing.FontStyle.Regular
                    Case Else
                        FontStyle = System.Drawing.FontStyle.Regular
                End Select

                ' The style value 指定なし means no setting, so the face falls back to ＭＳ Ｐゴシック and
                ' the size to 12; the size is taken in pixels, and a size string that is not a
                ' number makes CSng throw.
                Dim thisFont As New System.Drawing.Font(IIf((pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし"), pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, CSng(IIf((pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし"), pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), FontStyle, GraphicsUnit.Pixel)

                ' Caption, prefix and suffix text use the mandatory-field font colour, parsed from
                ' #RRGGBB the same way as the input colour.
                intR = CInt("&H" + pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(1, 2))
                intG = CInt("&H" + pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(3, 2))
                intB = CInt("&H" + pobjAdvForm.pobjStyle.pstrCtrlMustFontColor.Substring(5, 2))
                Dim objForeColor As SolidBrush = New SolidBrush(Color.FromArgb(intR, intG, intB))

                Dim shtForeLen As Short
                ' The measured prefix width plus one pixel is kept in shtForeLen so the sum cell
                ' below starts after it; with an empty prefix shtForeLen stays 0.
                If tlrEntBlock.pstrPrefixFore <> "" Then
                    '-------------------------------------------------------------------------------
                    '   先頭に文字列を挿入するかをチェックし、挿入処理を行います
                    '-------------------------------------------------------------------------------
                    Dim sizF As SizeF

                    sizF = vArgs.Graphics.MeasureString(tlrEntBlock.pstrPrefixFore, thisFont)
                    shtForeLen = sizF.Width + 1
                    Dim forerclCalc As RectangleF
                    ' The prefix sits at the start of the sum column, inset by 2 pixels, on the
                    ' same row as the sum cell.
                    forerclCalc.X = pobjCtrl(tlrEntBlock.pshtSumColumnIdx).pshtX + shtDLINE_SIZE * 2

                    forerclCalc.Y = pshtY + pshtHeight - shtDLINE_SIZE - 26 + shtDLINE_SIZE * 4 - 5
                    forerclCalc.Width = shtForeLen
                    forerclCalc.Height = 26 - shtDLINE_SIZE
                    vArgs.Graphics.DrawString(tlrEntBlock.pstrPrefixFore, thisFont, objForeColor, forerclCalc, objStf2)
                End If

                '-------------------------------------------------------------------------------
                '   後方に文字列を挿入するかをチェックし、挿入処理を行います
                '-------------------------------------------------------------------------------
                Dim shtBackLen As Short
                ' Only measured here; shtBackLen is subtracted from the sum cell's width, and the
                ' suffix text itself is drawn once that cell is placed.
                If tlrEntBlock.pstrPrefixBack <> "" Then
                    Dim sizB As SizeF

                    sizB = vArgs.Graphics.MeasureString(tlrEntBlock.pstrPrefixBack, thisFont)
                    shtBackLen = sizB.Width + 1
                End If

                '----------------------------------
                '枠外の合計値表示
                '----------------------------------

                Dim rsfSumTitle As RectangleF

                rsfSumTitle.X = rclBlock.X
                rsfSumTitle.Y = rclBlock.Y
                rsfSumTitle.Width = rclBlock.Width
                rsfSumTitle.Height = rclBlock.Height

                ' The caption is drawn right-aligned in the caption box with a full-width colon
                ' appended, so it ends just left of the sum column.
                vArgs.Graphics.DrawString(tlrEntBlock.pstrSumTitle & "：", thisFont, objForeColor, rsfSumTitle, objStf)

                '----------------------------------
                '合計対象金額セル描画
                '----------------------------------
                Dim rclSum As Rectangle
                ' The sum cell starts after the prefix at sum column X + shtForeLen + 2, and its
                ' width is the column width minus 5 minus both text widths; for a 150-wide column
                ' with a 20-pixel prefix and a 10-pixel suffix that is 150 - 5 - 20 - 10 = 115.
                rclSum.X = CShort(pobjCtrl(tlrEntBlock.pshtSumColumnIdx).pshtX + shtForeLen) + shtDLINE_SIZE * 2
                rclSum.Y = pshtY + pshtHeight - shtDLINE_SIZE - 26 + shtDLINE_SIZE * 4 - 5
                rclSum.Height = 26 - shtDLINE_SIZE
                rclSum.Width = pobjCtrl(tlrEntBlock.pshtSumColumnIdx).pshtWidth - shtDLINE_SIZE * 5 - shtForeLen - shtBackLen

                ' The sum cell is filled white, unlike the input-colour fill used elsewhere, and
                ' is drawn with the sunken pen order.
                Dim objWhite As SolidBrush = New SolidBrush(Color.White)
                vArgs.Graphics.FillRectangle(objWhite, rclSum)
                vArgs.Graphics.DrawRectangle(objPen, rclSum)
                vArgs.Graphics.DrawLine(objDarkPen, rclSum.X, rclSum.Y, rclSum.X, rclSum.Y + rclSum.Height - shtDLINE_SIZE)
                vArgs.Graphics.DrawLine(objDarkPen, rclSum.X, rclSum.Y, rclSum.X + rclSum.Width - shtDLINE_SIZE, rclSum.Y)

                '-------------------------------------------------------------------------------
                '   計算式追加セル
                '-------------------------------------------------------------------------------
                rclBlock.X = pobjCtrl(tlrEntBlock.pshtSumColumnIdx).pshtX + rclSum.Width + shtForeLen + shtBackLen + shtDLINE_SIZE * 5

                ' The width reads the caption box width still held in rclBlock.Width, so this cell
                ' gets the block width minus the sum column width, minus the caption box, minus 8;
                ' Y and Height stay from the caption box. Nothing is drawn when the result is zero
                ' or less, and the cell is outlined but not filled.
                rclBlock.Width = pshtWidth - pobjCtrl(tlrEntBlock.pshtSumColumnIdx).pshtWidth - rclBlock.Width - shtDLINE_SIZE * 8
                If rclBlock.Width > 0 Then
                    vArgs.Graphics.DrawRectangle(objPen, rclBlock)
                    vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X, rclBlock.Y + rclBlock.Height - shtDLINE_SIZE)
                    vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X + rclBlock.Width - shtDLINE_SIZE, rclBlock.Y)
                End If


                If tlrEntBlock.pstrPrefixBack <> "" Then

                    ' The suffix starts 1 pixel after the sum cell's right edge and is shtBackLen
                    ' wide, left-aligned.
                    rsfSumTitle.X = rclSum.X + rclSum.Width + shtDLINE_SIZE
                    rsfSumTitle.Y = pshtY + pshtHeight - shtDLINE_SIZE - 26 + shtDLINE_SIZE * 4 - 5
                    rsfSumTitle.Width = shtBackLen
                    rsfSumTitle.Height = 26 - shtDLINE_SIZE
                    vArgs.Graphics.DrawString(tlrEntBlock.pstrPrefixBack, thisFont, objForeColor, rsfSumTitle, objStf2)
                End If

                ' These GDI objects exist only inside this branch and are released here; the pens
                ' and the input-colour brush used later are released after the row numbers.
                objWhite.Dispose()
                objForeColor.Dispose()
                objStf.Dispose()
                objStf2.Dispose()
                thisFont.Dispose()
            End If

            '-------------------------------------------------------------------------------
            '   行番号出力
            '-------------------------------------------------------------------------------
            If tlrEntBlock.pshtIndexDspFlg = 1 Then '単票の時の行番号
                Dim shtTitleHeight As Short

                ' shtTitleHeight starts at 0, so the else branch simply copies pshtTitleHeight; a
                ' zero title height falls back to the default 26.
                If pshtTitleHeight = 0 Then
                    shtTitleHeight = 26
                Else
                    shtTitleHeight = shtTitleHeight + pshtTitleHeight
                End If

                ' The header cell of the row-number column fills the 20-pixel strip kept by mInit
                ' and pLayout, inset by 2 pixels on the left and top.
                rclBlock.X = pshtX + shtDLINE_SIZE * 2
                rclBlock.Y = pshtY + shtDLINE_SIZE * 2
                rclBlock.Width = 20 - shtDLINE_SIZE * 2
                rclBlock.Height = shtTitleHeight - shtDLINE_SIZE * 2
                vArgs.Graphics.FillRectangle(objColor, rclBlock)
                vArgs.Graphics.DrawRectangle(objPen, rclBlock)
                vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X, rclBlock.Y + rclBlock.Height - shtDLINE_SIZE)
                vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X + rclBlock.Width - shtDLINE_SIZE, rclBlock.Y)

                ' Row cells start directly below the title area and are 26 pixels apart, matching
                ' the 26 per row that pLayout adds to the block height.
                rclBlock.Y = rclBlock.Y + shtTitleHeight
                rclBlock.Height = 26 - shtDLINE_SIZE * 2
                Dim objStf As StringFormat
                objStf = New StringFormat
                Dim FontStyle As System.Drawing.FontStyle

                FontStyle = System.Drawing.FontStyle.Regular


                objStf.LineAlignment = StringAlignment.Center
                objStf.Alignment = StringAlignment.Center

                Dim thisFont As New System.Drawing.Font("ＭＳ Ｐゴシック", CSng("12"), FontStyle, GraphicsUnit.Pixel)

                ' Parsing the fixed string #000000 gives R, G and B of 0, so the row numbers are
                ' drawn in black.
                intR = CInt("&H" + "#000000".Substring(1, 2))
                intG = CInt("&H" + "#000000".Substring(3, 2))
                intB = CInt("&H" + "#000000".Substring(5, 2))
                Dim objBlackColor As SolidBrush = New SolidBrush(Color.FromArgb(intR, intG, intB))

                Dim rsf As RectangleF
                rsf.X = rclBlock.X
                rsf.Y = rclBlock.Y
                rsf.Width = rclBlock.Width
                rsf.Height = rclBlock.Height - shtDLINE_SIZE

                ' One numbered cell per data row, numbered 1 to intLineCount; nothing is drawn
                ' when the count is 0.
                For shtCnt = 1 To intLineCount
                    vArgs.Graphics.FillRectangle(objColor, rclBlock)
                    vArgs.Graphics.DrawRectangle(objPen, rclBlock)
                    vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X, rclBlock.Y + rclBlock.Height - shtDLINE_SIZE)
                    vArgs.Graphics.DrawLine(objDarkPen, rclBlock.X, rclBlock.Y, rclBlock.X + rclBlock.Width - shtDLINE_SIZE, rclBlock.Y)
                    vArgs.Graphics.DrawString((shtCnt).ToString, thisFont, objBlackColor, rsf, objStf)

                    rclBlock.Y = rclBlock.Y + 26
                    rsf.Y = rclBlock.Y

                Next
                objBlackColor.Dispose()
                objStf.Dispose()
                thisFont.Dispose()

            End If

            objColor.Dispose()
            objPen.Dispose()
            objDarkPen.Dispose()

            '-------------------------------------------------------------------------------
            '   明細行を描画します
            '-------------------------------------------------------------------------------
            For shtCnt = 1 To pshtCtrlCnt
                ' Each line control is given the current data row count before painting; lines are
                ' painted after the block so they appear on top of its frame.
                CType(pobjCtrl(shtCnt), clsAdvDetailLineCtrl).pshtDetailCtrlCnt = CType(intLineCount, Short)
                pobjCtrl(shtCnt).pPaint(vArgs)
            Next

        End Sub

        ''' <summary>
        ''' マウスのポイントが範囲内にあるかをチェックする
        ''' </summary>
        ''' <param name="vintX">X座標</param>
        ''' <param name="vintY">Y座標</param>
        ''' <remarks></remarks>
        Public Overrides Function pChkContains(vintX As Integer, vintY As Integer) As Boolean
            Dim blnChk As Boolean = False
            Dim shtIdx As Short = 1
            Dim shtLineCnt As Short
            Dim objEntLineBase As clsLineCtrlBase
            Dim objEntItem As clsColumn
            Dim rclPoint As Rectangle

            ' Lines are tested first so a click inside a line selects that line rather than the
            ' whole block.
            If Me.pshtCtrlCnt > 0 Then
                For shtLineCnt = 1 To Me.pshtCtrlCnt
                    objEntLineBase = CType(pobjCtrl(shtLineCnt), clsAdvDetailLineCtrl).pobjEntLine
                    If pobjCtrl(shtLineCnt).pChkContains(vintX, vintY) = True Then
                        ' A hit in the top 13 pixels of a line leaves the loop with no result, so
                        ' the test falls through to the block rectangle below and the whole block
                        ' is selected.
                        If vintY <= pobjCtrl(shtLineCnt).pshtY + 13 Then
                            Exit For
                        End If
                        ' The selected line is recorded as a 1-based index; 0 further down means
                        ' no line is selected.
                        pobjAdvSelect.pshtSelectLine = shtLineCnt
                        ' The selection rectangle is set to the line's bounds only when no control
                        ' inside is selected, the line has an entity and its column is not a
                        ' calculated column; otherwise prcSelectRect keeps its old value while the
                        ' line still counts as hit.
                        If pobjAdvSelect.pshtSelectCtrl = 0 AndAlso Not IsNothing(objEntLineBase) Then
                            objEntItem = CType(objEntLineBase.pobjColumn, clsColumn)
                            '計算列であればエンティティをセットしない
                            If objEntItem.pblnCalc = False Then
                                pobjAdvSelect.prcSelectRect.X = pobjCtrl(shtLineCnt).pshtX
                                pobjAdvSelect.prcSelectRect.Y = pobjCtrl(shtLineCnt).pshtY
                                pobjAdvSelect.prcSelectRect.Width = pobjCtrl(shtLineCnt).pshtWidth
                                pobjAdvSelect.prcSelectRect.Height = pobjCtrl(shtLineCnt).pshtHeight
                            End If
                        End If
                        blnChk = True
                        Exit For
                    End If
                Next
            End If

            ' With no line hit, the whole block is the target: the selected line is cleared even
            ' when the point is outside the block, and the selection rectangle is replaced only
            ' when the block contains the point.
            If blnChk = False Then
                pobjAdvSelect.pshtSelectLine = 0
                rclPoint.X = CType(pshtX, Integer)
                rclPoint.Y = CType(pshtY, Integer)
                rclPoint.Width = CType(pshtWidth, Integer)
                rclPoint.Height = CType(pshtHeight, Integer)

                blnChk = rclPoint.Contains(vintX, vintY)
                If blnChk = True Then
                    pobjAdvSelect.prcSelectRect = rclPoint
                End If
            End If
            Return blnChk
        End Function

        ''' <summary>
        ''' セレクト判定
        ''' セレクトエリアの外側か内側かを返す
        ''' </summary>
        ''' <param name="vintX">X座標</param>
        ''' <param name="vintY">Y座標</param>
        ''' <returns>1:セレクトエリア外　2:セレクトエリア内</returns>
        ''' <remarks></remarks>
        Public Overrides Function pChkPoint(vintX As Integer, vintY As Integer) As Short
            Dim sht As Short = 0
            ' The entity block supplies pshtIndexDspFlg, which says whether the row-number strip
            ' is shown.
            With CType(pobjEntLine, clsBlockDetail)

                Dim shtCount As Short                 'インデックス用ローカル変数
                Const conIDLength As Integer = 2

                Dim shtLine As Short = 1
                If pshtCtrlCnt > 0 Then
                    For shtCount = 1 To pshtCtrlCnt
                        ' A positive result from a line is kept, but a later line can overwrite it
                        ' because the loop only exits on a hit below the title part.
                        sht = pobjCtrl(shtCount).pChkPoint(vintX, vintY)
                        If sht > 0 Then
                            ' A hit in the top 13 pixels of a line, its title part, is reported as
                            ' 2, the same value as inside the block, and the loop goes on to the
                            ' next line.
                            If vintY < pobjCtrl(shtCount).pshtY + 13 Then
                                'タイトル部分
                                sht = 2
                            Else
                                If .pshtIndexDspFlg = 1 Then
                                    ' With shtLine fixed at 1 this tests vintX < 18 (20 - 1 * 2);
                                    ' such a hit is cleared to 0 so the block rectangle test below
                                    ' decides instead.
                                    If vintX < 20 - shtLine * conIDLength Then
                                        sht = 0
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    Next
                End If

            End With

            'マウスがセレクトエリア内部にあるとき
            If sht = 0 Then
                Dim rcPoint As Rectangle
                rcPoint.X = CType(pshtX, Integer)
                rcPoint.Y = CType(pshtY, Integer)
                rcPoint.Width = CType(pshtWidth, Integer)
                rcPoint.Height = CType(pshtHeight, Integer)

                ' When no line gave a result, any point inside the block bounds counts as inside
                ' and returns 2; a point outside everything returns 0.
                If rcPoint.Contains(vintX, vintY) = True Then
                    sht = 2
                End If
            End If
            Return sht
        End Function

        ''' <summary>
        ''' ダミー行を追加する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AddDummyDetailLine()
        End Sub

        ''' <summary>
        ''' 行を追加する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Function AddLine() As Boolean
            Dim blnRet As Boolean = False
            AddDummyDetailLine()
            ' The block holds at most 100 lines; at the limit nothing changes and False is
            ' returned.
            If pshtCtrlCnt < 100 Then

                pshtCtrlCnt = CType(pshtCtrlCnt + 1, Short)
                ' Grows pobjCtrl by one slot, keeping the existing lines, so the array's upper
                ' bound stays equal to pshtCtrlCnt.
                ReDim Preserve pobjCtrl(pshtCtrlCnt)
                pobjCtrl(pshtCtrlCnt) = New clsAdvDetailLineCtrl
                ' The new line is placed 1 pixel right of the previous one with the same Y and
                ' height, 146 wide with a 26-pixel title, and gets the new count as its last
                ' argument where mInit passes vshtLine. This reads pobjCtrl(pshtCtrlCnt - 1), so
                ' at least one line must already exist.
                CType(pobjCtrl(pshtCtrlCnt), clsAdvDetailLineCtrl).mInit(CType(pobjCtrl(pshtCtrlCnt - 1).pshtX + pobjCtrl(pshtCtrlCnt - 1).pshtWidth + 1, Short), pobjCtrl(pshtCtrlCnt - 1).pshtY, 146, pobjCtrl(pshtCtrlCnt - 1).pshtHeight, 26, pshtCtrlCnt)

                blnRet = True

            End If
            Return blnRet
        End Function

        ''' <summary>
        ''' 行を削除する
        ''' </summary>
        ''' <param name="vshtLineCnt">削除する行</param>
        ''' <remarks></remarks>
        Public Overloads Function DelLine(vshtLineCnt As Short) As Boolean
            Dim blnRet As Boolean = False
            ' The last remaining line is never deleted; with one line or none the method returns
            ' False. vshtLineCnt must be between 1 and pshtCtrlCnt.
            If pshtCtrlCnt > 1 Then
                Dim lngDeleteHeight As Short
                Dim idx As Short
                lngDeleteHeight = pobjCtrl(vshtLineCnt).pshtHeight
                lngDeleteHeight = lngDeleteHeight + 1

                If pshtCtrlCnt > vshtLineCnt Then

                    For idx = vshtLineCnt To pshtCtrlCnt - 1
                        pobjCtrl(idx).pCopy(pobjCtrl(idx + 1))
                    Next

                    pobjCtrl(pshtCtrlCnt) = Nothing

                Else
                    ' Deleting the last line only clears its slot.
                    pobjCtrl(vshtLineCnt) = Nothing

                End If

                pshtCtrlCnt = CType(pshtCtrlCnt - 1, Short)
                ' Shrinking with Preserve drops the now-empty last slot and keeps the rest, so
                ' pshtCtrlCnt again matches the upper bound.
                ReDim Preserve pobjCtrl(pshtCtrlCnt)

                blnRet = True
            End If


            Return blnRet
        End Function

        ''' <summary>
        ''' 行を移動する
        ''' </summary>
        ''' <param name="vshtFromLineCnt">移動元</param>
        ''' <param name="vshtToLineCnt">移動先</param>
        ''' <remarks></remarks>
        Public Function MoveLine(vshtFromLineCnt As Short, vshtToLineCnt As Short) As Boolean
            Dim blnRet As Boolean
            Dim objTermp As clsAdvDetailLineCtrl

            Dim lngHeight As Short
            Dim shtXcnt As Short
            Dim shtWidth As Short

            blnRet = False

            ' Indices are only checked to be positive and different; both must also be at most
            ' pshtCtrlCnt. Moving a line onto itself returns False.
            If vshtFromLineCnt <> vshtToLineCnt And _
                    0 < vshtToLineCnt And _
                    0 < vshtFromLineCnt Then
                'レコード交換するか?

                'レイアウトを変更
                objTermp = New clsAdvDetailLineCtrl
                ' The moving line's content is saved in a temporary control first because the
                ' shift below overwrites its slot.
                objTermp.pCopy(pobjCtrl(vshtFromLineCnt))

                ' Moving toward the front shifts the lines between target and source one slot
                ' back: for 4 to 2, 3 goes into 4 and 2 into 3, then the saved line goes into 2.
                If vshtFromLineCnt > vshtToLineCnt Then

                    lngHeight = pobjCtrl(vshtToLineCnt).pshtY - pobjCtrl(vshtFromLineCnt).pshtY

                    For shtXcnt = vshtFromLineCnt - 1 To vshtToLineCnt Step -1
                        pobjCtrl(shtXcnt + 1).pCopy(pobjCtrl(shtXcnt))
                    Next

                Else
                    ' Moving toward the end shifts the lines after the source one slot forward:
                    ' for 2 to 4, 3 goes into 2 and 4 into 3, then the saved line goes into 4.
                    If vshtFromLineCnt < vshtToLineCnt Then
                        lngHeight = pobjCtrl(vshtToLineCnt).pshtY - pobjCtrl(vshtFromLineCnt).pshtY

                        shtWidth = pobjCtrl(vshtFromLineCnt).pshtHeight - pobjCtrl(vshtToLineCnt).pshtHeight
                        lngHeight = lngHeight - shtWidth

                        For shtXcnt = vshtFromLineCnt + 1 To vshtToLineCnt
                            pobjCtrl(shtXcnt - 1).pCopy(pobjCtrl(shtXcnt))
                        Next

                    End If
                End If
                ' Every slot keeps its own object; only content moves between them through pCopy.
                pobjCtrl(vshtToLineCnt).pCopy(objTermp)

                objTermp = Nothing

                blnRet = True
            End If


            Return blnRet
        End Function

        ''' <summary>
        ''' レイアウトの再計算
        ''' </summary>
        ''' <param name="formGraphics">グラフィックオブジェクト</param>
        ''' <param name="vshtBlockWidth">ブロック幅</param>
        ''' <param name="vshtBlockHeight">ブロック高さ</param>
        ''' <param name="rshtWidth">増加する幅</param>
        ''' <param name="rshtHeight">増加する高さ</param>
        ''' <remarks></remarks>
        Public Overrides Function pLayout(ByRef formGraphics As Graphics, vshtBlockWidth As Short, vshtBlockHeight As Short, ByRef rshtWidth As Short, ByRef rshtHeight As Short) As Boolean
            Dim blnRet As Boolean
            Dim shtTitleWidth(), shtWidth(), shtColumnWidth() As Short
            Dim shtTitleHeight2() As Short
            Dim shtCnt As Short
            Dim shtSumWidth As Short = 0
            Dim lngSumHeight As Short

            Dim lngPreX As Short
            Dim lngPreY As Short
            Dim warshtHeight As Short
            Dim shtTitleHeight As Short
            Dim tlrEntBlock As clsBlockDetail

            blnRet = False
            tlrEntBlock = CType(pobjEntLine, clsBlockDetail)

            '-------------------------------------------------------------------------------
            '   値の初期設定
            '-------------------------------------------------------------------------------

            shtTitleHeight = 0

            ' Per-line work arrays, 1-based like pobjCtrl, with slot 0 unused.
            ReDim Preserve shtTitleWidth(pshtCtrlCnt)
            ReDim Preserve shtWidth(pshtCtrlCnt)
            ReDim Preserve shtColumnWidth(pshtCtrlCnt)
            ReDim Preserve shtTitleHeight2(pshtCtrlCnt)

            For shtCnt = 1 To pshtCtrlCnt
                shtTitleWidth(shtCnt) = 0
                shtWidth(shtCnt) = 0
                shtColumnWidth(shtCnt) = 0
                shtTitleHeight2(shtCnt) = 0
            Next

            warshtHeight = 28 'ブロック作成時のデフォルトの高さ
            '-------------------------------------------------------------------------------
            '   行の高さを計算します
            '-------------------------------------------------------------------------------
            For shtCnt = 1 To pshtCtrlCnt
                ' Each line reports its title width, its content width and its title height
                ' through ByRef arguments, measured with formGraphics.
                CType(pobjCtrl(shtCnt), clsAdvDetailLineCtrl).pGetLayout(formGraphics, shtTitleWidth(shtCnt), shtWidth(shtCnt), shtTitleHeight2(shtCnt))

                ' A line's column width is the wider of its title and its content, so a 120-wide
                ' title over 90-wide content gives 120.
                If shtTitleWidth(shtCnt) > shtWidth(shtCnt) Then

                    shtColumnWidth(shtCnt) = shtTitleWidth(shtCnt)
                Else
                    shtColumnWidth(shtCnt) = shtWidth(shtCnt)
                End If
                shtSumWidth = CType(shtSumWidth + shtColumnWidth(shtCnt), Short)
                ' The block's title height is the tallest title among the lines, and every line is
                ' later given that same height so the titles line up.
                If shtTitleHeight2(shtCnt) > shtTitleHeight Then
                    'タイトル高さが変更された場合（大きくなっている場合)
                    shtTitleHeight = shtTitleHeight2(shtCnt)
                End If
            Next
            pshtTitleHeight = shtTitleHeight
            If tlrEntBlock.pshtIndexDspFlg = 1 Then
                shtSumWidth = shtSumWidth + 20 '単票のポジション指定の場合のpshtIndexDspFlg対応処理も含めて幅を２０追加
            End If

            ' Adds 4 for the 2-pixel border on each side; the lines start at pshtX + 2 below.
            shtSumWidth = CType(shtSumWidth + 4, Short)

            ' In both branches the block width becomes exactly the summed width and rshtWidth
            ' receives the size of the change as a non-negative number, whether the block grew or
            ' shrank; both branches set the result to True, so the function returns True on every
            ' path.
            If shtSumWidth > pshtWidth Then
                'ブロックの幅を変更する場合
                blnRet = True

                rshtWidth = CType(shtSumWidth - pshtWidth, Short)
                pshtWidth = shtSumWidth

            Else
                blnRet = True
                rshtWidth = CType(pshtWidth - shtSumWidth, Short)
                pshtWidth = shtSumWidth
            End If

            lngPreX = CType(pshtX + 2, Short)
            lngPreY = CType(pshtY + 2, Short)
            lngSumHeight = 0

            '高さ変更に対応

            If tlrEntBlock.pshtIndexDspFlg = 1 Then
                ' Lines start 20 pixels further right when the row-number strip is shown, matching
                ' the 20 added to the width.
                lngPreX = CType(lngPreX + 20, Short)
            End If

            ' Block height is the title height plus 26 per data row plus 2; for a 26-pixel title
            ' and 3 rows that is 26 + 78 + 2 = 106, and the sum row below adds 28 to make 134.
            lngSumHeight = CType(shtTitleHeight + 26 * tlrEntBlock.pintLineCount + 2, Short)

            '計算列の高さを加算
            If tlrEntBlock.pshtSumRecordFlg = 1 Then
                lngSumHeight = CType(lngSumHeight + 26 + 2, Short)
            End If

            '座標をセット

            For shtCnt = 1 To pshtCtrlCnt
                ' Lines are placed left to right with no gap, each at its own column width, and
                ' all share the block height and the common title height.
                CType(pobjCtrl(shtCnt), clsAdvDetailLineCtrl).pSetLayout(lngPreX, lngPreY, shtColumnWidth(shtCnt), lngSumHeight, shtTitleHeight)
                lngPreX = CType(lngPreX + shtColumnWidth(shtCnt), Short)
            Next
            ' Only the height difference is returned in rshtHeight; pshtHeight itself is not
            ' changed here, and rshtHeight keeps the value passed in when the height is unchanged.
            If lngSumHeight <> pshtHeight Then
                'ブロックの高さを変更する場合
                blnRet = True

                rshtHeight = CType(lngSumHeight - pshtHeight, Short)

            End If
            Return blnRet
        End Function

    End Class
End Namespace
