' Draws and hit-tests a drop-down column in a detail area, with one cell per row. Rows come from
' mGetDetailRowCount, each pshtHeight + 4 pixels below the previous one. The painted box width
' does not come from pshtWidth but from the widest string in the clsCtrlDrop entity's pstrValue,
' with a 50-pixel floor. pGetLayout repeats that measurement to report the total width that the
' prefixes, box and margin need. pPaint also draws a button image, taken from an embedded
' resource, at the right end of each box.
Option Strict Off
Option Explicit On
Imports FENDADEX.EV.AF.FormEditor.Convert
Namespace View.Control

    <Serializable()> _
    Public Class clsAdvDetailDropDownCtrl
        Inherits clsAdvDetailCtrlBase
        Public Sub New()

        End Sub

        ''' <summary>
        ''' vshtX and vshtY are not read, so the position stays whatever pshtX/pshtY hold. The row
        ''' count is captured once, at this call.
        ''' </summary>
        Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            pshtWidth = vshtWidth
            pshtHeight = vshtHeight
            pshtType = BaseCtrlTypeConst.CtrlTypeDrop
            '項目区分(2006/04/21)
            pshtKind = BaseCtrlKindConst.CtrlControl
            pshtLineNum = mGetDetailRowCount()
        End Sub

        ''' <summary>
        ''' Hit areas use pshtWidth, while pPaint sizes the box from pstrValue. The clickable strip
        ''' can therefore be wider or narrower than the box drawn. Returns False when there are no
        ''' rows.
        ''' </summary>
        Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            Dim intRowCount As Integer
            Dim blnResult As Boolean
            For intRowCount = 1 To pshtLineNum
                Dim rctButton As New System.Drawing.Rectangle
                rctButton.X = pshtX
                rctButton.Y = pshtY + (pshtHeight + 4) * (intRowCount - 1)
                rctButton.Width = pshtWidth
                rctButton.Height = pshtHeight
                blnResult = rctButton.Contains(vintX, vintY)
                ' Leaving on the first hit stops a later row from overwriting True with False.
                If blnResult = True Then
                    Exit For
                End If
            Next
            Return blnResult
        End Function

        ''' <summary>
        ''' A hit in any row gives PointDetail, and a miss on all rows gives PointOuter.
        ''' </summary>
        Public Overrides Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
            Dim pointCtrl As Short = PointCtrlTypeConst.PointOuter
            Dim intRowCount As Integer
            For intRowCount = 1 To pshtLineNum
                Dim rectText As New System.Drawing.Rectangle
                rectText.X = pshtX
                rectText.Y = pshtY + (pshtHeight + 4) * (intRowCount - 1)
                rectText.Width = pshtWidth
                rectText.Height = pshtHeight
                If rectText.Contains(vintX, vintY) = True Then
                    pChkPoint = PointCtrlTypeConst.PointDetail
                    Exit Function
                End If
            Next
            ' Row 1 of the loop is the same rectangle as this one, so PointClick is returned only
            ' when pshtLineNum is zero or less.
            If pointCtrl = PointCtrlTypeConst.PointOuter Then
                Dim rectCell As New System.Drawing.Rectangle
                rectCell.X = pshtX
                rectCell.Y = pshtY
                rectCell.Width = pshtWidth
                rectCell.Height = pshtHeight
                If rectCell.Contains(vintX, vintY) = True Then
                    pointCtrl = PointCtrlTypeConst.PointClick
                End If
            End If
            pChkPoint = pointCtrl
        End Function

        ''' <summary>
        ''' Per row, draws optional fore prefix text, then a white box with a Highlight outline and
        ''' a drop-down button image, then optional back prefix text. Row positions match
        ''' pChkContains.
        ''' </summary>
        Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)
            Dim objPenCell As System.Drawing.Pen
            Dim objBrushCell As System.Drawing.SolidBrush
            Dim strCodeColor As String
            Dim intRedColor As Integer
            Dim intBlueColor As Integer
            Dim intGreenColor As Integer
            Dim fntNomal As System.Drawing.Font
            Dim objFontStyle As System.Drawing.FontStyle
            Dim objName As System.Reflection.Assembly
            Dim objImage As System.IO.Stream
            Dim objStringFmt As System.Drawing.StringFormat
            Dim intCounter As Integer
            Dim rectCell As System.Drawing.Rectangle
            Dim rectBtn As System.Drawing.RectangleF
            Dim objBrushBack As System.Drawing.SolidBrush
            Dim shtLineWidth As Short = 1
            Dim objDropCtrl As AdvFormEditor.Entity.Control.clsCtrlDrop = robjCtrl
            Dim shtPreforeWidth As Integer
            Dim shtBackWidth As Integer
            objPenCell = New System.Drawing.Pen(System.Drawing.SystemColors.Highlight, shtLineWidth)
            objBrushBack = New System.Drawing.SolidBrush(System.Drawing.Color.White)
            shtPreforeWidth = 0
            shtBackWidth = 0
            Dim shtTextWidth As Short
            Dim rctText As System.Drawing.RectangleF
            Dim objSize As System.Drawing.SizeF
            ' The 280 is replaced in every row before it is used.
            shtTextWidth = 280
            Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    objFontStyle = System.Drawing.FontStyle.Bold
                Case "underline"
                    objFontStyle = System.Drawing.FontStyle.Underline
                Case "italic"
                    objFontStyle = System.Drawing.FontStyle.Italic
                Case "normal"
                    objFontStyle = System.Drawing.FontStyle.Regular
                Case Else
                    objFontStyle = System.Drawing.FontStyle.Regular
            End Select
            fntNomal = New System.Drawing.Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", _
                                    basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                                CType(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", _
                                    basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString, Single), _
                                objFontStyle, System.Drawing.GraphicsUnit.Pixel)
            objStringFmt = New System.Drawing.StringFormat
            ' Drop-down text is always centred; the style's pstrCtrlAlign is not consulted here.
            objStringFmt.Alignment = System.Drawing.StringAlignment.Center
            objStringFmt.LineAlignment = System.Drawing.StringAlignment.Center
            strCodeColor = basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor
            ' The colour needs a "#RRGGBB" style string: the pairs go to FromArgb in string order,
            ' so "#FF8000" gives red 255, green 128 and blue 0 whatever the variable names say.
            ' Shorter strings make Substring throw.
            intRedColor = CInt("&H" & strCodeColor.Substring(1, 2))
            intBlueColor = CInt("&H" & strCodeColor.Substring(3, 2))
            intGreenColor = CInt("&H" & strCodeColor.Substring(5, 2))
            objBrushCell = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(intRedColor, intBlueColor, intGreenColor))
            For intCounter = 1 To pshtLineNum
                If objDropCtrl.pstrPreFixFore <> "" Then
                    objSize = vArgs.Graphics.MeasureString(objDropCtrl.pstrPreFixFore, fntNomal)
                    ' The Integer assignment rounds the measured width. The value persists across
                    ' rows and shifts the box right.
                    shtPreforeWidth = objSize.Width + 1
                    rctText.X = pshtX
                    rctText.Y = pshtY + (pshtHeight + 4) * (intCounter - 1)
                    rctText.Width = shtPreforeWidth
                    rctText.Height = pshtHeight - shtLineWidth
                    objStringFmt.Alignment = System.Drawing.StringAlignment.Center
                    vArgs.Graphics.DrawString(objDropCtrl.pstrPreFixFore, fntNomal, objBrushCell, rctText, objStringFmt)
                End If
                ' With no value array the box is 50 wide. Otherwise it is the widest item plus
                ' pshtHeight - 4, leaving room for the button. Widest 60 with pshtHeight 20 gives
                ' 76, while widest 20 gives 36, which is raised to 50.
                If objDropCtrl.pstrValue Is Nothing Then
                    shtTextWidth = 50
                Else
                    Dim shtLineConter As Short
                    Dim shtWidth As Short = 0
                    Dim sizeLine As System.Drawing.SizeF
                    ' Only the widest item matters, and its Single width is rounded into a Short.
                    ' An empty array leaves shtWidth at 0, so the 50 floor applies.
                    For shtLineConter = 0 To objDropCtrl.pstrValue.Length - 1
                        sizeLine = vArgs.Graphics.MeasureString(objDropCtrl.pstrValue(shtLineConter), fntNomal)
                        If shtWidth < sizeLine.Width Then
                            shtWidth = sizeLine.Width
                        End If
                    Next
                    shtTextWidth = shtWidth + pshtHeight - shtLineWidth * 4
                    If shtTextWidth < 50 Then
                        shtTextWidth = 50
                    End If
                End If
                If objDropCtrl.pstrPreFixBack <> "" Then
                    objSize = vArgs.Graphics.MeasureString(objDropCtrl.pstrPreFixBack, fntNomal)
                    shtBackWidth = objSize.Width + 1
                End If
                ' The box starts after the fore prefix, and its width comes from the values rather
                ' than from pshtWidth.
                rectCell.X = pshtX + shtPreforeWidth
                rectCell.Y = pshtY + (pshtHeight + 4) * (intCounter - 1)
                rectCell.Width = shtTextWidth
                rectCell.Height = pshtHeight - shtLineWidth
                vArgs.Graphics.FillRectangle(objBrushBack, rectCell)
                vArgs.Graphics.DrawRectangle(objPenCell, rectCell)
                ' The button is a square of side pshtHeight - 4, placed 2 pixels below the row
                ' top. Its left edge is pshtHeight - 3 pixels in from the box's right edge. With
                ' pshtHeight 20 and a box ending at X 200, the button runs from X 183 to 199,
                ' inside the border line at 200.
                rectBtn.X = rectCell.X + rectCell.Width - (pshtHeight - shtLineWidth * 3)
                rectBtn.Y = pshtY + shtLineWidth * 2 + (pshtHeight + 4) * (intCounter - 1)
                rectBtn.Width = pshtHeight - shtLineWidth * 4
                rectBtn.Height = pshtHeight - shtLineWidth * 4
                ' The resource is reopened for every row. If the name does not match an embedded
                ' resource, GetManifestResourceStream returns Nothing and Image.FromStream throws.
                objName = System.Reflection.Assembly.GetExecutingAssembly()
                objImage = objName.GetManifestResourceStream("AdvFormEditor.AdvDropDown.bmp")
                ' Image.FromStream needs its stream open while the image is in use, so the stream
                ' is disposed only after the Using block ends.
                Using objBtnImage As System.Drawing.Image = System.Drawing.Image.FromStream(objImage)
                    vArgs.Graphics.DrawImage(objBtnImage, rectBtn)
                End Using
                objImage.Dispose()

                If objDropCtrl.pstrPreFixBack <> "" Then
                    ' The back prefix starts one pixel past the box's right edge.
                    rctText.X = pshtX + shtPreforeWidth + rectCell.Width + shtLineWidth
                    rctText.Y = pshtY + (pshtHeight + 4) * (intCounter - 1)
                    rctText.Width = shtBackWidth
                    rctText.Height = pshtHeight - shtLineWidth
                    objStringFmt.Alignment = System.Drawing.StringAlignment.Center
                    vArgs.Graphics.DrawString(objDropCtrl.pstrPreFixBack, fntNomal, objBrushCell, rctText, objStringFmt)
                End If

            Next
            ' The GDI objects made for this paint are released once all rows are drawn.
            objStringFmt.Dispose()
            fntNomal.Dispose()
            objBrushBack.Dispose()
            objPenCell.Dispose()
            objBrushCell.Dispose()
        End Sub

        ''' <summary>
        ''' Declared Shadows, so a call made through a clsAdvCtrlBase reference does not run this
        ''' copy. The cast throws if objFrom is not a clsAdvDetailCtrlBase, and the position is not
        ''' copied.
        ''' </summary>
        Public Shadows Sub pCopy(ByRef objFrom As AdvFormEditor.View.Control.clsAdvCtrlBase)
            Dim objCtrlBase As View.Control.clsAdvDetailCtrlBase
            'コントロールをキャスト
            objCtrlBase = objFrom
            pshtWidth = objCtrlBase.pshtWidth
            pshtHeight = objCtrlBase.pshtHeight
            pstrName = objCtrlBase.pstrName
            pshtType = objCtrlBase.pshtType

            '項目区分(2006/04/21)
            pshtKind = objCtrlBase.pshtKind
            pshtLineNum = objCtrlBase.pshtLineNum
            objCtrlBase = Nothing
        End Sub

        ''' <summary>
        ''' The box part is max(widest value, 50 - pshtHeight + 3) + 1 + pshtHeight - 4, one pixel
        ''' wider than the box pPaint draws. With pshtHeight 20 and widest 60 the box part is 77.
        ''' With no values it is 33 + 1 + 16 = 50. Each prefix adds its width plus 1, and a final 6
        ''' is added, so no prefixes and widest 60 give 83.
        ''' </summary>
        Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As System.Int16, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)
            Dim objFont As System.Drawing.Font
            Dim objFontStyle As System.Drawing.FontStyle
            Dim objDropCtrl As AdvFormEditor.Entity.Control.clsCtrlDrop = robjCtrl
            Dim shtLineWidth, shtTextWidth As Short
            Dim shtLineConter As Short
            Dim objSize As System.Drawing.SizeF
            Dim shtMaxWidth As Short = 0
            Dim shtRtn As Short = 0
            shtLineWidth = 1
            shtTextWidth = 280

            Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    objFontStyle = System.Drawing.FontStyle.Bold
                Case "underline"
                    objFontStyle = System.Drawing.FontStyle.Underline
                Case "italic"
                    objFontStyle = System.Drawing.FontStyle.Italic
                Case "normal"
                    objFontStyle = System.Drawing.FontStyle.Regular
                Case Else
                    objFontStyle = System.Drawing.FontStyle.Regular
            End Select
            objFont = New System.Drawing.Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", _
                                    basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                                CType(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", _
                                    basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString, Single), _
                                objFontStyle, System.Drawing.GraphicsUnit.Pixel)
            If objDropCtrl.pstrPreFixFore <> "" Then
                objSize = formGraphics.MeasureString(objDropCtrl.pstrPreFixFore, objFont)
                shtRtn = shtRtn + objSize.Width + shtLineWidth
            End If
            ' The floor 50 - pshtHeight + 3 makes the box part come out at exactly 50 once
            ' pshtHeight - 3 is added back. pshtHeight must be set before this call.
            If objDropCtrl.pstrValue Is Nothing Then
                shtTextWidth = 50 - pshtHeight + shtLineWidth * 3
            Else
                shtMaxWidth = 0
                For shtLineConter = 0 To objDropCtrl.pstrValue.Length - 1
                    objSize = formGraphics.MeasureString(objDropCtrl.pstrValue(shtLineConter), objFont)
                    ' shtMaxWidth is a Short, so the widest measured Single is rounded when
                    ' stored.
                    If shtMaxWidth < objSize.Width Then
                        shtMaxWidth = objSize.Width
                    End If
                Next
                shtTextWidth = shtMaxWidth
                If shtTextWidth < 50 - pshtHeight + shtLineWidth * 3 Then
                    shtTextWidth = 50 - pshtHeight + shtLineWidth * 3
                End If
            End If
            shtRtn = shtRtn + shtTextWidth + shtLineWidth + pshtHeight - shtLineWidth * 4
            If objDropCtrl.pstrPreFixBack <> "" Then
                objSize = formGraphics.MeasureString(objDropCtrl.pstrPreFixBack, objFont)
                shtRtn = shtRtn + objSize.Width + shtLineWidth
            End If
            objFont.Dispose()
            rshtWidth = shtRtn + shtLineWidth * 6
        End Sub

        ''' <summary>
        ''' shtRtn is never assigned, so this always returns 0.
        ''' </summary>
        Public Overrides Function pGetHeight(ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase) As System.Int16
            Dim shtRtn As Short
            pGetHeight = shtRtn
        End Function
        ''' <summary>
        ''' Only the width is stored, and pPaint does not read it. It changes only the hit areas
        ''' used by pChkContains and pChkPoint.
        ''' </summary>
        Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            pshtWidth = vshtWidth
        End Sub

    End Class
End Namespace
