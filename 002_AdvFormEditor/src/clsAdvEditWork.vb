' Tracks the editing surface: a PictureBox, its position and size, and the grid settings. The
' constructor stores position and size and applies them to the PictureBox, and SetEditWorkPosition
' moves the fields and the box together. pViewGrid draws solid lines or dots every grid step
' during a Paint event. pCorrectGrid snaps a point to a grid multiple so that placed items line up
' with what is drawn.
Imports AdvFormEditor.Common.Definition

''' <summary>
''' 編集画面管理クラス
''' </summary>
''' <remarks></remarks>
Public Class clsAdvEditWork

    ''' <summary>対象プクチャーBox</summary>
    Public pobjPBox As System.Windows.Forms.PictureBox

    ''' <summary>編集画面の位置</summary>
    Public ppntPos As Point
    ''' <summary>編集画面の高さ</summary>
    Public pintHeight As Integer
    ''' <summary>編集画面の幅</summary>
    Public pintWidth As Integer

    ''' <summary>グリッドフラグ（True:配置する、　False:配置しない）</summary>
    Public pblnGridFlg As Boolean
    ''' <summary>グリッドサイズ</summary>
    Public pshtGridSize As Short
    ''' <summary>現在編集画面を表示するか（True:表示する、　False:表示しない）</summary>
    Public pblnGridView As Boolean
    ''' <summary>対応タイプ</summary>
    Public pshtGridViewType As Short
    ''' <summary>拡大縮小時前回の比率を保存（True:保存する、　False:保存しない）</summary>
    Public pblnXLock As Boolean
    ''' <summary>拡大縮小時前回の比率を保存（True:保存する、　False:保存しない）</summary>
    Public pblnYLock As Boolean


    ''' <summary>
    ''' 編集画面管理クラス
    ''' </summary>
    ''' <param name="objPBox">対象プクチャーBox</param>
    ''' <param name="x">X座標　省略可</param>
    ''' <param name="y">Y座標　省略可</param>
    ''' <param name="width">幅　省略可</param>
    ''' <param name="height">高さ　省略可</param>
    ''' <param name="gridsize">グリッドサイズ　省略可</param>
    Public Sub New(ByRef objPBox As System.Windows.Forms.PictureBox, Optional ByVal x As Short = 0, Optional ByVal y As Short = 0, Optional ByVal width As Short = 800, Optional ByVal height As Short = 1600, Optional ByVal gridsize As Short = 8)
        'pointer
        Me.ppntPos.X = x
        ' ppntPos is a Point structure held in a field, so setting X and Y here changes the stored
        ' value in place.
        Me.ppntPos.Y = y
        Me.pintWidth = width
        Me.pintHeight = height
        ' Snapping starts on and the visible grid starts off, so pViewGrid draws nothing until
        ' pblnGridView is set.
        Me.pblnGridFlg = True
        Me.pshtGridSize = gridsize
        Me.pblnGridView = False
        Me.pshtGridViewType = 0
        Me.pblnXLock = False
        Me.pblnYLock = False
        Me.pobjPBox = objPBox
        ' The geometry is pushed to the box only here. Later changes to pintWidth or pintHeight do
        ' not resize it.
        With pobjPBox
            .Left = Me.ppntPos.X
            .Top = Me.ppntPos.Y
            .Width = Me.pintWidth
            .Height = Me.pintHeight
        End With
    End Sub


    ''' <summary>
    ''' 編集画面の位置を調整する
    ''' </summary>
    ''' <param name="vshtX">X座標　省略可</param>
    ''' <param name="vshtY">Y座標　省略可</param>
    ''' <remarks></remarks>
    Public Sub SetEditWorkPosition(ByVal vshtX As Short, ByVal vshtY As Short)
        ppntPos.X = vshtX
        ppntPos.Y = vshtY

        ' The fields are updated even when no box is attached; only the move of the control itself
        ' is skipped.
        If pobjPBox Is Nothing = False Then
            pobjPBox.Left = vshtX
            pobjPBox.Top = vshtY
        End If
    End Sub


    ''' <summary>
    ''' 編集画面にグリットを表示する
    ''' </summary>
    ''' <param name="vArgs">イベント引数</param>
    ''' <remarks></remarks>
    Public Sub pViewGrid(ByVal vArgs As System.Windows.Forms.PaintEventArgs)
        Dim pntx As Integer
        Dim pnty As Integer

        ' Drawing needs both snapping and display to be on; otherwise the paint event leaves the
        ' surface untouched.
        If Me.pblnGridFlg = True And Me.pblnGridView = True Then
            ' Lines start one step in from the edge, so nothing is drawn at 0.
            pntx = pshtGridSize
            pnty = pshtGridSize

            Select Case Me.pshtGridViewType
                Case GRID_VIEWTYPE.Line    '実線タイプ
                    Dim objPen As New System.Drawing.Pen(Color.LightGray)
                    With objPen
                        .Width = 1
                    End With
                    ' Vertical lines fall at every step below the width. With width 800 and step
                    ' 8, that gives 99 lines at 8, 16, up to 792.
                    While pntx < pintWidth
                        vArgs.Graphics.DrawLine(objPen, pntx, 0, pntx, pintHeight)
                        pntx += pshtGridSize
                    End While

                    While pnty < pintHeight
                        vArgs.Graphics.DrawLine(objPen, 0, pnty, pintWidth, pnty)
                        pnty += pshtGridSize
                    End While

                    ' The pen is disposed once the grid is drawn to release its GDI+ resource.
                    objPen.Dispose()

                Case GRID_VIEWTYPE.Point   '点線タイプ
                    Dim objPen As New System.Drawing.Pen(Color.Black)
                    With objPen
                        .DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
                        .Width = 1
                    End With

                    While pntx < pintWidth
                        While pnty < pintHeight
                            ' Each dot is a line one pixel long drawn at a grid crossing.
                            vArgs.Graphics.DrawLine(objPen, pntx, pnty, pntx, pnty + 1)
                            pnty += pshtGridSize
                        End While
                        pntx += pshtGridSize
                        ' The row position goes back to the first step before the next column of
                        ' dots is drawn.
                        pnty = pshtGridSize
                    End While

                    objPen.Dispose()

            End Select
        End If
    End Sub


    ''' <summary>
    ''' 座標をグリットに調整
    ''' </summary>
    ''' <param name="vintX">X座標</param>
    ''' <param name="vintY">Y座標</param>
    ''' <param name="rintCX">Ret以下同様</param>
    ''' <returns>
    ''' True 処理成功しました。
    ''' False 処理失敗しました。
    ''' </returns>
    ''' <remarks></remarks>
    Public Function pCorrectGrid(ByVal vintX As Integer, _
                                 ByVal vintY As Integer, _
                                 ByRef rintCX As Integer, _
                                 ByRef rintCY As Integer) As Boolean
        Dim blnRtn As Boolean

        Dim wshtj As Integer
        Dim wintmod As Integer
        Dim wshtGrid As Short

        blnRtn = False

        ' When snapping is off, the function returns False and leaves rintCX and rintCY untouched.
        If pblnGridFlg = True Then
            ' Outputs start as the inputs, so an axis that is already on the grid keeps its value.
            rintCX = vintX
            rintCY = vintY

            ' UPD 21/04/2008 CHANGE START -------------------------------------------------
            wshtGrid = CShort(pshtGridSize / 2)
            ' The half-step threshold is at least 1. With step 1, CShort(0.5) rounds to 0 and is
            ' lifted to 1 here.
            If wshtGrid < 1 Then
                wshtGrid = 1
            End If

            ' Only a positive remainder triggers snapping, so negative coordinates pass through
            ' unchanged.
            wintmod = vintX Mod pshtGridSize
            wshtj = vintX \ pshtGridSize

            If wintmod > 0 Then
                ' A remainder strictly above half a step rounds up; otherwise it rounds down. With
                ' step 8, x=13 has remainder 5 and becomes 16, while x=12 has remainder 4 and
                ' becomes 8.
                If wintmod > wshtGrid Then
                    wshtj += 1
                End If
                rintCX = pshtGridSize * wshtj
                blnRtn = True
            End If

            wintmod = vintY Mod pshtGridSize
            wshtj = vintY \ pshtGridSize

            If wintmod > 0 Then
                If wintmod > wshtGrid Then
                    wshtj += 1
                End If
                rintCY = pshtGridSize * wshtj
                blnRtn = True
            End If
            ' UPD 21/04/2008 CHANGE E N D ------------------------------------------------
        End If

        ' True means at least one axis moved. For example, (16, 24) with step 8 returns False, and
        ' the outputs equal the inputs.
        Return blnRtn
    End Function

End Class
