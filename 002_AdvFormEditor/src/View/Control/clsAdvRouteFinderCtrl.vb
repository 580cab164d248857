' Draws a route-finder control inside a multi-line form item in the designer: a raised button, an
' optional label before the input box, a fixed 100 px input box, and an optional label after it.
' The control's position comes from the parent item. The widths come from measuring the button
' caption in a 12 px serif font and the labels in the form's control font, and the same
' measurements drive both pPaint and pGetLayout. The height is never computed here; it stays
' whatever mInit, pCopy or the base class set.
Imports System.Drawing.Drawing2D

Namespace View.Control
  <Serializable()> _
  Public Class clsAdvRouteFinderCtrl
    Inherits AdvFormEditor.View.Control.clsAdvCtrlBase

#Region "Property"
    ''' <summary>
    ''' Position is 2 px inside the parent item's input origin. The parent must be a
    ''' clsAdvMultiLineItemCtrl, otherwise DirectCast throws InvalidCastException.
    ''' </summary>
    Public Overrides ReadOnly Property pshtX() As Short
      Get
        Return DirectCast(Me.pobjParentControl.pobjParentItem, Item.clsAdvMultiLineItemCtrl).pshtInputX + 2
      End Get
    End Property

    Public Overrides ReadOnly Property pshtY() As Short
      Get
        Return DirectCast(Me.pobjParentControl.pobjParentItem, Item.clsAdvMultiLineItemCtrl).pshtInputY + 2
      End Get
    End Property
#End Region

#Region "Metods"
    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' X and Y are not used because the position comes from the parent; only the size and this
    ''' class's fixed type and kind codes are kept.
    ''' </summary>
    Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      pshtWidth = vshtWidth
      pshtHeight = vshtHeight
      pshtType = 10
      pshtKind = 3
    End Sub

    ''' <summary>
    ''' Hit test over the derived origin and the stored width and height.
    ''' </summary>
    Public Shadows Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
      Return New Rectangle(Me.pshtX, Me.pshtY, Me.pshtWidth, Me.pshtHeight).Contains(vintX, vintY)
    End Function
#Region "Paint"
    ''' <summary>
    ''' Draws from left to right: the button at the item origin, the fore label, the bordered input
    ''' box, then the back label. The Y coordinate and height (pshtHeight - 1) are shared by every
    ''' part.
    ''' </summary>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)

      Dim objCtrl As Entity.Control.clsCtrlRouteFinder = robjCtrl
      Dim sf, sfF As StringFormat
      Dim shtLine As Short = 1
      Dim shtSkip As Short = 1
      Dim rcDvider, rcField, rcButton As Rectangle
      Dim rcText As RectangleF
      Dim pnButtonBr, pnWindowBr, pnGrayBr As SolidBrush
      Dim pnMove, pnLast, pnLastPlus, pnLightDark As Pen
      Dim lgButtonEnabled, lgButtonDisabled As LinearGradientBrush
      Dim shtButtonWidth As Short
      Dim shtFieldWidth As Integer
      Dim shtDottedFieldWidth As Integer = 0
      Dim shtDivider As Integer = 0
      Dim shtFixedDivider As Integer = 0
      Dim shtFoxtDivider As Integer = 100

      Dim objFontStyle As FontStyle
      Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
        Case "bold"
          objFontStyle = FontStyle.Bold
        Case "underline"
          objFontStyle = FontStyle.Underline
        Case "italic"
          objFontStyle = FontStyle.Italic
        Case "normal"
          objFontStyle = FontStyle.Regular
        Case Else
          objFontStyle = FontStyle.Regular
      End Select

      Dim tmpFont As New Font(
      IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString,
      (IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString),
      objFontStyle,
      GraphicsUnit.Pixel)

      Dim sizeF As SizeF
      sf = New StringFormat()

      objFontStyle = FontStyle.Regular
      ' The button caption always uses a 12 px generic serif font, whatever the form style says,
      ' so its width does not change with the style.
      Dim objFont As New Font(FontFamily.GenericSerif, 12, objFontStyle, GraphicsUnit.Pixel)

      sfF = New StringFormat()
      sf.Alignment = StringAlignment.Center
      sf.LineAlignment = StringAlignment.Center
      sfF.Alignment = StringAlignment.Center
      sfF.LineAlignment = StringAlignment.Center

      pnMove = New Pen(SystemColors.Highlight, shtLine)
      pnLast = New Pen(SystemColors.ControlLightLight, shtLine)
      pnLastPlus = New Pen(SystemColors.ControlDark, shtLine)
      pnLightDark = New Pen(SystemColors.ControlDarkDark, shtLine)

      ' Font colour is read as "#RRGGBB" hex pairs, for example "#FF0000" gives 255, 0, 0.
      Dim r As Integer = CType("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2), Integer)
      Dim g As Integer = CType("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2), Integer)
      Dim b As Integer = CType("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2), Integer)
      pnGrayBr = New SolidBrush(Color.FromArgb(r, g, b))

      ' Button width is the caption width plus 6 px of padding.
      sizeF = vArgs.Graphics.MeasureString(objCtrl.pstrButton, objFont)

      shtButtonWidth = CType(sizeF.Width + 6, Short)

      ' The back label's width plus 1 px; it stays 0 when there is no back label, so nothing is
      ' reserved for it.
      If objCtrl.pstrPreFixBack <> "" Then
        sizeF = vArgs.Graphics.MeasureString(objCtrl.pstrPreFixBack, tmpFont)
        shtDivider = CType(sizeF.Width + 1, Integer)
      End If

      'Fixed Ctrl Drawing
      rcField.X = CType(pshtX, Integer)
      ' The button occupies the leftmost slot at the derived origin.
      rcField.Y = CType(pshtY, Integer)
      rcField.Width = CType(shtButtonWidth, Integer)
      rcField.Height = CType(pshtHeight - shtLine, Integer)

      ' The fore label is drawn starting one eighth of the button width to the right of the
      ' button. Example: a 46 px button puts it at pshtX + 51.75.
      If objCtrl.pstrPreFixFore <> "" Then
        sizeF = vArgs.Graphics.MeasureString(objCtrl.pstrPreFixFore, tmpFont)
        shtFixedDivider = CType(sizeF.Width + 1, Integer)

        rcText.X = CType((pshtX + rcField.Width) + (shtButtonWidth / 8), Single)
        rcText.Y = CType(pshtY, Single)
        rcText.Width = CType(shtFixedDivider, Single)
        rcText.Height = CType(pshtHeight - shtLine, Single)

        sf.Alignment = StringAlignment.Center
        vArgs.Graphics.DrawString(objCtrl.pstrPreFixFore, tmpFont, pnGrayBr, rcText, sf)
      End If

      ' The input box starts 6 px after the button plus the fore label's width. Example: a 46 px
      ' button and a 31 px fore label put it at pshtX + 83, ending 100 px later at pshtX + 183.
      rcDvider.X = CType(rcField.X + rcField.Width + 6 + shtFixedDivider, Integer)
      rcDvider.Y = CType(pshtY, Integer)
      rcDvider.Width = CType(shtFoxtDivider, Integer)
      rcDvider.Height = CType(pshtHeight - shtLine, Integer)

      pnWindowBr = New SolidBrush(SystemColors.Window)
      ' White-style fill first, then the highlight-coloured outline, so the border is not covered.
      vArgs.Graphics.FillRectangle(pnWindowBr, rcDvider)
      vArgs.Graphics.DrawRectangle(pnMove, rcDvider)

      pnButtonBr = New SolidBrush(SystemColors.Control)
      ' The button face is filled first, then given a raised bevel: light lines on the top and
      ' left edges.
      vArgs.Graphics.FillRectangle(pnButtonBr, rcField)
      vArgs.Graphics.DrawLine(pnLast, rcField.X, rcField.Y, rcField.X + rcField.Width, rcField.Y)
      vArgs.Graphics.DrawLine(pnLast, rcField.X, rcField.Y, rcField.X, rcField.Y + rcField.Height)

      ' Inner shadow lines run 1 px inside the bottom and right edges.
      vArgs.Graphics.DrawLine(pnLastPlus, rcField.X + shtLine, rcField.Y + rcField.Height - shtLine, rcField.X + rcField.Width - shtLine, rcField.Y + rcField.Height - shtLine)
      vArgs.Graphics.DrawLine(pnLastPlus, rcField.X + rcField.Width - shtLine, rcField.Y + shtLine, rcField.X + rcField.Width - shtLine, rcField.Y + rcField.Height - shtLine)

      ' The darkest lines run on the outer bottom and right edges, completing the raised look.
      vArgs.Graphics.DrawLine(pnLightDark, rcField.X, rcField.Y + rcField.Height, rcField.X + rcField.Width, rcField.Y + rcField.Height)
      vArgs.Graphics.DrawLine(pnLightDark, rcField.X + rcField.Width, rcField.Y, rcField.X + rcField.Width, rcField.Y + rcField.Height)

      rcText.X = rcField.X
      rcText.Y = rcField.Y
      rcText.Width = rcField.Width
      rcText.Height = rcField.Height

      ' The caption is centred both ways within the full button rectangle.
      vArgs.Graphics.DrawString(objCtrl.pstrButton, objFont, SystemBrushes.ControlText, rcText, sfF)

      ' The back label starts after the button, fore label and box, plus an eighth of the button
      ' width plus 1. With the example above it starts at pshtX + 31 + 100 + 46 + 5.75 + 1 = pshtX
      ' + 183.75.
      If objCtrl.pstrPreFixBack <> "" Then
        rcText.X = CType((pshtX + shtFixedDivider + rcDvider.Width + rcField.Width) + (shtButtonWidth / 8) + 1, Single)
        rcText.Y = CType(pshtY, Single)
        rcText.Width = CType(shtDivider, Single)
        rcText.Height = CType(pshtHeight - shtLine, Single)

        sf.Alignment = StringAlignment.Center
        vArgs.Graphics.DrawString(objCtrl.pstrPreFixBack, tmpFont, pnGrayBr, rcText, sf)
      End If

      sf.Dispose()
      tmpFont.Dispose()
      objFont.Dispose()
      sfF.Dispose()
      pnButtonBr.Dispose()
      pnWindowBr.Dispose()

      pnMove.Dispose()
      pnLast.Dispose()
      pnLastPlus.Dispose()
      pnLightDark.Dispose()
      pnGrayBr.Dispose()


    End Sub

#End Region

    ''' <summary>
    ''' Copies size, name, type and kind only; the position is derived from the parent item, so it
    ''' is not copied.
    ''' </summary>
    Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
      Dim objData As clsAdvCtrlBase = DirectCast(objFrom, clsAdvCtrlBase)
      Me.pshtWidth = objData.pshtWidth
      Me.pshtHeight = objData.pshtHeight
      Me.pstrName = objData.pstrName
      Me.pshtType = objData.pshtType
      Me.pshtKind = objData.pshtKind
      objData = Nothing
    End Sub

#Region "ｻｲｽﾞ調整"
    ''' <summary>
    ''' Computes the required width by using the same measurements as pPaint: fore label + 1, 100 px
    ''' box, 6 px gap, button, back label + 1. It returns that total plus 8 px through rshtWidth and
    ''' also stores it as pshtWidth.
    ''' </summary>
    Overrides Sub pGetLayout(ByRef formGraphics As Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)

      Dim objCtrl As Entity.Control.clsCtrlRouteFinder = robjCtrl
      Dim sizeF As SizeF
      Dim shtButtonWidth As Short
      Dim shtSkip As Short = 1
      Dim shtDivider As Integer = 0
      Dim shtDottedDivider As Integer = 0

      Dim objFontStyle As FontStyle
      Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
        Case "bold"
          objFontStyle = FontStyle.Bold
        Case "underline"
          objFontStyle = FontStyle.Underline
        Case "italic"
          objFontStyle = FontStyle.Italic
        Case "normal"
          objFontStyle = FontStyle.Regular
        Case Else
          objFontStyle = FontStyle.Regular
      End Select

      Dim tmpFont As New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし",
                              basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString,
                              (IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし",
                              basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString),
                              objFontStyle,
                              GraphicsUnit.Pixel)

      Dim shtMax As Short = 0

      ' The fore label counts only when it is non-empty, which matches the zero-width case in
      ' pPaint.
      If objCtrl.pstrPreFixFore <> "" Then
        sizeF = formGraphics.MeasureString(objCtrl.pstrPreFixFore, tmpFont)
        shtDottedDivider = CType(sizeF.Width + shtSkip, Integer)
        shtMax = CType(shtMax + shtDottedDivider, Short)
      End If

      objFontStyle = FontStyle.Regular
      Dim objFont As New Font(FontFamily.GenericSerif, 12, objFontStyle, GraphicsUnit.Pixel)

      sizeF = formGraphics.MeasureString(objCtrl.pstrButton, objFont)

      shtButtonWidth = CType(sizeF.Width + 6, Short)

      ' The fixed 100 px box and the 6 px gap are added to the button width here.
      shtMax = CType(shtMax + 100 + 6 + shtButtonWidth, Short)

      If objCtrl.pstrPreFixBack <> "" Then
        sizeF = formGraphics.MeasureString(objCtrl.pstrPreFixBack, tmpFont)
        shtDivider = CType(sizeF.Width + shtSkip, Integer)
        shtMax = CType(shtMax + shtDivider, Short)
      End If

      tmpFont.Dispose()
      objFont.Dispose()

      ' Example: a 31 px fore label, a 46 px button and a 21 px back label give shtMax = 204, so
      ' rshtWidth = 212.
      rshtWidth = CType(shtMax + (shtSkip * 8), Short)
      ' With the same example, the stored width is 106 + 46 + 31 + 21 + 2 = 206. This is a
      ' separate total from rshtWidth, using 2 px of spacing instead of 8.
      pshtWidth = CType(106 + shtButtonWidth + shtDottedDivider + shtDivider + (shtSkip * 2), Short)
    End Sub

    ''' <summary>
    ''' Returns the stored height unchanged; this control always occupies a single line.
    ''' </summary>
    Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
      Return pshtHeight
    End Function

    ''' <summary>
    ''' Only the width is taken; the height stays as set earlier.
    ''' </summary>
    Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      pshtWidth = vshtWidth
    End Sub
#End Region

#End Region

  End Class
End Namespace
