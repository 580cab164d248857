' Draws a group of radio buttons inside a multi-line form item in the designer, and reports the
' size the group needs. The group's position is always taken from the parent item's input area;
' the choices come from the clsCtrlRadioGroup entity passed to each call. pGetLayout and
' pGetHeight size the group with the same per-choice step (16 px icon, text width, 12 px gap) and
' the same 26 px row height that pPaint uses, so the computed size matches what is drawn. Choices
' start on a new row wherever the entity marks a carriage return.
Imports System.Drawing.Drawing2D

Namespace View.Control

  <Serializable()> _
  Public Class clsAdvRadioButtonCtrl
    Inherits AdvFormEditor.View.Control.clsAdvCtrlBase
#Region "Property"
    ''' <summary>
    ''' Position is derived rather than stored: 2 px inside the parent item's input origin. The
    ''' parent item must be a clsAdvMultiLineItemCtrl, otherwise DirectCast throws
    ''' InvalidCastException.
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
    ''' The X and Y arguments are not used because the position comes from the parent item; only the
    ''' size and this class's fixed type and kind codes are kept.
    ''' </summary>
    Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      pshtWidth = vshtWidth
      pshtHeight = vshtHeight
      pshtType = 6
      pshtKind = 3
    End Sub

    ''' <summary>
    ''' Hit test against the derived origin and the stored size, so the clickable area follows the
    ''' parent item when it moves.
    ''' </summary>
    Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
      Return New Rectangle(Me.pshtX, Me.pshtY, Me.pshtWidth, Me.pshtHeight).Contains(vintX, vintY)
    End Function
#Region "Paint"
    ''' <summary>
    ''' Draws each choice as an on/off icon followed by its label, left to right, wrapping to a new
    ''' 26 px row at each carriage-return choice.
    ''' </summary>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)

      Dim sf As StringFormat
      Dim clGray As SolidBrush = Nothing
      Dim shtPosX As Short

      Dim rc, rc2 As Rectangle
      Dim rcF As RectangleF
      Dim i As Short
      Dim shtX As Short
      Dim shtLine As Short = 1
      Dim shtY As Short = 16
      Dim shtButtonWidth As Short = 80
      Dim objCtrl As Entity.Control.clsCtrlRadioGroup = robjCtrl
      ' The loop below runs from index 1 to Length - 1, so element 0 of pobjRadio is never drawn
      ' or measured.
      Dim shtCount As Short = CShort(objCtrl.pobjRadio.Length - 1)

      Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

      Dim objFontStyle As FontStyle
      ' Unknown decoration strings fall back to Regular, as "normal" does.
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

      ' The face and size both fall back to fixed defaults when the style holds the placeholder
      ' literal; the size string is converted to a number and used as pixels.
      Dim tmpFont As New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
      (IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), _
      objFontStyle, _
      GraphicsUnit.Pixel)

      sf = New StringFormat()
      sf.Alignment = StringAlignment.Near
      sf.LineAlignment = StringAlignment.Center

      ' Expects a "#RRGGBB" string: characters 1-2, 3-4 and 5-6 are read as hex, so "#1A2B3C"
      ' gives r = 26, g = 43, b = 60.
      Dim r As Integer = CType("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2), Integer)
      Dim g As Integer = CType("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2), Integer)
      Dim b As Integer = CType("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2), Integer)
      clGray = New SolidBrush(Color.FromArgb(r, g, b))

      Dim shtIcoLine As Short = 16

      Dim imgOn As System.IO.Stream
      Dim imgOff As System.IO.Stream
      imgOn = asm.GetManifestResourceStream("AdvFormEditor.AdvEdit_RadioOn.ico")
      imgOff = asm.GetManifestResourceStream("AdvFormEditor.AdvEdit_RadioOff.ico")
      Dim icoBtnOn As Icon
      Dim icoBtnOff As Icon
      icoBtnOn = New Icon(imgOn)
      icoBtnOff = New Icon(imgOff)

      ' The icon box is 16 x 16 at (pshtX + 1, pshtY + 4).
      rc.X = CType(pshtX + shtLine, Short)
      rc.Y = pshtY + shtLine * 4
      rc.Width = shtIcoLine
      rc.Height = shtIcoLine

      ' The label box starts 1 px after the icon (pshtX + 18), sits 3 px lower than the item top
      ' and is 23 px high, so the centred label lines up with the icon.
      rc2.X = rc.X + rc.Width + shtLine
      rc2.Y = pshtY
      rc2.Width = pshtWidth - rc.Width - shtLine
      rc2.Height = 26 - 2 - shtLine
      rcF.X = rc2.X
      rcF.Y = rc2.Y + shtLine * 3
      rcF.Width = rc2.Width
      rcF.Height = rc2.Height

      ' Left edge used to restart label boxes on a new row.
      shtX = rc2.X

      For i = 1 To shtCount
        ' A carriage return moves both the icon and the label back to the row start and down 26
        ' px; this also applies to choice 1, matching pGetHeight.
        If objCtrl.pobjRadio(i).pblnCarriageReturn = True Then
          rc.X = CType(pshtX + shtLine, Short)
          rc.Y = rc.Y + 26
          rcF.X = shtX
          rcF.Y = rcF.Y + 26
        End If

        ' pshtInitial holds the index of the preselected choice, using the same 1-based numbering
        ' as the loop.
        If objCtrl.pshtInitial = i Then
          vArgs.Graphics.DrawIcon(icoBtnOn, rc.X, rc.Y)
        Else
          vArgs.Graphics.DrawIcon(icoBtnOff, rc.X, rc.Y)
        End If

        vArgs.Graphics.DrawString(objCtrl.pobjRadio(i).pstrPreFixBack, tmpFont, clGray, rcF, sf)
        Dim size As System.Drawing.SizeF = vArgs.Graphics.MeasureString(objCtrl.pobjRadio(i).pstrPreFixBack, tmpFont)
        ' Step to the next choice: label width + 16 + 12. For a 40 px label, the next icon starts
        ' 68 px further right.
        Dim shtbtnWidth As Short = CType(size.Width + rc.Width + shtLine * 12, Short)
        shtButtonWidth = shtbtnWidth
        rc.X += shtbtnWidth
        rc2.X += shtbtnWidth
        rcF.X += shtbtnWidth
      Next i

      clGray.Dispose()

      sf.Dispose()

      tmpFont.Dispose()

      icoBtnOn.Dispose()
      icoBtnOff.Dispose()
      imgOn.Dispose()
      imgOff.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' Copies only size, name, type and kind; the position is not copied because it is always
    ''' derived from the parent item.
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
#End Region


#Region "サイズ調整"
    ''' <summary>
    ''' Returns through rshtWidth the width of the widest row, with every choice counted as 16 +
    ''' label width + 12, the same step pPaint uses.
    ''' </summary>
    Public Overrides Sub pGetLayout(ByRef formGraphics As Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
      Dim sizeF As SizeF

      Dim objCtrl As Entity.Control.clsCtrlRadioGroup = robjCtrl
      Dim shtCount As Short = CShort(objCtrl.pobjRadio.Length - 1)
      Dim shtButtonWidth As Short
      Dim shtIcoLine As Short = 16

      Dim i As Short
      Dim shtLine As Short = 1
      Dim shtMax As Short = 0
      Dim shtWork As Short = 0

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

      Dim tmpFont As New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
      (IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), _
      objFontStyle, _
      GraphicsUnit.Pixel)


      For i = 1 To shtCount
        sizeF = formGraphics.MeasureString(objCtrl.pobjRadio(i).pstrPreFixBack, tmpFont)

        ' A carriage return starts a new row, so the running width resets before this choice is
        ' added.
        If objCtrl.pobjRadio(i).pblnCarriageReturn = True Then shtWork = 0

        ' Example: labels of 40 and 30 px on one row give 68 then 126; shtMax keeps the largest
        ' total seen across rows.
        shtWork = CType(shtWork + shtIcoLine + sizeF.Width + shtLine * 12, Short)
        If shtMax < shtWork Then shtMax = shtWork

      Next i

      tmpFont.Dispose()

      rshtWidth = shtMax
    End Sub

    ''' <summary>
    ''' One 26 px row plus 26 px for each carriage-return choice. Example: three choices with the
    ''' third wrapping give 52 returned and pshtHeight = 50.
    ''' </summary>
    Public Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
      Dim shtHeight As Short
      Dim shtItem As Short
      Dim shtLine As Short

      Dim objCtrl As Entity.Control.clsCtrlRadioGroup = robjCtrl
      Dim shtCount As Short = CShort(objCtrl.pobjRadio.Length - 1)

      shtLine = 26

      For shtItem = 1 To shtCount
        If objCtrl.pobjRadio(shtItem).pblnCarriageReturn = True Then
          shtLine = CType(shtLine + 26, Short)
        End If
      Next

      ' The stored drawing height is 2 px less than the row space returned to the caller.
      pshtHeight = CType(shtLine - 2, Short)
      shtHeight = shtLine

      Return shtHeight
    End Function
    ''' <summary>
    ''' Keeps only the size; X and Y are ignored because the position is derived.
    ''' </summary>
    Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      pshtWidth = vshtWidth
      pshtHeight = vshtHeight
    End Sub

#End Region

  End Class

End Namespace
