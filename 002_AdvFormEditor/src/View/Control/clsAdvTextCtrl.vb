' Draws and measures a single-line text box inside a form-editor multi-line item, with optional
' text before and after the box. The box width comes from the entity's explicit width when
' pblnWidth is set; otherwise it is ten pixels per allowed character. pGetLayout adds up the same
' pieces that pPaint draws, so the reported width matches the drawing. Position always comes from
' the parent item's input origin, while the height stays as mInit set it, because pSetLayout
' changes only the width. Font and colour are read from the shared form style on every call.
Option Explicit On 
Imports System.Xml.Serialization

Namespace View.Control
''' <summary>
''' Marked for both binary serialization and XML serialization, with clsAdvTextCtrl as the root
''' element name.
''' </summary>
<Serializable()> _
<XmlRoot("clsAdvTextCtrl")> _
Public Class clsAdvTextCtrl
    Inherits AdvFormEditor.View.Control.clsAdvCtrlBase

#Region "　公開プロパティ　"
    ''' <summary>
    ''' 項目のX座標
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property pshtX() As Short
        Get
            ' Places the control 2 pixels inside the parent item's input area. The CType throws if
            ' the parent item is not a clsAdvMultiLineItemCtrl.
            Return CShort(CType(pobjParentControl.pobjParentItem, AdvFormEditor.View.Item.clsAdvMultiLineItemCtrl).pshtInputX + 2)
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

        ' Width and height are taken as given and the X and Y arguments are ignored. Type 1 and
        ' kind 3 are later carried over by pCopy.
        pshtWidth = vshtWidth
        pshtHeight = vshtHeight

        pshtType = 1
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
    Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        ' Declared Overrides, so calls through the base type also reach this hit test. It uses
        ' pshtWidth, which may differ from the drawn box width, and Contains excludes the right
        ' and bottom edges.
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
        Dim robjLine As System.Drawing.Pen
        Dim robjFont As System.Drawing.Font
        Dim robjStyle As System.Drawing.FontStyle
        Dim robjFontBrush As System.Drawing.SolidBrush
        Dim robjFormat As System.Drawing.StringFormat
        Dim robjCtrlFrom As AdvFormEditor.Entity.Control.clsCtrlTextBox

        ' Implicit narrowing conversion: the entity passed in must be a clsCtrlTextBox, or the
        ' assignment fails at run time.
        robjCtrlFrom = robjCtrl

        Dim rrectRectangle As New System.Drawing.Rectangle
        Dim rrectInputArea As New System.Drawing.RectangleF
        Dim robjBackBrush As System.Drawing.SolidBrush
        Dim rintColorR, rintColorG As Integer
        Dim rintColorB As Integer

        Dim rshtLine As Short = 1
        robjLine = New System.Drawing.Pen(System.Drawing.SystemColors.Highlight, rshtLine)
        robjBackBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Window)

        Dim rintPreFixXFore As Integer = 0
        Dim rintPreFixXBack As Integer = 0
        Dim robjFixSize As SizeF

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

            'フォントの設定
            robjFont = New System.Drawing.Font( _
                            IIf(.pobjStyle.pstrCtrlFontFace <> "指定なし", .pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CSng(IIf(.pobjStyle.pstrCtrlFontSize <> "指定なし", .pobjStyle.pstrCtrlFontSize, "12").ToString()), _
                            robjStyle, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )

            robjFormat = New System.Drawing.StringFormat

            ' right, center and left map to Far, Center and Near; any other value centres the
            ' text. Vertical alignment is always centred.
            Select Case .pobjStyle.pstrCtrlAlign
                Case "right"
                    robjFormat.Alignment = System.Drawing.StringAlignment.Far
                Case "center"
                    robjFormat.Alignment = System.Drawing.StringAlignment.Center
                Case "left"
                    robjFormat.Alignment = System.Drawing.StringAlignment.Near
                Case Else
                    robjFormat.Alignment = System.Drawing.StringAlignment.Center
            End Select
            robjFormat.LineAlignment = System.Drawing.StringAlignment.Center

            ' Same #RRGGBB parsing as the other controls: #1A2B3C gives 26, 43, 60, and a shorter
            ' string makes Substring throw.
            rintColorR = CInt("&H" & .pobjStyle.pstrCtrlFontColor.Substring(1, 2))
            rintColorG = CInt("&H" & .pobjStyle.pstrCtrlFontColor.Substring(3, 2))
            rintColorB = CInt("&H" & .pobjStyle.pstrCtrlFontColor.Substring(5, 2))

            'フォントブラシの設定
            robjFontBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(rintColorR, rintColorG, rintColorB))

        End With

        If robjCtrlFrom.pstrPreFixFore <> "" Then
            robjFixSize = vArgs.Graphics.MeasureString(robjCtrlFrom.pstrPreFixFore, robjFont)
            ' The leading text gets a box one pixel wider than its measured width. Assigning the
            ' Single to an Integer rounds it, and that width shifts the input box right.
            rintPreFixXFore = robjFixSize.Width + rshtLine
            rrectInputArea.X = pshtX
            rrectInputArea.Y = pshtY
            rrectInputArea.Width = rintPreFixXFore
            rrectInputArea.Height = pshtHeight - rshtLine

            vArgs.Graphics.DrawString(robjCtrlFrom.pstrPreFixFore, robjFont, robjFontBrush, rrectInputArea, robjFormat)
        End If

        ' Only measured here, because the trailing text is drawn after the box, whose width is not
        ' yet known.
        If robjCtrlFrom.pstrPreFixBack <> "" Then
            robjFixSize = vArgs.Graphics.MeasureString(robjCtrlFrom.pstrPreFixBack, robjFont)
            rintPreFixXBack = robjFixSize.Width + rshtLine
        End If

        rrectRectangle.X = CInt(pshtX + rintPreFixXFore)
        rrectRectangle.Y = pshtY
        ' With pblnWidth off, a maximum length of 8 gives an 80-pixel box; with it on,
        ' pintCtrlWidth is used as is.
        If robjCtrlFrom.pblnWidth Then
            rrectRectangle.Width = robjCtrlFrom.pintCtrlWidth
        Else
            rrectRectangle.Width = robjCtrlFrom.pintMaxLength * 10
        End If
        ' The height is reduced by the 1-pixel line because DrawRectangle paints one pixel beyond
        ' the width and height, which keeps the outline within pshtHeight.
        rrectRectangle.Height = pshtHeight - rshtLine

        vArgs.Graphics.FillRectangle(robjBackBrush, rrectRectangle)
        vArgs.Graphics.DrawRectangle(robjLine, rrectRectangle)

        If robjCtrlFrom.pstrPreFixBack <> "" Then
            ' Trailing text starts right after the box, at pshtX + leading width + box width.
            rrectInputArea.X = pshtX + rintPreFixXFore + rrectRectangle.Width
            rrectInputArea.Y = pshtY
            rrectInputArea.Width = rintPreFixXBack
            rrectInputArea.Height = pshtHeight - rshtLine

            vArgs.Graphics.DrawString(robjCtrlFrom.pstrPreFixBack, robjFont, robjFontBrush, rrectInputArea, robjFormat)
        End If

        robjFontBrush.Dispose()
        robjFormat.Dispose()
        robjFont.Dispose()
        robjBackBrush.Dispose()
        robjLine.Dispose()
    End Sub
#End Region

#Region "　コピーメソッド　Copy　"
    ''' <summary>
    ''' メソッド名     : コピーメソッド
    ''' 機能          : オブジェクトをコピーする
    ''' 引数          : clsAdvTextCtrl           項目コントロール
    ''' 戻り値        : なし
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
        ' Copies size, name, type and kind only. Position is not copied because pshtX and pshtY
        ' always come from the parent item.
        Dim robjCtrl As clsAdvCtrlBase = objFrom

        pshtWidth = robjCtrl.pshtWidth
        pshtHeight = robjCtrl.pshtHeight

        pstrName = robjCtrl.pstrName
        pshtType = robjCtrl.pshtType
        pshtKind = robjCtrl.pshtKind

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
        Dim rshtWidthTemp As Short = 0
        Dim robjCtrlFrom As AdvFormEditor.Entity.Control.clsCtrlTextBox

        robjCtrlFrom = robjCtrl

        Dim rshtLine As Short = 1

        Dim robjFont As System.Drawing.Font
        Dim robjStyle As System.Drawing.FontStyle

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

            'フォントの取得
            robjFont = New System.Drawing.Font( _
                            IIf(.pobjStyle.pstrCtrlFontFace <> "指定なし", .pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString(), _
                            CSng(IIf(.pobjStyle.pstrCtrlFontSize <> "指定なし", .pobjStyle.pstrCtrlFontSize, "12").ToString()), _
                            robjStyle, _
                            System.Drawing.GraphicsUnit.Pixel _
                        )

        End With

        Dim robjFixSize As SizeF

        ' Mirrors pPaint's widths. Example: leading text measuring 20 adds 21, a maximum length of
        ' 8 adds 80, and trailing text measuring 15 adds 16, for a total of 117.
        If robjCtrlFrom.pstrPreFixFore <> "" Then
            robjFixSize = formGraphics.MeasureString(robjCtrlFrom.pstrPreFixFore, robjFont)
            rshtWidthTemp = rshtWidthTemp + robjFixSize.Width + rshtLine
        End If

        If robjCtrlFrom.pblnWidth Then
            rshtWidthTemp += robjCtrlFrom.pintCtrlWidth
        Else
            rshtWidthTemp += robjCtrlFrom.pintMaxLength * 10
        End If

        If robjCtrlFrom.pstrPreFixBack <> "" Then
            robjFixSize = formGraphics.MeasureString(robjCtrlFrom.pstrPreFixBack, robjFont)
            rshtWidthTemp = rshtWidthTemp + robjFixSize.Width + rshtLine
        End If

        robjFont.Dispose()

        ' Adds 8 pixels of margin, so the example reports 125. CShort throws if the sum exceeds
        ' the Short range.
        rshtWidth = CShort(rshtWidthTemp + (rshtLine * 8))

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
        ' Returns the stored height; the entity argument is not read.
        pGetHeight = pshtHeight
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
    Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
        ' Only the width changes; the height and the position arguments are ignored, so the height
        ' set in mInit remains.
        pshtWidth = vshtWidth
    End Sub
#End Region

End Class
End Namespace
