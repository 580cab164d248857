' Draws a multi-line text area as a white box with a highlight-coloured border inside a multi-line
' form item in the designer. Its height follows the entity's row count at 26 px per row, and its
' position comes from the parent item's input area.
Imports System.Drawing.Text
Imports System.Xml.Serialization

Namespace View.Control

  <Serializable(), _
  XmlRoot("clsAdvTextAreaCtrl")> _
  Public Class clsAdvTextAreaCtrl
    Inherits AdvFormEditor.View.Control.clsAdvCtrlBase

#Region "Property"
    ''' <summary>
    ''' Position is 2 px inside the parent item's input origin; the parent must be a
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

#Region "Methods"
    Public Sub New()
      MyBase.New()
    End Sub

    Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      pshtWidth = vshtWidth
      pshtHeight = vshtHeight
      pshtType = 2
      pshtKind = 3
    End Sub

    Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
      Return New Rectangle(Me.pshtX, Me.pshtY, Me.pshtWidth, Me.pshtHeight).Contains(vintX, vintY)
    End Function

    ''' <summary>
    ''' Recomputes the height from the row count on every paint, so a change to the rows shows up
    ''' even without a new layout pass.
    ''' </summary>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As AdvFormEditor.Entity.Control.clsCtrlBase)
      Dim objCtrl As Entity.Control.clsCtrlTextArea = robjCtrl
      Dim shtLine As Short = 1
      Dim objPen As New Pen(SystemColors.Highlight, shtLine)
      Dim clFill As New SolidBrush(Color.White)
      Dim rcp As Rectangle
      ' 26 px per row minus 4. Example: 3 rows give 74.
      pshtHeight = CType((26 * objCtrl.pintRow) - 1 - 3, Short)
      rcp.X = CType(pshtX, Integer)
      rcp.Y = CType(pshtY, Integer)
      ' The rectangle is shrunk by 1 px because DrawRectangle's outline extends one pixel past
      ' Width and Height, so the border stays within the stored size.
      rcp.Width = CType(pshtWidth - shtLine, Integer)
      rcp.Height = CType(pshtHeight - shtLine, Integer)

      vArgs.Graphics.FillRectangle(clFill, rcp)
      vArgs.Graphics.DrawRectangle(objPen, rcp)

      clFill.Dispose()
      objPen.Dispose()

    End Sub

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
    ''' The requested width is always a fixed 200 px; the height is set from the rows with the same
    ''' formula pPaint uses.
    ''' </summary>
    Public Overrides Sub pGetLayout(ByRef formGraphics As Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
      Dim objCtrl As Entity.Control.clsCtrlTextArea = robjCtrl
      rshtWidth = 200
      pshtHeight = CType((26 * objCtrl.pintRow) - 1 - 3, Short)
    End Sub
    ''' <summary>
    ''' Returns the full 26 px per row (3 rows give 78), which is 4 px more than the drawn height.
    ''' </summary>
    Public Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
      Dim shtHeight As Short
      Dim objCtrl As Entity.Control.clsCtrlTextArea = robjCtrl
      shtHeight = CType(26 * objCtrl.pintRow, Short)
      Return shtHeight
    End Function
    ''' <summary>
    ''' Only the width is taken; the height is always derived from the row count.
    ''' </summary>
    Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
      pshtWidth = vshtWidth
    End Sub
#End Region

  End Class

End Namespace
