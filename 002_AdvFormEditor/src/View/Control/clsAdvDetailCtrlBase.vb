' Base for controls that repeat once per detail row. It derives the control's position from its
' parent detail line and holds the row count, the shared hit test and the copy logic that
' subclasses reuse. pshtX and pshtY are recomputed on each read by walking from the parent control
' to the parent item and then the parent line, so the control follows its line and stores no
' position of its own.
Option Strict Off
Option Explicit On

'詳細画面用コントロール基底クラス
Imports AdvFormEditor.Entity
Imports AdvFormEditor.Entity.Control
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms

Namespace View.Control

    <System.Serializable()> Public MustInherit Class clsAdvDetailCtrlBase
        Inherits clsAdvCtrlBase

        ''' <summary>
        ''' コントロールの開始座標：Ｘ(pixel)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property pshtX() As Short
            Get
                ' The parent line must be a clsAdvDetailLineCtrl, or the cast throws; the result
                ' is the line's input origin plus 2 pixels.
                Return CType(pobjParentControl.pobjParentItem.pobjParentLine, AdvFormEditor.View.Line.clsAdvDetailLineCtrl).pshtInputX + 2
            End Get
        End Property
        ''' <summary>
        ''' コントロールの開始座標：Ｙ(pixel)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property pshtY() As Short
            Get
                Return CType(pobjParentControl.pobjParentItem.pobjParentLine, AdvFormEditor.View.Line.clsAdvDetailLineCtrl).pshtInputY + 2
            End Get
        End Property


        '詳細対応 詳細属性追加該当点
        Public Property pshtLineNum() As Short

        '----------------------------------------------------------------------
        '   基本プロパティ
        '----------------------------------------------------------------------
        '座標同定
        '   0: Not Found
        '   3: ボディー
        '   4: 明細行
        Public Overridable Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short

            ' Uses the same codes and row pitch as the check box override: 4 for any row, 3 for
            ' the body only when no row matched, and 0 otherwise. pshtLineNum is 0 until a
            ' subclass sets it, which leaves only the body test.
            Dim objCtrlX As Rectangle

            pChkPoint = 0

            ' 明細行数分の繰り返し範囲をチェックする
            For i As Integer = 1 To pshtLineNum Step 1

                objCtrlX.X = pshtX
                objCtrlX.Y = pshtY + (pshtHeight + 4) * (i - 1)
                objCtrlX.Width = pshtWidth
                objCtrlX.Height = pshtHeight

                If objCtrlX.Contains(vintX, vintY) = True Then
                    pChkPoint = 4      'コントロール繰り返し領域
                    Exit Function
                End If
            Next i

            If pChkPoint = 0 Then

                objCtrlX.X = pshtX
                objCtrlX.Y = pshtY
                objCtrlX.Width = pshtWidth
                objCtrlX.Height = pshtHeight

                If objCtrlX.Contains(vintX, vintY) = True Then
                    pChkPoint = 3                'コントロールボディー
                End If

            End If

        End Function


        'コントロールのコピーを作成
        Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
            Dim objWork As clsAdvDetailCtrlBase = CType(objFrom, clsAdvDetailCtrlBase)
            pshtWidth = objWork.pshtWidth
            pshtHeight = objWork.pshtHeight
            pstrName = objWork.pstrName
            pshtType = objWork.pshtType
            pshtKind = objWork.pshtKind
            ' The row count is copied too, so the copy repeats the same number of rows.
            pshtLineNum = objWork.pshtLineNum
            objWork = Nothing
        End Sub

        ''' <summary>
        ''' 明細行数を取得する
        ''' </summary>
        ''' <returns>明細行数</returns>
        ''' <remarks></remarks>
        Public Function mGetDetailRowCount() As Integer

            Dim intRet As Integer

            ' Fixed at 5. Subclass mInit methods, such as the check box's, store this value in
            ' pshtLineNum, so changing it changes every newly initialized detail control.
            intRet = 5

            Return intRet

        End Function

    End Class
End Namespace
