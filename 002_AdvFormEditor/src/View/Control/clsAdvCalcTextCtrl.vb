#Region " explanation "
'
'	機能	: カレントフォームに表示されている計算文字列のデータクラスをサーバーで管理
'	備考	: 
'
#End Region

Imports AdvFormEditor.Entity
Imports AdvFormEditor.View.Item
Imports System.Drawing
Imports System.Windows.Forms

Namespace View.Control
	''' <summary>
	''' Serializable editor control for a calculation field inside a multi-line item. Its position
	''' is always computed from the parent item's input area. pGetLayout reports a width, and pPaint
	''' draws an optional leading string, a fixed 100-pixel white box holding gray placeholder text,
	''' and an optional trailing string. Fonts and text color come from the shared style in
	''' basAdvEditCommon.pobjAdvForm.pobjStyle, so pGetLayout and pPaint measure with the same
	''' settings.
	''' </summary>
	<Serializable()> _
Public Class clsAdvCalcTextCtrl
	Inherits clsAdvCtrlBase
#Region " コンストラクタ "
    '** explanation *********************************************************************
    '*
    '*	機能	: コンストラクタ
    '*	備考	: 初期値を設定する
    '*
    '***********************************************************************
    '******************
    Public Sub New()
        '******************

    End Sub
#End Region
#Region " プロパティ "
    '** explanation *********************************************************************
    '*
    '*	機能	: コントロールの位置(x軸)を返す(ReadOnly)
    '*	備考	: 親コントロールの位置を返す
    '*
    '***********************************************************************
    '********************
    Public Overrides ReadOnly Property pshtX() As Short
        '********************
        Get
            ' The position is derived and never stored: the control sits 2 pixels right of the
            ' parent item's input X, so moving the item moves the control. The parent item must be
            ' a clsAdvMultiLineItemCtrl or the cast throws InvalidCastException.
            Return CType(pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputX + 2
        End Get
    End Property
    '** explanation *********************************************************************
    '*
    '*	機能	: コントロールの位置(y軸)を返す(ReadOnly)
    '*	備考	: 親コントロールの位置を返す
    '*
    '***********************************************************************
    '********************
    Public Overrides ReadOnly Property pshtY() As Short
        '********************
        Get
            ' The same 2-pixel inset applies on the vertical axis, taken from the parent item's
            ' input Y; for example, an input Y of 40 places the control at 42.
            Return CType(pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputY + 2
        End Get
    End Property
#End Region
#Region " パブリック関数 "
    '** explanation *********************************************************************
    '*
    '*	機能	: 計算文字列コントロールの初期化を行う
    '*	備考	: デフォルトコントロールサイズ設定
    '*
    '*
    '***********************************************************************
    '************************************************************************
    Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, _
                                ByVal vshtWidth As Short, ByVal vshtHeight As Short)
        '************************************************************************
        pshtWidth = vshtWidth
        ' vshtX and vshtY are not kept because pshtX and pshtY are always computed from the parent
        ' item; only the size and the fixed type and kind codes are stored.
        pshtHeight = vshtHeight
        pshtType = 7
        pshtKind = 3

    End Sub

    '** explanation *********************************************************************
    '*
    '*	機能	: 計算文字列コントロールの範囲内か確認
    '*	備考	: 
    '*
    '***********************************************************************
    '*******************************************************************
    Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
    '*******************************************************************
        Dim objRect As Rectangle

        ' The hit test combines the derived position with the stored width and height.
        ' Rectangle.Contains includes the left and top edges and excludes the right and bottom
        ' ones, so with X 42 and width 146, x 187 is inside and x 188 is not.
        objRect.X = Me.pshtX
        objRect.Y = Me.pshtY
        objRect.Width = Me.pshtWidth
        objRect.Height = Me.pshtHeight

        Return objRect.Contains(vintX, vintY)
    End Function
    '** explanation *********************************************************************
    '*
    '*	機能	: 計算文字列コントロールの描画を行う
    '*	備考	: 
    '*
    '***********************************************************************
    '**********************************************************************************
    Public Overrides Sub pPaint(ByVal vArgs As PaintEventArgs, ByRef robjCtrl As Entity.Control.clsCtrlBase)
        '**********************************************************************************
        Const cpshtEditBorder As Short = 1

        Dim objSolidBrush As SolidBrush
        Dim objCalc As Entity.Control.clsCtrlCalc
        Dim objPen As Pen
        Dim objPenBorder As SolidBrush

        Dim objFontBack As Font
        Dim objFontFore As Font
        Dim objFontStyle As FontStyle
        Dim objFormat As StringFormat

        Dim intPreFixFore As Integer
        Dim intPreFixBack As Integer
        Dim rectEdit As Rectangle
        Dim rectEditF As RectangleF
        Dim intRed As Integer
        Dim intBlue As Integer
        Dim intGrin As Integer

        ' The entity is cast to clsCtrlCalc to read its leading and trailing strings; any other
        ' entity type throws here.
        objCalc = CType(robjCtrl, Entity.Control.clsCtrlCalc)
        ' Gray 1-pixel pen for the box outline. cpshtEditBorder is also subtracted from every
        ' drawing height below, so the outline stays within pshtHeight.
        objPen = New Pen(SystemColors.GrayText, cpshtEditBorder)

        ' White brush that fills the box before its outline is drawn.
        objPenBorder = New SolidBrush(Color.White)

        ' Only bold, underline and italic are recognized, case-insensitively; any other decoration
        ' value gives Regular.
        Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration.ToLower
            Case "bold"
                objFontStyle = FontStyle.Bold
            Case "underline"
                objFontStyle = FontStyle.Underline
            Case "italic"
                objFontStyle = FontStyle.Italic
            Case Else
                objFontStyle = FontStyle.Regular
        End Select

        ' objFontStyle follows the decoration setting, as in pGetLayout. A style value of
        ' "指定なし" falls back to the listed face and to size
        ' 12. The size string must convert to Single or the conversion throws. Sizes are in
        ' pixels.
        objFontFore = New Font(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CType(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString(), Single), _
                            objFontStyle, GraphicsUnit.Pixel)

        ' The placeholder font is always 12 pixels whatever size the style sets, so only the
        ' leading and trailing strings follow the configured size.
        objFontBack = New Font(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CType("12", Single), _
                            objFontStyle, GraphicsUnit.Pixel)

        objFormat = New StringFormat
        intPreFixFore = 0
        intPreFixBack = 0

        objFontStyle = FontStyle.Regular
        ' Text is centered vertically in each rectangle and, with the default horizontal
        ' alignment, starts at its left edge.
        objFormat.LineAlignment = StringAlignment.Center

        ' The color string is read as hex pairs from characters 1-2, 3-4 and 5-6, skipping the
        ' first character; for example, "#336699" gives red 51, green 102 and blue 153. A string
        ' shorter than 7 characters makes Substring throw, and a non-hex pair makes CInt throw.
        intRed = CInt("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
        intGrin = CInt("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
        intBlue = CInt("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))
        ' Brush in the configured text color for the leading string; it is disposed and recreated
        ' around the gray placeholder.
        objSolidBrush = New SolidBrush(Color.FromArgb(intRed, intGrin, intBlue))

        ' An empty leading string leaves intPreFixFore at 0, so the box starts right at pshtX.
        If objCalc.pstrPreFixFore <> "" Then
            With vArgs.Graphics.MeasureString(objCalc.pstrPreFixFore, objFontFore)
                ' The leading width is the measured width plus 1, rounded to the nearest integer
                ' by CType; for example, a measured 20.4 gives 21.
                intPreFixFore = CType(.Width + 1.0F, Integer)
            End With

            rectEditF.X = Me.pshtX
            rectEditF.Y = Me.pshtY
            rectEditF.Width = intPreFixFore
            rectEditF.Height = pshtHeight - cpshtEditBorder

            vArgs.Graphics.DrawString(objCalc.pstrPreFixFore, objFontFore, objSolidBrush, rectEditF, objFormat)
        End If

        ' The first color brush is released here; the gray placeholder and the trailing string
        ' each get a new brush below.
        objSolidBrush.Dispose()

        ' The trailing string is measured with objFontFore, the same font later used to draw it,
        ' so its width is ready for the draw after the box.
        If objCalc.pstrPreFixBack <> "" Then
            With vArgs.Graphics.MeasureString(objCalc.pstrPreFixBack, objFontFore)
                intPreFixBack = CType(.Width + 1.0F, Integer)
            End With
        End If

        '罫線
        rectEdit.X = Me.pshtX + intPreFixFore
        ' The box starts after the leading string and is always 100 pixels wide, matching the
        ' fixed 100 added in pGetLayout; for example, pshtX 42 with a leading width of 21 puts the
        ' box at 63.
        rectEdit.Y = Me.pshtY
        rectEdit.Width = 100
        rectEdit.Height = pshtHeight - cpshtEditBorder

        rectEditF.X = rectEdit.X
        rectEditF.Y = rectEdit.Y
        rectEditF.Width = rectEdit.Width
        rectEditF.Height = rectEdit.Height

        ' The fill must come before the outline, otherwise the white interior would paint over the
        ' gray border.
        vArgs.Graphics.FillRectangle(objPenBorder, rectEdit)
        vArgs.Graphics.DrawRectangle(objPen, rectEdit)


        ' The gray brush gives the placeholder the system gray-text color rather than the
        ' configured text color.
        objSolidBrush = New SolidBrush(SystemColors.GrayText)

        ' Fixed placeholder text is drawn inside the box rectangle with the 12-pixel font, so the
        ' box shows the same text whatever the entity holds.
        vArgs.Graphics.DrawString("　（　計算　）", objFontBack, objSolidBrush, rectEditF, objFormat)

        objSolidBrush.Dispose()
        ' The brush is rebuilt in the configured text color from the components parsed earlier,
        ' for the trailing string.
        objSolidBrush = New SolidBrush(Color.FromArgb(intRed, intGrin, intBlue))

        If objCalc.pstrPreFixBack <> "" Then
            ' The trailing string starts at the box's right edge; with the numbers above, 42 + 21
            ' + 100 = 163.
            rectEditF.X = Me.pshtX + intPreFixFore + rectEdit.Width
            rectEditF.Y = Me.pshtY
            rectEditF.Width = intPreFixBack
            rectEditF.Height = pshtHeight - cpshtEditBorder

            vArgs.Graphics.DrawString(objCalc.pstrPreFixBack, objFontFore, objSolidBrush, rectEditF, objFormat)
        End If


        ' Each GDI+ object created in this method is released before returning, including the last
        ' brush, even when no trailing string was drawn.
        objSolidBrush.Dispose()
        objFormat.Dispose()
        objFontFore.Dispose()
        objFontBack.Dispose()
        objPenBorder.Dispose()
        objPen.Dispose()
    End Sub

    '***********************************************************************
    Public Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
        '***********************************************************************
        With objFrom
            ' Only size, name and the type and kind codes are copied; position needs no copying
            ' because it comes from the parent item.
            pshtWidth = .pshtWidth
            pshtHeight = .pshtHeight
            pstrName = .pstrName
            pshtType = .pshtType
            pshtKind = .pshtKind
        End With
    End Sub

    '** explanation *********************************************************************
    '*
    '*	機能	: コントロールの幅の初期レイアウトを行う
    '*	備考	: デフォルトコントロールサイズ設定
    '*
    '*
    '***********************************************************************
    '*****************************************************************************************
    Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
        '******************************************************************************************
        Dim objFont As Font
        Dim objCalc As Entity.Control.clsCtrlCalc
        Dim objFontStyle As FontStyle
        Dim intBuff, intLength As Short
        Dim cpshtInterval As Short

        ' intBuff accumulates the total width, and cpshtInterval is the 1-pixel gap added after
        ' each string.
        objCalc = CType(robjCtrl, Entity.Control.clsCtrlCalc)
        intBuff = 0
        cpshtInterval = 1

        '------------------------------------------------------------------------------------------------
        ' 編集枠のフォント設定
        '-------------------------------------------
        With basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
            ' This uses the same decoration mapping as pPaint, so strings are measured in the
            ' style they are drawn with; normal and unknown values both give Regular.
            Select Case .ToLower
                Case "bold"
                    objFontStyle = FontStyle.Bold
                    Exit Select
                Case "underline"
                    objFontStyle = FontStyle.Underline
                    Exit Select
                Case "italic"
                    objFontStyle = FontStyle.Italic
                    Exit Select
                Case "normal"
                    objFontStyle = FontStyle.Regular
                Case Else
                    objFontStyle = FontStyle.Regular
            End Select
        End With
        '-------------------------------------------
        ' フォント設定
        '-------------------------------------------
        objFont = New Font(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CType(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString(), Single), _
                            objFontStyle, GraphicsUnit.Pixel)

        '------------------------------------------------------------------------------------------------
        ' レイアウトの設定
        '------------------------------------------------------------------------------------------------
        If objCalc.pstrPreFixFore <> "" Then
            ' 前置文字が設定されている場合
            intLength = CType(formGraphics.MeasureString(objCalc.pstrPreFixFore, objFont).Width, Short)
            ' The leading width is the measured width rounded by CType to Short, plus 1; for
            ' example, 20.4 gives 20 + 1 = 21, so intBuff becomes 21.
            intBuff = CType(intBuff + intLength + cpshtInterval, Short)
        End If

        ' 入力枠の長さを設定
        '-------------------------------------------
        intBuff = CType(intBuff + 100, Short)
        '------------------------------------------------------------------------------------------------

        If objCalc.pstrPreFixBack <> "" Then
            ' 後置文字が設定されている場合
            intLength = CType(formGraphics.MeasureString(objCalc.pstrPreFixBack, objFont).Width, Short)
            ' Continuing the example, the 100-pixel box brings intBuff to 121, and a trailing
            ' string measured at 15.6 adds 16 + 1 to reach 138.
            intBuff = CType(intBuff + intLength + cpshtInterval, Short)
        End If

        objFont.Dispose()

        ' The reported width adds 8 pixels of margin, so the example ends at 146. This method does
        ' not write pshtWidth; in this class only mInit, pCopy and pSetLayout do, and pGetHeight
        ' simply returns the stored pshtHeight.
        rshtWidth = CType(intBuff + cpshtInterval * 8, Short)
    End Sub
    '*******************************************************************************************************
    Public Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
        '*******************************************************************************************************
        pGetHeight = pshtHeight
    End Function
    '*****************************************************************************************
    Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
        '*****************************************************************************************
        pshtWidth = vshtWidth
    End Sub
#End Region
End Class
End Namespace
