' Draws and sizes a form-editor control made of optional guidance lines, a blue underlined
' reference label, and two raised buttons: one captioned with the entity's pstrReferButton text
' and one captioned クリア. pGetHeight turns the pipe-separated guidance into a height and keeps
' pshtHeight slightly smaller. pGetLayout measures the same pieces to report the total width and
' set pshtWidth. pPaint draws them at a position taken from the parent multi-line item. The
' spacing constants in these three methods must stay in step, or drawing and sizing disagree. Font
' face, size, decoration and colour come from the shared form style in
' basAdvEditCommon.pobjAdvForm, read again on every call.
Namespace View.Control
#Region "　取引参照コントロールクラス　clsAdvReferenceCtrl　"

''' <summary>
''' クラス名     : clsAdvReferenceCtrl
''' 機能         : 取引参照コントロール情報クラス
''' 備考         :
''' </summary>
<Serializable()> _
Public Class clsAdvReferenceCtrl
    Inherits AdvFormEditor.View.Control.clsAdvCtrlBase

#Region "　定数定義　"
    Private Const LABEL_WIDTH As Integer = 85
    ''' <summary>
    ''' Vertical step in pixels between guidance lines. pGetHeight adds it once per line and pPaint
    ''' moves down by it, so changing it changes the height and the drawing together.
    ''' </summary>
    Private Const GUIDANCE_NEXT_HEIGT As Integer = 18

    ''' <summary>
    ''' Fixed label text drawn underlined in blue. pGetLayout measures it with the style font and
    ''' pPaint measures it with an underlined copy of that font.
    ''' </summary>
    Private Const REFERENCE_WORD As String = "（　関連申請　）"
#End Region

#Region "　公開プロパティ　"
    ''' <summary>
    ''' 項目のX座標
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property pshtX() As Short
        Get
            ' Only control number 1 gets a real X. Any other pintControlNumber returns Nothing,
            ' which for a Short is 0, so that control draws and hit-tests from x = 0.
            If pintControlNumber = 1 Then
                ' Places the control 2 pixels inside the parent item's input area. The CType
                ' throws if the parent item is not a clsAdvMultiLineItemCtrl.
                Return CShort(CType(pobjParentControl.pobjParentItem, AdvFormEditor.View.Item.clsAdvMultiLineItemCtrl).pshtInputX + 2)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' 項目のY座標
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property pshtY() As Short
        Get
            ' Y ignores the control number and always sits 2 pixels below the top of the parent
            ' item's input area.
            Return CShort(CType(pobjParentControl.pobjParentItem, AdvFormEditor.View.Item.clsAdvMultiLineItemCtrl).pshtInputY + 2)
        End Get
    End Property
#End Region

#Region "　オブジェクトの初期化処理　mInit　"
    ''' <summary>
    ''' メソッド名   :オブジェクトの初期化処理
    ''' 機能        :
    ''' 引数        :
    ''' 戻り値      : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

        ' Starting width is 100 + 12 + 48 = 160 pixels, and the X, Y and width arguments are
        ' ignored. pGetLayout later overwrites pshtWidth with a measured value.
        pshtWidth = 100
        pshtWidth = pshtWidth + 12.0 + 48.0
        pshtHeight = vshtHeight

        ' Type 15 and kind 3 are carried over by pCopy together with the size.
        pshtType = 15
        pshtKind = 3

    End Sub
#End Region

#Region "　座標チェックメソッド　pChkContains　"
    ''' <summary>
    ''' メソッド名   : 座標チェックメソッド
    ''' 機能        :
    ''' 引数        : 
    ''' 戻り値      : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Shadows Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        ' Declared Shadows, so this hit test runs only when called through a clsAdvReferenceCtrl
        ' reference; a call through the base type reaches the base method. Rectangle.Contains
        ' counts the left and top edges as inside but not the right and bottom edges.
        Dim robjRectangle As New System.Drawing.Rectangle

        With robjRectangle
            .X = pshtX
            .Y = pshtY
            .Width = pshtWidth
            .Height = pshtHeight
        End With
        pChkContains = robjRectangle.Contains(vintX, vintY)
    End Function
#End Region

#Region "　描画処理メソッド　pPaint　"
    ''' <summary>
    ''' メソッド名   : 描画処理メソッド
    ''' 機能        :
    ''' 引数        : 
    ''' 戻り値      : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)
        Dim robjFontBrush As System.Drawing.SolidBrush
        Dim robjTextFont As System.Drawing.Font
        Dim robjReferFont As System.Drawing.Font
        Dim robjButtonFont As System.Drawing.Font
        Dim robjStyle As System.Drawing.FontStyle
        Dim robjFormat As System.Drawing.StringFormat
        Dim robjCtrlFrom As AdvFormEditor.Entity.Control.clsCtrlReference
        Dim robjOKFormat As System.Drawing.StringFormat
        Dim robjGuaidanceFormat As System.Drawing.StringFormat
        Dim robjReferFontBrush As System.Drawing.SolidBrush

        ' Implicit narrowing conversion: the entity passed in must be a clsCtrlReference, or the
        ' assignment fails at run time.
        robjCtrlFrom = robjCtrl

        Dim robjLine As System.Drawing.Pen
        Dim robjLineLight As System.Drawing.Pen
        Dim robjLineBK As System.Drawing.Pen
        Dim robjLineBKDark As System.Drawing.Pen
        Dim robjLineBlue As System.Drawing.Pen
        Dim rrectRectangle As New System.Drawing.Rectangle
        Dim rrectGuaidanceRect As New System.Drawing.RectangleF
        Dim rrectReferRect As New System.Drawing.RectangleF
        Dim robjBackBrush As System.Drawing.SolidBrush
        Dim robjBackControlBrush As System.Drawing.SolidBrush
        Dim rintColorR, rintColorG As Integer
        Dim rintColorB As Integer
        Dim rshtReferWidth As Short

        ' A 1-pixel width is used for every pen, to inset the inner bevel lines, and to shrink the
        ' 26-pixel row height to 25.
        Dim rshtLine As Short = 1
        rshtReferWidth = 48
        robjLine = New System.Drawing.Pen(System.Drawing.SystemColors.Highlight, rshtLine)
        robjLineLight = New System.Drawing.Pen(System.Drawing.SystemColors.ControlLightLight, rshtLine)
        robjLineBK = New System.Drawing.Pen(System.Drawing.SystemColors.ControlDark, rshtLine)
        robjLineBKDark = New System.Drawing.Pen(System.Drawing.SystemColors.ControlDarkDark, rshtLine)
        robjLineBlue = New System.Drawing.Pen(System.Drawing.Color.Blue, rshtLine)
        robjBackBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Window)

        ' When the style's face or size is 指定なし, the font falls back to ＭＳ Ｐゴシック at 12 pixels;
        ' sizes are in pixels, not points.
        With basAdvEditCommon.pobjAdvForm
            'イタリック体等の対応START
            Select Case .pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    robjStyle = System.Drawing.FontStyle.Bold
                Case "underline"
                    robjStyle = System.Drawing.FontStyle.Underline
                Case "italic"
                    robjStyle = System.Drawing.FontStyle.Italic
                Case "normal"
                    robjStyle = System.Drawing.FontStyle.Regular
                ' Any decoration value other than bold, underline or italic gives a regular font.
                Case Else
                    robjStyle = System.Drawing.FontStyle.Regular
            End Select
            'イタリック体等の対応End

            'フォントの設定
            robjTextFont = New System.Drawing.Font( _
                            IIf(.pobjStyle.pstrCtrlFontFace <> "指定なし", .pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CSng(IIf(.pobjStyle.pstrCtrlFontSize <> "指定なし", .pobjStyle.pstrCtrlFontSize, "12").ToString()), _
                            robjStyle, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )

            robjGuaidanceFormat = New System.Drawing.StringFormat
            robjStyle = System.Drawing.FontStyle.Regular
            ' Button captions use a fixed 12-pixel generic serif font that ignores the style.
            ' pGetLayout measures the buttons with the same family and size.
            robjButtonFont = New System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, CSng(12), robjStyle, System.Drawing.GraphicsUnit.Pixel)
            robjOKFormat = New System.Drawing.StringFormat
            robjFormat = New System.Drawing.StringFormat
            robjGuaidanceFormat.Alignment = System.Drawing.StringAlignment.Center
            robjGuaidanceFormat.LineAlignment = System.Drawing.StringAlignment.Center
            robjOKFormat.Alignment = System.Drawing.StringAlignment.Center
            robjOKFormat.LineAlignment = System.Drawing.StringAlignment.Center

            ' The colour is read as #RRGGBB, with characters 1-2, 3-4 and 5-6 as hex pairs, so
            ' #1A2B3C gives R 26, G 43, B 60. A string shorter than seven characters makes
            ' Substring throw.
            rintColorR = CInt("&H" & .pobjStyle.pstrCtrlFontColor.Substring(1, 2))
            rintColorG = CInt("&H" & .pobjStyle.pstrCtrlFontColor.Substring(3, 2))
            rintColorB = CInt("&H" & .pobjStyle.pstrCtrlFontColor.Substring(5, 2))

            'フォントブラシの設定
            robjFontBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(rintColorR, rintColorG, rintColorB))
            robjReferFontBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)

        End With
        Dim rintAdd As Integer
        Dim rhtUP As Integer
        ' rhtUP collects the vertical space used by guidance lines and pushes the label and both
        ' buttons below them.
        rintAdd = 0
        rhtUP = 0
        '' ''ガイダンス・補足
        If robjCtrlFrom.pstrGuaidance <> "" Then
            Dim robjGuaidanceSize As SizeF
            ' The whole unsplit guidance string is measured once, so each line's box gets that
            ' same width.
            robjGuaidanceSize = vArgs.Graphics.MeasureString(robjCtrlFrom.pstrGuaidance, robjTextFont)
            Dim rstrGuaidances() As String = robjCtrlFrom.pstrGuaidance.Split("|"c)
            Dim rstrTemp As String
            For Each rstrTemp In rstrGuaidances
                rintAdd = CInt(robjGuaidanceSize.Width + 1)
                rrectGuaidanceRect.X = pshtX
                ' Each segment after splitting on | is drawn one step lower. With a|b the lines
                ' sit at pshtY and pshtY + 18, and rhtUP ends at 36.
                rrectGuaidanceRect.Y = pshtY + rhtUP
                rrectGuaidanceRect.Width = rintAdd
                rrectGuaidanceRect.Height = CShort(26 - rshtLine)
                ' Replaces the centre alignment set earlier, so guidance text is left aligned but
                ' still vertically centred in its 25-pixel box.
                robjGuaidanceFormat.Alignment = System.Drawing.StringAlignment.Near
                vArgs.Graphics.DrawString(rstrTemp, robjTextFont, robjFontBrush, rrectGuaidanceRect, robjGuaidanceFormat)

                rhtUP = rhtUP + GUIDANCE_NEXT_HEIGT
            Next
        End If


        ' The label font copies the style's face and size but is always underlined, whatever the
        ' decoration setting.
        robjReferFont = New System.Drawing.Font( _
                            IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", _
                                basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, _
                                "ＭＳ Ｐゴシック").ToString(), _
                            CSng(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", _
                                basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, _
                                "12").ToString()), _
                            System.Drawing.FontStyle.Underline, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )

        Dim robjReferTextSize As SizeF

        robjReferTextSize = vArgs.Graphics.MeasureString(REFERENCE_WORD, robjReferFont)
        rrectReferRect.X = pshtX
        ' The label box starts 3 pixels below the buttons' top and is 25 - 5 = 20 pixels high. In
        ' the a|b example its top is pshtY + 39.
        rrectReferRect.Y = pshtY + rhtUP + 3
        rrectReferRect.Width = robjReferTextSize.Width
        rrectReferRect.Height = CShort(26 - rshtLine) - 5

        ' The label is filled with the window colour before its text is drawn, so it has a plain
        ' background.
        vArgs.Graphics.FillRectangle(robjBackBrush, rrectReferRect)
        vArgs.Graphics.DrawString(REFERENCE_WORD, robjReferFont, robjReferFontBrush, rrectReferRect, robjFormat)

        'グレーの枠線
        robjBackControlBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
        ' The reference button is its caption width plus 6 pixels wide. It is placed 6 pixels
        ' right of the label's measured right edge, at the same top as any guidance-shifted row,
        ' and is 22 pixels high.
        robjReferTextSize = vArgs.Graphics.MeasureString(robjCtrlFrom.pstrReferButton, robjButtonFont)
        rshtReferWidth = CShort(robjReferTextSize.Width + 6)
        rrectRectangle.X = CInt(rrectReferRect.X + rrectReferRect.Width + 6)
        rrectRectangle.Y = pshtY + rhtUP
        rrectRectangle.Width = rshtReferWidth
        rrectRectangle.Height = 22
        vArgs.Graphics.FillRectangle(robjBackControlBrush, rrectRectangle)
        ' Bevel: light lines on the top and left, ControlDark lines one pixel inside the bottom
        ' and right, and ControlDarkDark lines on the outer bottom and right edges, which gives a
        ' raised button look.
        vArgs.Graphics.DrawLine(robjLineLight, rrectRectangle.X, rrectRectangle.Y, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y)
        vArgs.Graphics.DrawLine(robjLineLight, rrectRectangle.X, rrectRectangle.Y, rrectRectangle.X, rrectRectangle.Y + rrectRectangle.Height)
        vArgs.Graphics.DrawLine(robjLineBK, rrectRectangle.X + rshtLine, rrectRectangle.Y + rrectRectangle.Height - rshtLine, rrectRectangle.X + rrectRectangle.Width - rshtLine, rrectRectangle.Y + rrectRectangle.Height - rshtLine)
        vArgs.Graphics.DrawLine(robjLineBK, rrectRectangle.X + rrectRectangle.Width - rshtLine, rrectRectangle.Y + rshtLine, rrectRectangle.X + rrectRectangle.Width - rshtLine, rrectRectangle.Y + rrectRectangle.Height - rshtLine)
        vArgs.Graphics.DrawLine(robjLineBKDark, rrectRectangle.X, rrectRectangle.Y + rrectRectangle.Height, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y + rrectRectangle.Height)
        vArgs.Graphics.DrawLine(robjLineBKDark, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y + rrectRectangle.Height)
        ' The caption rectangle is reset to the button box so that centred formatting puts the
        ' caption in the middle of the button.
        rrectReferRect.X = CInt(rrectRectangle.X)
        rrectReferRect.Y = CInt(rrectRectangle.Y)
        rrectReferRect.Width = CInt(rrectRectangle.Width)
        rrectReferRect.Height = CInt(rrectRectangle.Height)
        vArgs.Graphics.DrawString(robjCtrlFrom.pstrReferButton, robjButtonFont, New System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlText), rrectReferRect, robjOKFormat)

        'グレーの枠線
        robjBackControlBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
        ' The Clear button repeats the same drawing. Its size comes from its own caption and it
        ' starts 6 pixels right of the reference button's right edge.
        robjReferTextSize = vArgs.Graphics.MeasureString("クリア", robjButtonFont)
        rshtReferWidth = CShort(robjReferTextSize.Width + 6)
        rrectRectangle.X = rrectRectangle.X + rrectRectangle.Width + 6
        rrectRectangle.Y = pshtY + rhtUP
        rrectRectangle.Width = rshtReferWidth
        rrectRectangle.Height = 22
        vArgs.Graphics.FillRectangle(robjBackControlBrush, rrectRectangle)
        vArgs.Graphics.DrawLine(robjLineLight, rrectRectangle.X, rrectRectangle.Y, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y)
        vArgs.Graphics.DrawLine(robjLineLight, rrectRectangle.X, rrectRectangle.Y, rrectRectangle.X, rrectRectangle.Y + rrectRectangle.Height)
        vArgs.Graphics.DrawLine(robjLineBK, rrectRectangle.X + rshtLine, rrectRectangle.Y + rrectRectangle.Height - rshtLine, rrectRectangle.X + rrectRectangle.Width - rshtLine, rrectRectangle.Y + rrectRectangle.Height - rshtLine)
        vArgs.Graphics.DrawLine(robjLineBK, rrectRectangle.X + rrectRectangle.Width - rshtLine, rrectRectangle.Y + rshtLine, rrectRectangle.X + rrectRectangle.Width - rshtLine, rrectRectangle.Y + rrectRectangle.Height - rshtLine)
        vArgs.Graphics.DrawLine(robjLineBKDark, rrectRectangle.X, rrectRectangle.Y + rrectRectangle.Height, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y + rrectRectangle.Height)
        vArgs.Graphics.DrawLine(robjLineBKDark, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y, rrectRectangle.X + rrectRectangle.Width, rrectRectangle.Y + rrectRectangle.Height)
        rrectReferRect.X = CInt(rrectRectangle.X)
        rrectReferRect.Y = CInt(rrectRectangle.Y)
        rrectReferRect.Width = CInt(rrectRectangle.Width)
        rrectReferRect.Height = CInt(rrectRectangle.Height)
        vArgs.Graphics.DrawString("クリア", robjButtonFont, New System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlText), rrectReferRect, robjOKFormat)

        robjGuaidanceFormat.Dispose()
        robjTextFont.Dispose()
        robjButtonFont.Dispose()
        robjOKFormat.Dispose()
        robjBackControlBrush.Dispose()

        robjBackBrush.Dispose()
        robjLine.Dispose()

        robjLineLight.Dispose()
        robjLineBK.Dispose()
        robjLineBKDark.Dispose()
        robjLine.Dispose()
    End Sub
#End Region

#Region "　初期化　pSetRect　"
    ''' <summary>
    ''' メソッド名     : 初期化
    ''' 機能          : オブジェクトをコピーする
    ''' 引数          : Short           X座標
    '''                                  Y座標
    ''' 戻り値        : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub pSetRect(ByVal vshtX As Short, ByVal vshtY As Short)
    End Sub
#End Region

#Region "　コピーメソッド　pCopy　"
    ''' <summary>
    ''' メソッド名     : コピーメソッド
    ''' 機能          : オブジェクトをコピーする
    ''' 引数          : clsAdvReferenceCtrl           項目コントロール
    ''' 戻り値        : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Sub pCopy(ByRef objFrom As clsAdvReferenceCtrl)
        ' Overloads with the derived parameter type, so it is chosen only when the argument is
        ' typed clsAdvReferenceCtrl. Only size, name, type and kind are copied; position always
        ' comes from the parent item through pshtX and pshtY.
        Dim robjCtrl As clsAdvReferenceCtrl = objFrom

        pshtWidth = robjCtrl.pshtWidth
        pshtHeight = robjCtrl.pshtHeight

        pstrName = robjCtrl.pstrName
        pshtType = robjCtrl.pshtType
        pshtKind = robjCtrl.pshtKind

        ' Clears only the local variable; the caller's objFrom reference is left as it was.
        robjCtrl = Nothing
    End Sub
#End Region

#Region "　サイズの取得メソッド　pGetLayout　"
    ''' <summary>
    ''' メソッド名   :サイズの取得メソッド
    ''' 機能        :
    ''' 引数        :
    ''' 戻り値      : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)
        Dim robjTextFont As System.Drawing.Font
        Dim robjReferFont As System.Drawing.Font
        Dim robjStyle As System.Drawing.FontStyle
        Dim robjCtrlFrom As AdvFormEditor.Entity.Control.clsCtrlReference
        Dim rshtReferWidth As Short
        Dim rshtLine As Short
        Dim rintReferWidth As Integer

        Dim rstrGuaidance As String
        Dim robjGuaidanceSize As SizeF
        Dim rstrGuaidances() As String
        Dim rstrTemp As String
        Dim robjReferButtonTextSize As SizeF
        Dim rshtWidthTemp As Short

        ' Same implicit conversion as in pPaint: the entity must be a clsCtrlReference.
        robjCtrlFrom = robjCtrl
        rshtWidthTemp = 0
        rshtLine = 1
        rintReferWidth = 0

        ' Builds the same style font as pPaint, so the measured widths match the drawn text.
        With basAdvEditCommon.pobjAdvForm
            Select Case .pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    robjStyle = System.Drawing.FontStyle.Bold
                Case "underline"
                    robjStyle = System.Drawing.FontStyle.Underline
                Case "italic"
                    robjStyle = System.Drawing.FontStyle.Italic
                Case "normal"
                    robjStyle = System.Drawing.FontStyle.Regular
                Case Else
                    robjStyle = System.Drawing.FontStyle.Regular
            End Select

            robjTextFont = New System.Drawing.Font( _
                            IIf(.pobjStyle.pstrCtrlFontFace <> "指定なし", .pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CSng(IIf(.pobjStyle.pstrCtrlFontSize <> "指定なし", .pobjStyle.pstrCtrlFontSize, "12").ToString()), _
                            robjStyle, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )

        End With
        ' Picks the guidance segment with the most characters and measures only that one.
        ' Character count, not measured width, decides, and on a tie the earlier segment is kept.
        rstrGuaidance = ""
        If robjCtrlFrom.pstrGuaidance <> "" Then
            rstrGuaidances = robjCtrlFrom.pstrGuaidance.Split("|"c)
            For Each rstrTemp In rstrGuaidances
                If rstrGuaidance.Length < rstrTemp.Length Then
                    rstrGuaidance = rstrTemp
                End If
            Next

            robjGuaidanceSize = formGraphics.MeasureString(rstrGuaidance, robjTextFont)
        End If
        ' Button captions are measured in a 12-pixel generic serif font with the style's
        ' decoration.
        robjReferFont = New System.Drawing.Font( _
                            System.Drawing.FontFamily.GenericSerif, _
                            CSng(12), _
                            robjStyle, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )
        robjReferButtonTextSize = formGraphics.MeasureString(robjCtrlFrom.pstrReferButton, robjReferFont)
        rshtReferWidth = CShort(robjReferButtonTextSize.Width + 6)

        Dim robjReferTextSize As SizeF
        robjReferTextSize = formGraphics.MeasureString(REFERENCE_WORD, robjTextFont)
        ' Running width is label + reference button + a 3-pixel gap.
        rshtWidthTemp = CShort(robjReferTextSize.Width + rshtReferWidth + 3.0)

        'クリア
        robjReferFont = New System.Drawing.Font( _
                            System.Drawing.FontFamily.GenericSerif, _
                            CSng(12), _
                            robjStyle, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )
        robjReferButtonTextSize = formGraphics.MeasureString("クリア", robjReferFont)
        rshtReferWidth = CShort(robjReferButtonTextSize.Width + 6)

        ' Adds the Clear button and another 3-pixel gap. Example: a 90-pixel label, a 40-pixel
        ' reference caption (button 46) and a 30-pixel Clear caption (button 36) give 90 + 46 + 3
        ' + 36 + 3 = 178.
        rshtWidthTemp = CShort(rshtWidthTemp + rshtReferWidth + 3.0)

        ' The longest guidance line is used instead if it is wider. With no guidance,
        ' robjGuaidanceSize keeps its zero default and never wins.
        If robjGuaidanceSize.Width > rshtWidthTemp Then
            rshtWidthTemp = CShort(robjGuaidanceSize.Width)
        End If

        robjTextFont.Dispose()

        ' The reported width adds 8 + 6 pixels of margin, so the example gives 192, and a
        ' 200-pixel guidance line would give 214.
        rshtWidth = CShort(rshtWidthTemp + (rshtLine * 8) + 6)
        ' pshtWidth, which bounds pChkContains, is the label plus rshtReferWidth (by now the Clear
        ' button width) plus 1.5 + 0 + 2. In the example, CShort(129.5) rounds to the even value
        ' 130.
        pshtWidth = CShort(robjReferTextSize.Width + 1.5 + rshtReferWidth + rintReferWidth + (rshtLine * 2))

    End Sub
#End Region

#Region "　項目の高さを取得する　pGetHeight　"
    ''' <summary>
    ''' メソッド名   : 項目の高さを取得する
    ''' 機能        :
    ''' 引数        : 
    ''' 戻り値      : Short               :
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Function pGetHeight(ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase) As Short
        Dim robjCtrlFrom As AdvFormEditor.Entity.Control.clsCtrlReference
        Dim rshtHeight As Short

        Dim rstrGuaidances() As String
        Dim rstrTemp As String

        robjCtrlFrom = robjCtrl
        ' Base height is 26 plus 18 per guidance segment, so a|b gives 26 + 36 = 62. Split keeps
        ' empty segments, so a trailing | still adds a line.
        rshtHeight = 26
        If robjCtrlFrom.pstrGuaidance <> "" Then
            'ガイダンス
            rstrGuaidances = robjCtrlFrom.pstrGuaidance.Split("|"c)
            For Each rstrTemp In rstrGuaidances
                rshtHeight = rshtHeight + GUIDANCE_NEXT_HEIGT
            Next
        End If

        ' pshtHeight is kept 3 pixels below the returned height (59 in the example) and sets the
        ' hit-test height.
        pshtHeight = rshtHeight - 3
        pGetHeight = rshtHeight
    End Function
#End Region

#Region "　項目の大きさ再設定メソッド　pSetLayout　"
    ''' <summary>
    ''' メソッド名   :項目の大きさ再設定メソッド
    ''' 機能        :
    ''' 引数        :
    ''' 戻り値      : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
        ' Declared Shadows, so it runs only through a clsAdvReferenceCtrl reference. The X and Y
        ' arguments are ignored because position always comes from the parent item.
        pshtWidth = vshtWidth
        pshtHeight = vshtHeight
    End Sub
#End Region

End Class

#End Region
End Namespace
