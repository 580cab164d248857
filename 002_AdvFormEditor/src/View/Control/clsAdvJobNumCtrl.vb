' Draws and hit-tests a fixed-size placeholder box with a numbering caption, placed inside a
' multi-line item of the form editor. No position is kept here: pshtX and pshtY are recomputed on
' each read from the parent control's parent item, so pChkContains and pPaint follow the item when
' it moves. The size comes from mInit, or from pSetLayout for the width only, while pGetLayout
' always reports 260 to the layout pass. pCopy duplicates size, name and type codes but not
' position.
Option Strict Off
Option Explicit On

Imports AdvFormEditor.Entity.Control


Namespace View.Control
    ''' <summary>
    ''' 採番コントロール
    ''' </summary>
    <Serializable()> Public Class clsAdvJobNumCtrl
        Inherits clsAdvCtrlBase

#Region "商品区分部品配置座標"

        ''' <summary>
        ''' 親コントロールのX座標を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns>親コントロールのX座標</returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property pshtX() As Short
            Get
                Dim objMLineItem As Item.clsAdvMultiLineItemCtrl

                ' The parent control's parent item is assigned to a clsAdvMultiLineItemCtrl
                ' variable. With Option Strict Off this converts at run time, so the item must be
                ' of that type or the read fails.
                objMLineItem = pobjParentControl.pobjParentItem

                ' The 2 px offset insets the control inside the item's input area; for example, an
                ' input X of 100 gives 102.
                Return objMLineItem.pshtInputX + 2
            End Get
        End Property

        ''' <summary>
        ''' 親コントロールのY座標を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns>親コントロールのY座標</returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property pshtY() As Short
            Get
                Dim objMLineItem As Item.clsAdvMultiLineItemCtrl

                objMLineItem = pobjParentControl.pobjParentItem

                Return objMLineItem.pshtInputY + 2
            End Get
        End Property

#End Region

        ''' <summary>
        ''' 初期化処理を行います。
        ''' </summary>
        ''' <param name="vshtX">コントロールのX座標</param>
        ''' <param name="vshtY">コントロールのY座標</param>
        ''' <param name="vshtWidth">コントロールの幅</param>
        ''' <param name="vshtHeight">コントロールの高さ</param>
        ''' <remarks></remarks>
        Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            ' vshtX and vshtY are not stored because the position is always derived from the
            ' parent item through pshtX and pshtY.
            pshtWidth = vshtWidth
            pshtHeight = vshtHeight
            ' Fixed type and kind codes for this control; pCopy carries them over to copies.
            pshtType = 9
            pshtKind = 3
        End Sub

        ''' <summary>
        ''' 座標がコントロール内に入っているかどうか確認します。
        ''' </summary>
        ''' <param name="vintX">確認する座標のX値</param>
        ''' <param name="vintY">確認する座標のY値</param>
        ''' <returns>True:コントロール座標内</returns>
        ''' <remarks></remarks>
        Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            Dim rctCtrl As System.Drawing.Rectangle

            ' The hit area combines the derived position with the stored width and height, so it
            ' moves with the parent item.
            rctCtrl.X = pshtX
            rctCtrl.Y = pshtY
            rctCtrl.Width = pshtWidth
            rctCtrl.Height = pshtHeight

            ' Rectangle.Contains excludes the right and bottom edges: with X 102 and width 260, x
            ' 361 is inside and x 362 is not.
            Return rctCtrl.Contains(vintX, vintY)
        End Function

        ''' <summary>
        ''' コントロールを描画します。
        ''' </summary>
        ''' <param name="vArgs">描画用イベントアーギュメント</param>
        ''' <param name="robjCtrl">商品区分Entityクラス</param>
        ''' <remarks></remarks>
        Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As Entity.Control.clsCtrlBase)
            Dim objCtrlJobNo As clsCtrlJobNo = robjCtrl
            Dim objFont As System.Drawing.Font
            Dim objFontStyle As System.Drawing.FontStyle
            Dim objBrush As System.Drawing.SolidBrush
            Dim objFmt As System.Drawing.StringFormat
            Dim objPen As Pen
            Dim err As System.Drawing.Rectangle
            Dim rtf As System.Drawing.RectangleF
            Dim objBrushBack As System.Drawing.SolidBrush
            Dim shtLine As Short = 1

            objPen = New Pen(SystemColors.GrayText, shtLine)

            objBrushBack = New SolidBrush(Color.White)
            objBrush = New SolidBrush(SystemColors.GrayText)
            ' Uses the style's control font face unless it is 指定なし, in which case a fixed fallback
            ' face is used. The size is fixed at 12 pixels, unlike clsAdvMasterReferCtrl, which
            ' also reads the configured size.
            objFont = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし",
                                   basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString,
                               CSng("12"),
                               objFontStyle,
                               System.Drawing.GraphicsUnit.Pixel)

            objFmt = New StringFormat

            objFontStyle = System.Drawing.FontStyle.Regular

            objFmt.LineAlignment = StringAlignment.Center

            err.X = pshtX
            err.Y = pshtY
            ' The box is 260 - 7 * 1 = 253 px wide and 1 px shorter than pshtHeight, so the 1 px
            ' outline stays within the 260 width that pGetLayout reports.
            err.Width = 260 - (shtLine * 7)
            err.Height = pshtHeight - shtLine

            rtf.X = err.X
            rtf.Y = err.Y
            rtf.Width = err.Width
            rtf.Height = err.Height

            ' Fill first and outline second, so the fill does not cover the border.
            vArgs.Graphics.FillRectangle(objBrushBack, err)
            vArgs.Graphics.DrawRectangle(objPen, err)

            ' Only a fixed caption is drawn, vertically centred and left-aligned; the entity
            ' converted at the top of the method supplies no data to the picture.
            vArgs.Graphics.DrawString("　（　採番　）",
                                      objFont, objBrush, rtf,
                                      objFmt)

            objBrush.Dispose()

            objFmt.Dispose()
            objFont.Dispose()

            objBrushBack.Dispose()
            objPen.Dispose()
        End Sub

        ''' <summary>
        ''' objFromの値を自身にコピーします。
        ''' </summary>
        ''' <param name="objFrom">コピー元</param>
        ''' <remarks></remarks>
        Public Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
            With objFrom
                ' Position is not copied because it is derived from the parent item on each read.
                pshtWidth = .pshtWidth
                pshtHeight = .pshtHeight
                pstrName = .pstrName

                pshtType = .pshtType
                pshtKind = .pshtKind
            End With
        End Sub

#Region " レイアウト計算用 メソッド定義 "

        ''' <summary>
        ''' レイアウト計算用メソッドです。
        ''' </summary>
        ''' <param name="formGraphics">使用するグラフィック</param>
        ''' <param name="rshtWidth">（戻り値）コントロールの幅</param>
        ''' <param name="robjCtrl">商品区分Entityクラス</param>
        ''' <remarks></remarks>
        Public Overrides Sub pGetLayout(ByRef formGraphics As Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
            ' The width is constant whatever graphics or entity is passed in.
            rshtWidth = 260
        End Sub

        ''' <summary>
        ''' （補助）適当な値の高さを返します。
        ''' </summary>
        ''' <param name="robjCtrl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function pGetHeight(ByRef robjCtrl As clsCtrlJobNo) As Short
            ' Returns the stored height; the entity argument is not read.
            pGetHeight = pshtHeight
        End Function

        ''' <summary>
        ''' 大きさを設定します。
        ''' </summary>
        ''' <param name="vshtX">コントロールのX座標</param>
        ''' <param name="vshtY">コントロールのY座標</param>
        ''' <param name="vshtWidth">コントロールの幅</param>
        ''' <param name="vshtHeight">コントロールの高さ</param>
        ''' <remarks></remarks>
        Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            ' Only the width is kept, and the position and height arguments are ignored. Because
            ' of Shadows, a call made through a clsAdvCtrlBase reference runs the base pSetLayout
            ' instead of this one.
            pshtWidth = vshtWidth
        End Sub

#End Region

    End Class
End Namespace
