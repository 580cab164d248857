' Draws and hit-tests a date-entry column in a detail area, repeating one cell per row for the row
' count that mInit takes from mGetDetailRowCount. Each row sits pshtHeight + 4 pixels below the
' previous one, starting at pshtX/pshtY. pPaint and pGetLayout both build the same font from the
' shared style in basAdvEditCommon.pobjAdvForm.pobjStyle. Both also read the fore and back prefix
' strings from the clsCtrlDate entity passed in. pGetLayout reports a width made of the prefixes
' plus a fixed 100-pixel cell. pPaint instead fits the box into whatever pshtWidth is left after
' the prefixes.
Option Strict Off
Option Explicit On
Imports FENDADEX.EV.AF.FormEditor.Convert
Namespace View.Control

    ''' <summary>
    ''' Marked Serializable, so any field added to this class must itself be serializable for
    ''' instances to be serialized.
    ''' </summary>
    <Serializable()> _
    Public Class clsAdvDetailDateTextCtrl
        Inherits clsAdvDetailCtrlBase

        Public Sub New()

        End Sub

        ''' <summary>
        ''' vshtX and vshtY are not read here, so the position stays whatever pshtX/pshtY already
        ''' hold. The row count is captured once, at this call.
        ''' </summary>
        Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            pshtWidth = vshtWidth
            pshtHeight = vshtHeight
            pshtType = BaseCtrlTypeConst.CtrlTypeText
            '項目区分(2006/04/21)
            pshtKind = BaseCtrlKindConst.CtrlControl
            pshtLineNum = mGetDetailRowCount()
        End Sub

        ''' <summary>
        ''' Row n spans pshtY + (pshtHeight + 4) * (n - 1), full pshtWidth wide, so the 4-pixel gaps
        ''' between rows never count as inside. With pshtY 100 and pshtHeight 20, row 2 covers Y 124
        ''' to 143. Returns False when pshtLineNum is zero or less, because the loop never runs.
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
                ' Leaving on the first hit keeps True; otherwise a later row would overwrite
                ' blnResult with False.
                If blnResult = True Then
                    Exit For
                End If
            Next
            Return blnResult
        End Function

        ''' <summary>
        ''' Uses the same row geometry as pChkContains: a hit in any row gives PointDetail, and a
        ''' miss on all rows gives PointOuter.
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
            ' Row 1 of the loop already covers this same rectangle, so PointClick results only
            ' when pshtLineNum is zero or less and the loop did not run.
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
        ''' For each row, draws optional fore prefix text, then a Window-coloured box outlined in
        ''' the Highlight colour with a date placeholder, then optional back prefix text.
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
            Dim objStringFmt As System.Drawing.StringFormat
            Dim intCounter As Integer
            Dim rectCell As System.Drawing.Rectangle
            Dim objBrushBack As System.Drawing.SolidBrush
            Dim shtLineWidth As Short = 1
            Dim objDateCtrl As AdvFormEditor.Entity.Control.clsCtrlDate = robjCtrl
            Dim shtPreforeWidth As Integer
            Dim shtBackWidth As Integer
            objPenCell = New System.Drawing.Pen(System.Drawing.SystemColors.Highlight, shtLineWidth)
            objBrushBack = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Window)
            shtPreforeWidth = 0
            shtBackWidth = 0
            Dim rctText As System.Drawing.RectangleF
            Dim objSize As System.Drawing.SizeF
            Dim rctBackText As System.Drawing.RectangleF

            ' Any decoration value other than the four lowercase keywords, including an empty one,
            ' falls back to Regular.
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
            ' The "指定なし" value picks a fixed default face and the size "12". Any other size string
            ' must convert to Single, or the CType throws.
            fntNomal = New System.Drawing.Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", _
                                    basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                                CType(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", _
                                    basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString, Single), _
                                objFontStyle, System.Drawing.GraphicsUnit.Pixel)
            objStringFmt = New System.Drawing.StringFormat

            ' An unrecognised alignment value centres the text, the same as "center".
            Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlAlign
                Case "right"
                    objStringFmt.Alignment = System.Drawing.StringAlignment.Far
                Case "center"
                    objStringFmt.Alignment = System.Drawing.StringAlignment.Center
                Case "left"
                    objStringFmt.Alignment = System.Drawing.StringAlignment.Near
                Case Else
                    objStringFmt.Alignment = System.Drawing.StringAlignment.Center
            End Select
            objStringFmt.LineAlignment = System.Drawing.StringAlignment.Center
            strCodeColor = basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor
            ' Expects a colour such as "#FF8000": the first character is skipped and each
            ' following pair is read as hex, giving 255, 128, 0. The pairs reach FromArgb in
            ' string order, so intBlueColor becomes the green channel and intGreenColor the blue
            ' one. A string shorter than seven characters makes Substring throw.
            intRedColor = CInt("&H" & strCodeColor.Substring(1, 2))
            intBlueColor = CInt("&H" & strCodeColor.Substring(3, 2))
            intGreenColor = CInt("&H" & strCodeColor.Substring(5, 2))
            objBrushCell = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(intRedColor, intBlueColor, intGreenColor))
            For intCounter = 1 To pshtLineNum
                If objDateCtrl.pstrPreFixFore <> "" Then
                    objSize = vArgs.Graphics.MeasureString(objDateCtrl.pstrPreFixFore, fntNomal)
                    ' Assigning the Single to an Integer rounds it, so a measured 20.4 gives 21.
                    ' The value also stays set for later rows and moves the box and back prefix to
                    ' the right.
                    shtPreforeWidth = objSize.Width + 1
                    rctText.X = pshtX
                    rctText.Y = pshtY + (pshtHeight + 4) * (intCounter - 1)
                    rctText.Width = shtPreforeWidth
                    rctText.Height = pshtHeight - shtLineWidth
                    vArgs.Graphics.DrawString(objDateCtrl.pstrPreFixFore, fntNomal, objBrushCell, rctText, objStringFmt)
                End If
                If objDateCtrl.pstrPreFixBack <> "" Then
                    objSize = vArgs.Graphics.MeasureString(objDateCtrl.pstrPreFixBack, fntNomal)
                    shtBackWidth = objSize.Width + 1
                End If
                ' With pshtWidth 160, a fore width of 21 and a back width of 31, the box is 160 -
                ' 1 - 21 - 31 = 107 pixels wide.
                rectCell.X = pshtX + shtPreforeWidth
                rectCell.Y = pshtY + (pshtHeight + 4) * (intCounter - 1)
                rectCell.Width = pshtWidth - shtLineWidth - shtPreforeWidth - shtBackWidth
                ' DrawRectangle covers Height + 1 pixels, so subtracting the line width keeps the
                ' bottom border inside pshtHeight.
                rectCell.Height = pshtHeight - shtLineWidth

                rctBackText.X = rectCell.X
                rctBackText.Y = rectCell.Y
                ' The placeholder area is a fixed 100 pixels from the box's left edge, the same
                ' 100 that pGetLayout allots for the cell, not the box's computed width.
                rctBackText.Width = 100
                rctBackText.Height = rectCell.Height
                ' Filling first lets the outline be drawn over the fill.
                vArgs.Graphics.FillRectangle(objBrushBack, rectCell)
                vArgs.Graphics.DrawRectangle(objPenCell, rectCell)

                vArgs.Graphics.DrawString("（　yyyy/mm/dd　）", fntNomal, objBrushCell, rctBackText, objStringFmt)

                rectCell.Y = pshtY + pshtHeight
                If objDateCtrl.pstrPreFixBack <> "" Then
                    ' The back prefix starts one pixel past the box: pshtX + fore width + box
                    ' width + 1.
                    rctText.X = pshtX + shtPreforeWidth + rectCell.Width + shtLineWidth
                    rctText.Y = pshtY + (pshtHeight + 4) * (intCounter - 1)
                    rctText.Width = shtBackWidth
                    rctText.Height = pshtHeight - shtLineWidth
                    vArgs.Graphics.DrawString(objDateCtrl.pstrPreFixBack, fntNomal, objBrushCell, rctText, objStringFmt)
                End If
            Next
            ' The pen, brushes, font and format are created anew on each paint and released here.
            objBrushCell.Dispose()
            objBrushBack.Dispose()
            objStringFmt.Dispose()
            fntNomal.Dispose()
            objBrushBack.Dispose()
            objPenCell.Dispose()
        End Sub

        ''' <summary>
        ''' The cast to clsAdvDetailCtrlBase throws if objFrom is some other clsAdvCtrlBase. pshtX
        ''' and pshtY are not copied, so the target keeps its own position.
        ''' </summary>
        Public Overrides Sub pCopy(ByRef objFrom As AdvFormEditor.View.Control.clsAdvCtrlBase)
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
        ''' Returns through rshtWidth each non-empty prefix's measured width plus 1, the fixed
        ''' 100-pixel cell, and 8 more pixels. Prefixes measuring 20 and 30 give 21 + 100 + 31 + 8 =
        ''' 160. The caller's Graphics is used only for measuring.
        ''' </summary>
        Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As System.Int16, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)
            Dim objFont As System.Drawing.Font
            Dim objFontStyle As System.Drawing.FontStyle
            Dim objDateCtrl As AdvFormEditor.Entity.Control.clsCtrlDate = robjCtrl
            Dim shtLineWidth, shtCellWidth As Short
            Dim objSize As System.Drawing.SizeF
            Dim shtRtn As Short = 0
            shtLineWidth = 1
            shtCellWidth = 100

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
            If objDateCtrl.pstrPreFixFore <> "" Then
                objSize = formGraphics.MeasureString(objDateCtrl.pstrPreFixFore, objFont)
                ' shtRtn is a Short, so each measured Single width is rounded as it is added in.
                shtRtn = shtRtn + objSize.Width + shtLineWidth
            End If
            shtRtn = shtRtn + shtCellWidth
            If objDateCtrl.pstrPreFixBack <> "" Then
                objSize = formGraphics.MeasureString(objDateCtrl.pstrPreFixBack, objFont)
                shtRtn = shtRtn + objSize.Width + shtLineWidth
            End If
            objFont.Dispose()
            rshtWidth = shtRtn + shtLineWidth * 8
        End Sub

        ''' <summary>
        ''' shtRtn is never assigned, so this always returns 0.
        ''' </summary>
        Public Overrides Function pGetHeight(ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase) As System.Int16
            Dim shtRtn As Short
            pGetHeight = shtRtn
        End Function
        ''' <summary>
        ''' Declared Shadows, so a call through a base-class reference does not reach it. Only the
        ''' width is kept; the position and height arguments are ignored.
        ''' </summary>
        Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            pshtWidth = vshtWidth
        End Sub
    End Class
End Namespace
