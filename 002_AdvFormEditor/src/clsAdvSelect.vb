' Records which item in the editor's block layout is selected, using block, line, line-item and
' control indexes plus a block-type code. It also keeps the rectangle used for a red selection
' frame. pSetNowRect reads the selected item's current geometry from the shared pobjAdvBlockLayout
' into both the selection and redraw rectangles, and pPaint draws that frame during a Paint event.
' pSelectCls clears the flag and indexes but leaves both rectangles as they were.
Imports AdvFormEditor.Common.Definition
Imports AdvFormEditor.Common

''' <summary>
''' アドバンスドフォーム：作成画面オブジェクト選択(枠表示)
''' </summary>
''' <remarks>
''' </remarks>
Public Class clsAdvSelect
    ''' <summary>選択フラグ(True:選択、　False:未選択)</summary>
    Public pblnSelect As Boolean
    ''' <summary>ブロックIndex</summary>
    Public pshtSelctBlock As Short
    ''' <summary>Lineindex</summary>
    Public pshtSelectLine As Short
    ''' <summary>Lineのitemindex</summary>
    Public pshtSelectLineItem As Short
    ''' <summary>コントロール</summary>
    Public pshtSelectCtrl As Short
    ''' <summary>ブロックの状態</summary>
    Public pshtSelctBlockType As Short
    ''' <summary>コントロールの状態</summary>
    Public pshtSelectCtrlType As Short
    ''' <summary>再描画域width</summary>
    Public prcReDrawRect As Rectangle
    ''' <summary>目標コントロールのpoint</summary>
    Public prcSelectRect As Rectangle


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '-------------------------------------
        '　プロパティ初期化
        '-------------------------------------
        pSelectCls()
    End Sub


    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub pSelectCls()
        '-------------------------------------
        '　プロパティ初期化
        '-------------------------------------
        Me.pblnSelect = False
        ' Block index 0 means nothing is selected; pSetNowRect resets the state whenever the block
        ' index is not above 0.
        Me.pshtSelctBlock = 0
        Me.pshtSelectLine = 0
        Me.pshtSelectLineItem = 0
        Me.pshtSelectCtrl = 0
        Me.pshtSelctBlockType = 0
        Me.pshtSelectCtrlType = 0
    End Sub


    ''' <summary>
    ''' 枠表示
    ''' </summary>
    ''' <param name="vArgs">イベントデータ</param>
    ''' <remarks></remarks>
    Public Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs)
        Dim pen1 As Drawing.Pen
        Dim rc As Rectangle

        '-------------------------------------
        '　枠表示（赤色）
        '-------------------------------------
        pen1 = New Drawing.Pen(Color.Red, 1)

        ' A copy is shrunk by one pixel each way because DrawRectangle covers width+1 by height+1
        ' pixels. An item at (10,10) sized 50×20 is then framed exactly over x 10 to 59.
        rc = prcSelectRect
        rc.Width = rc.Width - 1
        rc.Height = rc.Height - 1

        vArgs.Graphics.DrawRectangle(pen1, rc)
        ' The pen is disposed after each paint, since a new one is made on every call.
        pen1.Dispose()
    End Sub


    ''' <summary>
    ''' 再描画域の設定
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub pSetNowRect()
        Dim wblnRtn As Boolean
        Dim wrec As Rectangle

        Try
            ' Geometry is refreshed only when the flag is on and a block index above 0 is held;
            ' every other state is cleared instead.
            If pblnSelect And pshtSelctBlock > 0 Then
                wblnRtn = False

                ' Type 1, or any code other than 2, 3 or 4, leaves wblnRtn False, so the stored
                ' rectangles stay unchanged.
                Select Case pshtSelctBlockType
                    Case 1
                    Case 2  '選択されているのはブロック(SelectBlock)
                        wrec.X = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtX
                        wrec.Y = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtY
                        wrec.Width = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtWidth
                        wrec.Height = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtHeight

                        wblnRtn = True
                    Case 3  '選択されているのはLine(SelectLineCtrl)
                        ' For a line selection, a line index of 0 falls back to framing the whole
                        ' block.
                        If Me.pshtSelectLine > 0 Then   'Lineの選択
                            wrec.X = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtX
                            wrec.Y = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtY
                            wrec.Width = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtWidth
                            wrec.Height = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtHeight

                            wblnRtn = True
                        Else   'ブロックの選択
                            wrec.X = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtX
                            wrec.Y = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtY
                            wrec.Width = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtWidth
                            wrec.Height = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtHeight

                            wblnRtn = True
                        End If

                    Case 4  '選択されているのはCtrl(SelectMultiLineItemCtrl)
                        ' The deepest selection needs line and item indexes above 0. The control
                        ' index counts as set whenever it is nonzero.
                        If pshtSelectLine > 0 And pshtSelectLineItem > 0 And pshtSelectCtrl Then    'マルチ行明細の選択
                            wrec.X = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pobjCtrl(pshtSelectLineItem).pobjCtrl(pshtSelectCtrl).pobjCtrl.pshtX
                            wrec.Y = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pobjCtrl(pshtSelectLineItem).pobjCtrl(pshtSelectCtrl).pobjCtrl.pshtY
                            wrec.Width = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pobjCtrl(pshtSelectLineItem).pobjCtrl(pshtSelectCtrl).pobjCtrl.pshtWidth
                            wrec.Height = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pobjCtrl(pshtSelectLineItem).pobjCtrl(pshtSelectCtrl).pobjCtrl.pshtHeight

                            wblnRtn = True
                        ElseIf pshtSelectLine > 0 And pshtSelectLineItem > 0 Then   'マルチ1リをキーとしてマルチ行を目次選択

                            ' When no control is chosen, the line item is read as a multi-line
                            ' item. If that cast fails, the exception reaches the Catch and clears
                            ' the selection.
                            With CType(pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pobjCtrl(pshtSelectLineItem), AdvFormEditor.View.Item.clsAdvMultiLineItemCtrl)
                                wrec.X = .pshtX
                                wrec.Y = .pshtY
                                wrec.Width = .pshtWidth
                                wrec.Height = .pshtHeight
                            End With

                            wblnRtn = True
                        ElseIf pshtSelectLine > 0 Then   'Lineの選択
                            wrec.X = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtX
                            wrec.Y = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtY
                            wrec.Width = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtWidth
                            wrec.Height = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pobjCtrl(pshtSelectLine).pshtHeight

                            wblnRtn = True
                        Else   'ブロックの選択
                            wrec.X = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtX
                            wrec.Y = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtY
                            wrec.Width = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtWidth
                            wrec.Height = pobjAdvBlockLayout.pobjBlock(pshtSelctBlock).pobjBlock.pshtHeight

                            wblnRtn = True
                        End If

                End Select

                ' Both rectangles are written only when some branch filled wrec, which keeps the
                ' frame and the redraw area in step.
                If wblnRtn Then

                    Me.prcSelectRect = wrec
                    Me.prcReDrawRect = wrec
                End If
            Else
                pSelectCls()
            End If
        Catch ex As Exception
            ' Any failure while looking up the item, such as a stale index after the layout
            ' changed, clears the selection rather than passing the error on.
            pSelectCls()
        End Try
    End Sub
End Class
