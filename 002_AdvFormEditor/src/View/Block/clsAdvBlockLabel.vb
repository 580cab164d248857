' Label block for the editor view. It draws a filled, bordered rectangle with the label's text,
' answers hit tests on its rectangle and sizes itself from the measured text. Text, URL and style
' come from the entity label reached through pobjEntLine. When the entity has no style of its own,
' pPaint and both pLayout overloads first copy the form-wide style from pobjAdvForm.pobjStyle into
' the entity, so the entity data changes as a side effect. Widths are capped by
' ADV_EDIT_BATR_LABELWIDTH. The one-argument pLayout sets the width directly, while the
' five-argument one only reports size differences for the caller to apply.
Imports System.Xml.Serialization

Namespace View.Block
  <Serializable(), XmlRoot("clsAdvBlockLabel")> _
  Public Class clsAdvBlockLabel
    Inherits clsAdvBlockBase

#Region " メンバ宣言 "
    ''' <summary>
    ''' Title set by mInit and copied by pCopy. Painting shows the entity's pstrText instead.
    ''' </summary>
    Private _pstrTitle As String  'タイトルエリア文字列
#End Region

#Region " プロパティ定義 "
    ''' <summary>
    ''' タイトルエリア文字列設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pstrTitle")> _
    Public Property pstrTitle() As String
      Get
        Return _pstrTitle
      End Get
      Set(ByVal Value As String)
        _pstrTitle = Value
      End Set
    End Property
#End Region

#Region " メソッド定義 "

#Region " コンストラクタ "
    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks>
    ''' ※ラベル用
    ''' </remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets position, size and a default title, then marks the block as type 2 and kind 1. Each
    ''' call takes the next number from the shared pshtLabelTitleNum counter: a counter of 3 gives
    ''' the title ラベル3 and leaves the counter at 4.
    ''' </summary>
    Public Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, _
                     ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      'タイトル以外の領域の初期化

      '座標
      Me.pshtX = vshtX
      Me.pshtY = vshtY
      '大きさ
      Me.pshtWidth = vshtWidth
      Me.pshtHeight = vshtHeight
      '文字列
      Me.pstrTitle = "ラベル" & pshtLabelTitleNum    'デフォルトの文字列設定（ラベルは全体通しで番号を振るルールを採用）
      pshtLabelTitleNum += 1             'ラベルの番号は全体通しでふっているため、必ずここでインクリメント
      'タイプ設定
      Me.pshtType = 2                         'ラベルのタイプ
      Me.pshtKind = 1                         'ブロックとして持つ区分

    End Sub
#End Region

#End Region

#Region " 変更不可な抽象プロシージャ "

#Region " 汎用移動 "
    ''' <summary>
    ''' 指定された座標にオブジェクトを移動する
    ''' </summary>
    ''' <param name="vshtX"></param>
    ''' <param name="vshtY"></param>
    ''' <remarks>
    ''' ※2009.02.07
    ''' </remarks>
    Public Overrides Sub pSetRect(ByVal vshtX As Short, ByVal vshtY As Short)
      ' Relative move, the same as the base: Y 50 with vshtY 20 gives 70.
      Me.pshtX = CShort(Me.pshtX + vshtX)
      Me.pshtY = CShort(Me.pshtY + vshtY)
    End Sub
#End Region

#End Region

#Region " 変更可能な抽象プロシージャ定義 "

#Region " 描画処理 "
    ''' <summary>
    ''' オブジェクトを描画する
    ''' </summary>
    ''' <remarks>
    ''' ※継承先にて実装すること
    ''' </remarks>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs)
      '□ラベルの型の描画に必要なオブジェクト宣言
      Dim lblFont As System.Drawing.Font  'フォント
      Dim lblStrColor As System.Drawing.Color   'キャラクタカラー
      Dim lblFontStyle As System.Drawing.FontStyle  'フォントスタイル

      '矩形定義
      Dim lblRect As System.Drawing.Rectangle
      Dim lblRectF As System.Drawing.RectangleF

      'その他のオブジェクト
      Dim lblBox As System.Drawing.Pen            '枠線オブジェクト
      Dim lblBgHatch As System.Drawing.SolidBrush   '背景色塗り潰し
      Dim lblStrBrush As System.Drawing.SolidBrush  '文字表示色設定
      Dim lblStrFormat As System.Drawing.StringFormat    'ラベル用表示設定
      Dim intR As Integer     'Red成分
      Dim intG As Integer     'Green成分
      Dim intB As Integer     'Blue成分

      'オブジェクト範囲から縁取り用の線を省く
      Dim shtOffset As Short = 1     '縁取り用の幅


      ' DirectCast throws an InvalidCastException when the owner's entity block is not a
      ' clsBlockLabel. When pblnStyleSet is False, the form-wide label style is copied over the
      ' entity's own style below, before anything is read from it.
      Dim objEntBlockLabel As Entity.Block.clsBlockLabel = DirectCast(Me.pobjEntLine, Entity.Block.clsBlockLabel)

      '-----------------------------------------------------------------------------
      ' ラベル項目のデフォルト設定がある場合
      '-----------------------------------------------------------------------------
      If Not objEntBlockLabel.pblnStyleSet Then
        ' ラベル項目のスタイルに未設定の場合
        objEntBlockLabel.pobjLabelStyle.pstrLblBgColor = pobjAdvForm.pobjStyle.pstrLblBgColor
        objEntBlockLabel.pobjLabelStyle.pstrLblFontFace = pobjAdvForm.pobjStyle.pstrLblFontFace
        objEntBlockLabel.pobjLabelStyle.pstrLblFontSize = pobjAdvForm.pobjStyle.pstrLblFontSize
        objEntBlockLabel.pobjLabelStyle.pstrLblBorderColor = pobjAdvForm.pobjStyle.pstrLblBorderColor
        objEntBlockLabel.pobjLabelStyle.pstrLblFontDecoration = pobjAdvForm.pobjStyle.pstrLblFontDecoration
        objEntBlockLabel.pobjLabelStyle.pstrLblFontColor = pobjAdvForm.pobjStyle.pstrLblFontColor
        objEntBlockLabel.pobjLabelStyle.pstrLblAlign = pobjAdvForm.pobjStyle.pstrLblAlign
      End If

      '表示するテキストの内容を取得 2010.03.22
      Dim strText As String = objEntBlockLabel.pstrText
      ' "&nbsp;" is removed before "&nbsp". The reverse order would leave a stray ";" behind.
      strText = strText.Replace("&nbsp;", "")
      strText = strText.Replace("&nbsp", "")

      '------------------------------------
      '定義が無ければ文字列から生成
      '------------------------------------
      '背景色設定処理
      ' HTMLカラーから変換  2010.03.22

      intR = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblBgColor.Substring(1, 2))
      ' Colours are read as #RRGGBB. Characters 1-2, 3-4 and 5-6 after the leading character
      ' become hex literals through the &H prefix, so #FF8000 gives R 255, G 128, B 0. A value
      ' shorter than seven characters, or one with non-hex digits, throws.
      intG = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblBgColor.Substring(3, 2))
      intB = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblBgColor.Substring(5, 2))

      lblBgHatch = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(intR, intG, intB))
      '文字表示色設定
      Select Case objEntBlockLabel.pobjLabelStyle.pstrLblFontDecoration
        ' Unknown or missing decorations fall back to Regular, as normal does. Only one style is
        ' applied at a time, never a combination.
        Case "bold"
          lblFontStyle = System.Drawing.FontStyle.Bold
        Case "underline"
          lblFontStyle = System.Drawing.FontStyle.Underline
        Case "italic"
          lblFontStyle = System.Drawing.FontStyle.Italic
        Case "normal"
          lblFontStyle = System.Drawing.FontStyle.Regular
        Case Else
          lblFontStyle = System.Drawing.FontStyle.Regular
      End Select

      ' 文字色  2010.03.22

      intR = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblFontColor.Substring(1, 2))
      intG = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblFontColor.Substring(3, 2))
      intB = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblFontColor.Substring(5, 2))

      lblStrColor = New System.Drawing.Color

      ' A non-empty URL overrides both the decoration and the font colour, so a link draws
      ' underlined in blue even though the font colour was parsed above. The font built next falls
      ' back to ＭＳ Ｐゴシック and to size 12 when the face or size holds 指定なし, and the size is in
      ' pixels.
      If objEntBlockLabel.pstrURL <> "" Then
        lblFontStyle = System.Drawing.FontStyle.Underline
        lblStrColor = System.Drawing.Color.Blue
      Else
        lblStrColor = System.Drawing.Color.FromArgb(intR, intG, intB)
      End If

      'フォント設定  2010.03.22
      ' NOTE: もっと他の属性がある？ＣＳＳの指定も調査の結果わかっているがフォントサイズ以外に
      '       ほぼ有り得ない様な気がする。
      lblFont = New System.Drawing.Font( _
        IIf(objEntBlockLabel.pobjLabelStyle.pstrLblFontFace <> "指定なし", objEntBlockLabel.pobjLabelStyle.pstrLblFontFace, "ＭＳ Ｐゴシック").ToString, _
        CType(IIf(objEntBlockLabel.pobjLabelStyle.pstrLblFontSize <> "指定なし", objEntBlockLabel.pobjLabelStyle.pstrLblFontSize, "12").ToString, Single), _
        lblFontStyle, _
        System.Drawing.GraphicsUnit.Pixel)


      '項目における実際の文字列描画範囲の取得
      lblRect.X = Me.pshtX
      lblRect.Y = Me.pshtY
      ' Width and height shrink by the 1-pixel border because DrawRectangle covers one pixel past
      ' the right and bottom edges. With X 10 and width 100, the border ends at 109, inside the
      ' block's 100 pixels.
      lblRect.Height = Me.pshtHeight - shtOffset
      lblRect.Width = Me.pshtWidth - shtOffset

      '背景色の設定
      vArgs.Graphics.FillRectangle(lblBgHatch, lblRect)

      '枠線の設定  2010.03.22
      intR = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblBorderColor.Substring(1, 2))
      intG = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblBorderColor.Substring(3, 2))
      intB = CLng("&H" & objEntBlockLabel.pobjLabelStyle.pstrLblBorderColor.Substring(5, 2))

      lblBox = New System.Drawing.Pen( _
               System.Drawing.Color.FromArgb(intR, intG, intB), _
               shtOffset)
      ' The border is drawn over the filled area, and the text rectangle below reuses the same
      ' reduced bounds.
      vArgs.Graphics.DrawRectangle(lblBox, lblRect)


      '文字書き行格納オブジェクト生成
      lblStrFormat = New System.Drawing.StringFormat
      '文字色設定
      lblStrBrush = New System.Drawing.SolidBrush(lblStrColor)
      ' DrawString takes a float rectangle, so the integer bounds are converted one field at a
      ' time.
      lblRectF.X = CSng(lblRect.X)
      lblRectF.Y = CSng(lblRect.Y)
      lblRectF.Width = CSng(lblRect.Width)
      lblRectF.Height = CSng(lblRect.Height)

      '文字位置の設定
      Select Case objEntBlockLabel.pobjLabelStyle.pstrLblAlign
        ' Any value other than right, center or left centres the text horizontally. Vertical
        ' alignment is centred in every case.
        Case "right"                 '右揃え
          lblStrFormat.Alignment = Drawing.StringAlignment.Far
        Case "center"                 'センタリング
          lblStrFormat.Alignment = Drawing.StringAlignment.Center
        Case "left"                 '左揃え
          lblStrFormat.Alignment = Drawing.StringAlignment.Near
        Case Else                    'デフォルト
          lblStrFormat.Alignment = Drawing.StringAlignment.Center
      End Select

      lblStrFormat.LineAlignment = Drawing.StringAlignment.Center       'センタリング

      '文字を描画
      vArgs.Graphics.DrawString(strText, _
                                lblFont, _
                                lblStrBrush, _
                                lblRectF, _
                                lblStrFormat)

      'ガベージコレクションへ放り込む
      lblFont.Dispose()
      ' Each GDI object created in this method is released here, including the brushes and pen
      ' built from the parsed colours.
      lblStrFormat.Dispose()
      lblBgHatch.Dispose()
      lblStrBrush.Dispose()
      lblBox.Dispose()
    End Sub
#End Region

#Region " 接触判定 "
    ''' <summary>
    ''' 座標にオブジェクトが在るかを判定する
    ''' </summary>
    ''' <returns>オブジェクトが在ればTrue,なければFalse</returns>
    ''' <remarks>
    ''' ※継承先にて実装すること
    ''' </remarks>
    Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
      Dim clsBlockPos As System.Drawing.Rectangle   '範囲
      ' Hit test on the block's full size, not the 1-pixel-reduced paint area. Rectangle.Contains
      ' excludes the right and bottom edges, so X 10 with width 100 hits from 10 to 109.
      pChkContains = False

      clsBlockPos.X = CInt(Me.pshtX)
      clsBlockPos.Y = CInt(Me.pshtY)
      clsBlockPos.Width = CInt(Me.pshtWidth)
      clsBlockPos.Height = CInt(Me.pshtHeight)

      pChkContains = clsBlockPos.Contains(vintX, vintY)
      ' A hit also stores the rectangle as the current selection in pobjAdvSelect, so this check
      ' changes editor state.
      If pChkContains Then
        '編集対象枠オブジェクトへの登録
        pobjAdvSelect.prcSelectRect = clsBlockPos
      End If
    End Function

    ''' <summary>
    ''' 座標にオブジェクトの範囲が在るかを判定する
    ''' </summary>
    ''' <returns>オブジェクトの範囲が在ればオブジェクト範囲を具体化するオブジェクト指定</returns>
    ''' <remarks>
    ''' ※継承先にて実装すること
    ''' </remarks>
    Public Overrides Function pChkPoint(ByVal vintX As Integer, _
                              ByVal vintY As Integer) As Short
      ' Returns 1 on a hit and 0 otherwise.
      Dim clsBlockPos As System.Drawing.Rectangle   '範囲
      ' Same rectangle test as pChkContains, but it leaves the selection untouched.
      pChkPoint = 0
      clsBlockPos.X = CInt(Me.pshtX)
      clsBlockPos.Y = CInt(Me.pshtY)
      clsBlockPos.Width = CInt(Me.pshtWidth)
      clsBlockPos.Height = CInt(Me.pshtHeight)
      '--------------------------------------------------------------
      '　データの設定（内包するコントロール思案中）
      '--------------------------------------------------------------
      If clsBlockPos.Contains(vintX, vintY) Then
        pChkPoint = 1
      End If
    End Function
#End Region

#End Region

#Region " コピー処理 "
    ''' <summary>
    ''' 指定されたブロックのデータをこのクラスのデータにコピーする
    ''' </summary>
    ''' <param name="objFrom"></param>
    ''' <remarks></remarks>
    Public Sub pCopy(ByRef objFrom As clsAdvBlockLabel)
      ' Copies the base geometry, name, type, kind and title field by field. pshtTitleHeight, the
      ' line controls, the line count and the cached entity link keep their values on this
      ' instance.
      With objFrom
        Me.pstrName = .pstrName
        Me.pshtType = .pshtType
        Me.pshtKind = .pshtKind
        Me.pshtX = .pshtX
        Me.pshtY = .pshtY
        Me.pshtWidth = .pshtWidth
        Me.pshtHeight = .pshtHeight
        Me.pstrTitle = .pstrTitle
      End With
    End Sub
#End Region


    ''' <summary>
    ''' 再表示用高さ設定 2009.06.04 追加 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function pLayout(ByRef formGraphics As System.Drawing.Graphics) As Boolean
      '文字の長さから横幅を再設定する
      '□ラベルの型の描画に必要なオブジェクト宣言
      Dim lblFont As System.Drawing.Font  'フォント
      Dim lblStyle As System.Drawing.FontStyle  'フォントスタイル
      Dim shtWidth As Short
      Dim shtText As System.Drawing.SizeF

      ' Unlike pPaint, only the decoration, face and size are taken from the form style here;
      ' colours and alignment play no part in the measurement.
      Dim objEntBlockLabel As Entity.Block.clsBlockLabel = DirectCast(Me.pobjEntLine, Entity.Block.clsBlockLabel)
      '-----------------------------------------------------------------------------
      ' ラベル項目にフォントスタイル等の
      ' ラベル項目のデフォルト設定がある場合
      '-----------------------------------------------------------------------------
      If Not objEntBlockLabel.pblnStyleSet Then
        ' ラベル項目のスタイルに未設定の場合
        objEntBlockLabel.pobjLabelStyle.pstrLblFontDecoration = pobjAdvForm.pobjStyle.pstrLblFontDecoration
        objEntBlockLabel.pobjLabelStyle.pstrLblFontFace = pobjAdvForm.pobjStyle.pstrLblFontFace
        objEntBlockLabel.pobjLabelStyle.pstrLblFontSize = pobjAdvForm.pobjStyle.pstrLblFontSize
      End If

      '------------------------------------
      '定義が無ければ文字列から生成
      '------------------------------------

      '文字表示色設定
      Select Case objEntBlockLabel.pobjLabelStyle.pstrLblFontDecoration
        Case "bold"
          lblStyle = System.Drawing.FontStyle.Bold
        Case "underline"
          lblStyle = System.Drawing.FontStyle.Underline
        Case "italic"
          lblStyle = System.Drawing.FontStyle.Italic
        Case "normal"
          lblStyle = System.Drawing.FontStyle.Regular
        Case Else
          lblStyle = System.Drawing.FontStyle.Regular
      End Select

      ' The URL underline is applied here too, so the measurement uses the same font style pPaint
      ' draws with.
      If objEntBlockLabel.pstrURL <> "" Then
        lblStyle = System.Drawing.FontStyle.Underline
      End If

      ' Same font as pPaint: a 指定なし face becomes ＭＳ Ｐゴシック, a 指定なし size becomes 12, and the size is
      ' in pixels. A size string that is not a number makes the Single conversion throw.
      lblFont = New System.Drawing.Font( _
        IIf(objEntBlockLabel.pobjLabelStyle.pstrLblFontFace <> "指定なし", objEntBlockLabel.pobjLabelStyle.pstrLblFontFace, "ＭＳ Ｐゴシック").ToString, _
        CType(IIf(objEntBlockLabel.pobjLabelStyle.pstrLblFontSize <> "指定なし", objEntBlockLabel.pobjLabelStyle.pstrLblFontSize, "12").ToString, Single), _
        lblStyle, _
        System.Drawing.GraphicsUnit.Pixel)

      '表示するテキストの内容は？
      shtText = formGraphics.MeasureString(objEntBlockLabel.pstrText, lblFont)
      ' The font is only needed for the measurement, so it is released right away.
      lblFont.Dispose()
      '現在の幅と文字幅で大きい方を採用する
      shtWidth = CShort(shtText.Width + 2)
      ' Takes the measured width when it is at least the current width and at most 790; text
      ' above 790 gives 790, otherwise the current width stays. Current 100, text 150 gives 150.
      ' Current 300, text 150 gives 300. Text 900 gives 790.
      If Me.pshtWidth <= shtWidth And shtWidth <= ADV_EDIT_BATR_LABELWIDTH Then
        Me.pshtWidth = shtWidth
      ElseIf shtWidth > ADV_EDIT_BATR_LABELWIDTH Then
        'ラベルの最大幅は全体幅（790）とし、全体幅を超える場合最大幅に抑える 2010.03.23
        Me.pshtWidth = ADV_EDIT_BATR_LABELWIDTH
      End If
      ' Always reports True, whether or not the width changed. The height is not touched in this
      ' overload.
      pLayout = True

    End Function

    ''' <summary>
    ''' 再表示用高さ設定 2009.02.09 追加 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function pLayout(ByRef formGraphics As System.Drawing.Graphics, _
                                      ByVal vshtBlockWidth As Short, ByVal vshtBlockHeight As Short, _
                                      ByRef rshtWidth As Short, ByRef rshtHeight As Short) _
                                      As Boolean

      ' Starts as False, and the ByRef outputs are only written on the path that returns True.
      pLayout = False

      '□ラベルの型の描画に必要なオブジェクト宣言
      Dim lblFont As System.Drawing.Font  'フォント
      Dim lblStyle As System.Drawing.FontStyle  'フォントスタイル
      Dim shtText As System.Drawing.SizeF

      Dim shtWidth As Short
      Dim shtHeight As Short

      Dim objEntBlockLabel As Entity.Block.clsBlockLabel = DirectCast(Me.pobjEntLine, Entity.Block.clsBlockLabel)
      '-----------------------------------------------------------------------------
      ' ラベル項目にフォントスタイル等の
      ' ラベル項目のデフォルト設定がある場合
      '-----------------------------------------------------------------------------
      If Not objEntBlockLabel.pblnStyleSet Then
        ' ラベル項目のスタイルに未設定の場合
        objEntBlockLabel.pobjLabelStyle.pstrLblFontDecoration = pobjAdvForm.pobjStyle.pstrLblFontDecoration
        objEntBlockLabel.pobjLabelStyle.pstrLblFontFace = pobjAdvForm.pobjStyle.pstrLblFontFace
        objEntBlockLabel.pobjLabelStyle.pstrLblFontSize = pobjAdvForm.pobjStyle.pstrLblFontSize
      End If

      '------------------------------------
      '定義が無ければ文字列から生成
      '------------------------------------

      '文字表示色設定
      Select Case objEntBlockLabel.pobjLabelStyle.pstrLblFontDecoration
        Case "bold"
          lblStyle = System.Drawing.FontStyle.Bold
        Case "underline"
          lblStyle = System.Drawing.FontStyle.Underline
        Case "italic"
          lblStyle = System.Drawing.FontStyle.Italic
        Case "normal"
          lblStyle = System.Drawing.FontStyle.Regular
        Case Else
          lblStyle = System.Drawing.FontStyle.Regular
      End Select

      If objEntBlockLabel.pstrURL <> "" Then
        lblStyle = System.Drawing.FontStyle.Underline
      End If

      lblFont = New System.Drawing.Font( _
        IIf(objEntBlockLabel.pobjLabelStyle.pstrLblFontFace <> "指定なし", objEntBlockLabel.pobjLabelStyle.pstrLblFontFace, "ＭＳ Ｐゴシック").ToString, _
        CType(IIf(objEntBlockLabel.pobjLabelStyle.pstrLblFontSize <> "指定なし", objEntBlockLabel.pobjLabelStyle.pstrLblFontSize, "12").ToString, Single), _
        lblStyle, _
        System.Drawing.GraphicsUnit.Pixel)

      '表示するテキストの内容は？
      shtText = formGraphics.MeasureString(objEntBlockLabel.pstrText, lblFont)
      lblFont.Dispose()
      '現在の幅と文字幅で大きい方を採用する
      shtWidth = CShort(shtText.Width + 2)
      ' Target width: the cap is checked first and wins even over a wider current width; otherwise
      ' the width never goes below the current width. Current 100 with padded text 150 gives 150;
      ' current 300 with padded text 150 gives 300.
      If shtWidth > ADV_EDIT_BATR_LABELWIDTH Then
        shtWidth = ADV_EDIT_BATR_LABELWIDTH
      ElseIf Me.pshtWidth > shtWidth Then
        shtWidth = Me.pshtWidth
      End If

      shtHeight = CShort(shtText.Height + 2)
      ' The height is the measured height plus 2, with 20 as the floor, so text measuring 14 high
      ' still gives 20.
      If shtHeight < 20 Then
        shtHeight = 20
      End If


      ' Neither dimension changed, so the method reports False without writing rshtWidth or
      ' rshtHeight.
      If Me.pshtHeight = shtHeight And Me.pshtWidth = shtWidth Then
        '変更が加わっていなければFalse
        Return False
      End If
      pLayout = True
      ' The outputs are differences, not sizes, and pshtWidth and pshtHeight are left for the
      ' caller to update. Going from 100x20 to 152x20 gives rshtWidth 52 and rshtHeight 0.
      rshtHeight = CShort(shtHeight - Me.pshtHeight)   'shtHeightと高さが異なる分を返却
      rshtWidth = CShort(shtWidth - Me.pshtWidth)      'shtWidthと幅が異なる分を返却
    End Function


  End Class
End Namespace
