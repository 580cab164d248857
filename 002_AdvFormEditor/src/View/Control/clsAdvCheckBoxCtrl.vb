#Region " Explanation "
'
'	機能	: カレントフォームに表示された全てのチェックボックスのデータクラスをサーバーで管理
'	備考	: 
'
#End Region

Imports AdvFormEditor.View.Item

Namespace View.Control
	''' <summary>
	''' Serializable editor control for a check box inside a multi-line item. Its X and Y are
	''' computed from the parent item's input area or from the sibling at index pintControlNumber -
	''' 1, so check boxes chain along a row and start a new row when their entity asks for a line
	''' break. pPaint draws an embedded on or off bitmap followed by the trailing string as a label,
	''' and both pPaint and pGetLayout overwrite pshtWidth from the measured label, which in turn
	''' moves any control placed after it.
	''' </summary>
	<Serializable()> _
Public Class clsAdvCheckBoxCtrl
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
    '*	備考	: 親コントロールの位置を返す (x軸は手前のcheckBoxのX軸に合わせる)
    '*
    '***********************************************************************
    '********************
    Public Overrides ReadOnly Property pshtX() As Short
        '********************
        Get
            ' Without a control number neither branch runs and the getter ends without a Return,
            ' which yields 0 for Short.
            If pintControlNumber.HasValue Then
                Select Case pintControlNumber
                    Case 1
                        ' The first control sits 2 pixels inside the parent item's input area.
                        Return CType(pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputX + 2
                    Case Else
                        Dim objCheck As Entity.Control.clsCtrlCheck
                        objCheck = CType(pobjEntControl, Entity.Control.clsCtrlCheck)

                        ' 前項目改行指定がある時
                        If objCheck.pblnCarriageReturn Then
                            ' When this check box's entity asks for a line break, it starts a new
                            ' row back at the input area's 2-pixel inset.
                            Return CType(pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputX + 2
                        Else
                            ' Otherwise it is placed after the sibling stored at index
                            ' pintControlNumber - 1 in the parent item's pobjCtrl list, at that
                            ' sibling's X plus its width plus a 3-pixel gap; for example, X 42 and
                            ' width 54 give 99. The sibling must be a clsAdvEditCtrl or the cast
                            ' throws.
                            Return CType(pobjParentControl.pobjParentItem.pobjCtrl(pintControlNumber - 1), clsAdvEditCtrl).pobjCtrl.pshtX + 3 + _
                                                CType(pobjParentControl.pobjParentItem.pobjCtrl(pintControlNumber - 1), clsAdvEditCtrl).pobjCtrl.pshtWidth
                        End If
                End Select
            End If
        End Get
    End Property
    '** explanation *********************************************************************
    '*
    '*	機能	: コントロールの位置(Y軸)を返す(ReadOnly)
    '*	備考	: 親コントロールの位置を返す
    '*
    '***********************************************************************
    '********************
    Public Overrides ReadOnly Property pshtY() As Short
        '********************
        Get
            Select Case pintControlNumber
                Case 1
                    ' The first control sits 2 pixels below the parent item's input Y; later ones
                    ' take their Y from the same sibling used for X.
                    Return CType(pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputY + 2
                Case Else
                    Dim objCheck As Entity.Control.clsCtrlCheck
                    objCheck = CType(pobjEntControl, Entity.Control.clsCtrlCheck)

                    ' 前項目改行指定がある時
                    If objCheck.pblnCarriageReturn Then
                        ' A line break moves down one 26-pixel row from the sibling; for example,
                        ' a sibling at Y 42 gives 68.
                        Return CType(pobjParentControl.pobjParentItem.pobjCtrl(pintControlNumber - 1), clsAdvEditCtrl).pobjCtrl.pshtY + 26
                    Else
                        ' Without a break the check box stays on the sibling's row.
                        Return CType(pobjParentControl.pobjParentItem.pobjCtrl(pintControlNumber - 1), clsAdvEditCtrl).pobjCtrl.pshtY
                    End If
            End Select
        End Get
    End Property
#End Region
#Region " パブリック関数 "
    '** explanation *********************************************************************
    '*
    '*	機能	: チェックコントロールの初期化を行う
    '*	備考	: デフォルトコントロールサイズ設定
    '*
    '*
    '***********************************************************************
    '************************************************************************
    Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, _
                                ByVal vshtWidth As Short, ByVal vshtHeight As Short)
        '************************************************************************
        pshtWidth = vshtWidth
        ' As in the X and Y properties, the position arguments are ignored; only the size and the
        ' fixed type and kind codes are stored.
        pshtHeight = vshtHeight
        pshtType = 5
        pshtKind = 3
    End Sub

    '** explanation *********************************************************************
    '*
    '*	機能	: チェックコントロールの範囲内か確認
    '*	備考	: 
    '*
    '***********************************************************************
    '*******************************************************************
    Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        '*******************************************************************
        Dim objRect As Rectangle
        ' The hit test uses the current pshtWidth, which pPaint and pGetLayout overwrite, so the
        ' clickable area follows the last measured label.
        objRect.X = Me.pshtX
        objRect.Y = Me.pshtY
        objRect.Width = Me.pshtWidth
        objRect.Height = Me.pshtHeight
        Return objRect.Contains(vintX, vintY)
    End Function
    '** explanation *********************************************************************
    '*
    '*	機能	: チェックコントロールの描画を行う
    '*	備考	: 
    '*
    '***********************************************************************
    '*******************************************************************
    Public Overrides Sub pPaint(ByVal vArgs As PaintEventArgs, ByRef robjCtrl As Entity.Control.clsCtrlBase)
        '*******************************************************************
        Dim objBack As System.IO.Stream
        Dim objCheck As Entity.Control.clsCtrlCheck
        Const cshtImageWidth As Short = 13
        Const cshtInterval As Short = 1

        ' The entity must be a clsCtrlCheck; its pblnInitial picks the checked or unchecked
        ' bitmap, and its pstrPreFixBack is the label.
        objCheck = CType(robjCtrl, Entity.Control.clsCtrlCheck)

        ' チェックマークの描画
        If objCheck.pblnInitial Then
            ' The bitmaps are resources embedded in the running assembly, addressed by their
            ' manifest names.
            objBack = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AdvFormEditor.AdvEdit_CheckOn.bmp")
        Else
            objBack = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AdvFormEditor.AdvEdit_CheckOff.bmp")
        End If
        ' Using disposes the image once it has been drawn 2 pixels right and 3 pixels down from
        ' the control's origin; the stream is closed right after.
        Using objImage As Image = Image.FromStream(objBack)
            vArgs.Graphics.DrawImage(objImage, Me.pshtX + cshtInterval * 2, Me.pshtY + cshtInterval * 3)
        End Using
        objBack.Dispose()

        Dim objFontFore As Font
        Dim objFontStyle As FontStyle
        Dim objFormat As StringFormat
        Dim rectEdit As Rectangle
        Dim rectFloat As RectangleF

        Dim intBlue As Integer
        Dim intGrin As Integer
        Dim intRed As Integer
        Dim objSolidBrush As SolidBrush

        ' 基準点より数ピクセル移動した場所にラベル文字位置を設定する
        rectEdit.X = Me.pshtX + cshtImageWidth + (cshtInterval * 3)
        ' The label box starts 16 pixels right of the origin (the 13-pixel image plus 3), for
        ' example at 58 for X 42. It is pshtWidth minus 13 wide and 1 pixel shorter than the
        ' control.
        rectEdit.Y = Me.pshtY
        rectEdit.Width = Me.pshtWidth - cshtImageWidth
        rectEdit.Height = Me.pshtHeight - cshtInterval

        '------------------------------------------------------------------------------------------------
        ' 編集枠のフォント設定
        '-------------------------------------------
        With basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
            ' Only bold, underline and italic are recognized, case-insensitively; normal and any
            ' other value give Regular.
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
        objFontFore = New Font(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CType(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString(), Single), _
                            objFontStyle, GraphicsUnit.Pixel)
        ' The label is left-aligned and centered vertically in its box.
        objFormat = New StringFormat()
        objFormat.Alignment = StringAlignment.Near
        objFormat.LineAlignment = StringAlignment.Center

        ' Color parsing matches the calculation control: hex pairs at characters 1-2, 3-4 and 5-6
        ' after a skipped first character, and the string must be at least 7 characters long.
        intRed = CInt("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
        intGrin = CInt("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
        intBlue = CInt("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))
        objSolidBrush = New SolidBrush(Color.FromArgb(intRed, intGrin, intBlue))
        '------------------------------------------------------------------------------------------------

        ' 前置・後置文字の描画
        rectFloat.X = rectEdit.X
        rectFloat.Y = rectEdit.Y
        rectFloat.Width = rectEdit.Width
        rectFloat.Height = rectEdit.Height
        ' Only the trailing string is drawn as the label; pstrPreFixFore is not read by this
        ' control.
        vArgs.Graphics.DrawString(objCheck.pstrPreFixBack, objFontFore, objSolidBrush, rectFloat, objFormat)

        ' サイズ調整
        With vArgs.Graphics.MeasureString(objCheck.pstrPreFixBack, objFontFore)
            ' Painting rewrites the stored width as 13 plus the label width plus 1, rounded to
            ' Short; for example, a label of 40.2 pixels gives 54. Later hit tests and the next
            ' sibling's X read this value.
            pshtWidth = CType(cshtImageWidth + .Width + cshtInterval, Short)
        End With

        ' The brush, format and font are disposed here; the bitmap and its stream were already
        ' released after the image was drawn.
        objSolidBrush.Dispose()
        objFormat.Dispose()
        objFontFore.Dispose()
    End Sub

    '***********************************************************************
    Public Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
        '***********************************************************************
        With objFrom
            ' Only size, name and the type and kind codes are copied; position stays derived from
            ' the parent item and siblings.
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
    Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
        Dim objFontFore As Font
        Dim objCheck As Entity.Control.clsCtrlCheck
        Dim objFontStyle As FontStyle
        Dim intBuff, intLength As Short
        Dim cshtInterval As Short

        ' intBuff will hold the content width, and cshtInterval is a 1-pixel gap.
        objCheck = CType(robjCtrl, Entity.Control.clsCtrlCheck)
        intBuff = 0
        cshtInterval = 1

        '------------------------------------------------------------------------------------------------
        ' 編集枠のフォント設定
        '-------------------------------------------
        With basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
            ' This uses the same decoration mapping as pPaint, so the label is measured in the
            ' style it is drawn with.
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
        objFontFore = New Font(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CType(IIf(Not basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize = "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString(), Single), _
                            objFontStyle, GraphicsUnit.Pixel)

        '------------------------------------------------------------------------------------------------
        ' レイアウトの設定
        '------------------------------------------------------------------------------------------------
        ' 後置文字が設定されている場合
        intLength = CType(formGraphics.MeasureString(objCheck.pstrPreFixBack, objFontFore).Width, Short)
        ' Layout reserves 24 pixels in front of the label, so a label measured at 40.4 (rounded to
        ' 40) gives 24 + 40 + 1 = 65. This is more than the 13 + label + 1 that pPaint stores.
        intBuff = CType(24 + intLength + cshtInterval, Short)
        ' The layout width is written straight into pshtWidth, so this call alone changes the
        ' control's width and the X of a following sibling.
        pshtWidth = intBuff
        '------------------------------------------------------------------------------------------------
        objFontFore.Dispose()
        ' The reported width adds 4 pixels of margin, so 65 becomes 69.
        rshtWidth = CType(intBuff + cshtInterval * 4, Short)

    End Sub

    Public Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
        ' Height comes from the stored pshtHeight; the entity argument is not read.
        Return pshtHeight
    End Function

    Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
        ' Only the width is taken; X and Y stay derived, and the height keeps the value set by
        ' mInit or pCopy.
        pshtWidth = vshtWidth
    End Sub
#End Region
End Class
End Namespace
