' Helper routines for the form editor that check titles, sync control settings and register saved
' forms. The two title checks scan the shared pobjAdvForm block array and return False on the
' first exact match, so a caller can reject a duplicate title before applying it. mSetCtrlRW and
' CheckSubTotal act on the block and line that pobjAdvSelect currently points at, so the selection
' must be set before either is called. mRegistFileData walks a history list and registers each
' form. For every form reported as existing, it also stores the normal and _Reg layout files read
' from the FormInfo folder.
Imports System.IO
Imports FENDADEX.EV.Config
Imports AdvFormEditor.Logic.FormCommon
Imports afCommon.AdvCommonFunction

Module basAdvEditFunc

    'ヘッダー表示幅
    Public Const ADV_EDIT_PREFIX_LENGTH As Short = 40
    '他ブロック参照明細表示幅
    Public Const ADV_EDIT_DETAIL_SUM_PREFIX_LENGTH As Short = 4
    '路線ボタンの長さ
    Public Const ADV_EDIT_ROUTECTRL_BTNLENGTH As Short = 20

#Region " ブロック内部でタイトル被りをチェックするメソッド(CheckCtrlBlock) "
    ''' - Title    : ブロック内部でタイトル被りをチェックするメソッド(CheckCtrlBlock)
    ''' - Function : ブロック内部でタイトル被りをチェックする
    ''' - Argument : vstrTitle タイトル文字列
    ''' - Return   : True 被りなし / False 被りあり
    ''' - DATE     :   2012.04.19
    Public Function CheckCtrlBlock(ByVal vstrTitle As String) As Boolean

        'nothing check
        If Not pobjAdvForm.pobjBlock Is Nothing Then
            Dim entBlkLabel As Entity.Block.clsBlockLabel
            ' Index 0 is skipped because the loop runs from 1 to UBound, so the block array is
            ' treated as 1-based; Nothing entries are gaps and are passed over.
            For idx As Integer = 1 To UBound(pobjAdvForm.pobjBlock)
                'nothing check
                If Not pobjAdvForm.pobjBlock(idx) Is Nothing Then
                    ' Only label blocks take part here, so titles used in detail or multi-line
                    ' blocks do not trip this check.
                    If pobjAdvForm.pobjBlock(idx).penumBlockType = clsDefinition.enumBlockType.LabelBlock Then
                        entBlkLabel = CType(pobjAdvForm.pobjBlock(idx).pobjBlock, Entity.Block.clsBlockLabel)
                        'ラベル有無
                        If vstrTitle = entBlkLabel.pstrTitle Then
                            ' The first matching label title ends the scan at once; later blocks
                            ' are not examined.
                            Return False
                        End If
                    End If
                End If
            Next
        End If

        ' Reached when no label block carries the title, including when the block array is
        ' Nothing, so an empty form accepts any title.
        Return True
    End Function
#End Region

#Region " 明細・行ブロック内部でタイトル被りをチェックするメソッド(CheckLineTitle) "
    ''' - Title    : 明細・行ブロック内部でタイトル被りをチェックするメソッド(CheckLineTitle)
    ''' - Function : 明細・行ブロック内部でタイトル被りをチェックする
    ''' - Argument : vstrTitle タイトル文字列
    ''' - Return   : True 被りなし / False 被りあり
    ''' - DATE     :   2012.04.19
    Public Function CheckLineTitle(ByVal vstrTitle As String) As Boolean

        'nothing check
        If Not pobjAdvForm.pobjBlock Is Nothing Then
            Dim entTable As Entity.Block.clsBlockDetail
            Dim entMulti As Entity.Block.clsBlockMultiLine
            ' Same 1-based walk over the blocks as CheckCtrlBlock, but only detail and multi-line
            ' blocks are inspected.
            For idx As Integer = 1 To UBound(pobjAdvForm.pobjBlock)
                'nothing check
                If Not pobjAdvForm.pobjBlock(idx) Is Nothing Then
                    Select Case pobjAdvForm.pobjBlock(idx).penumBlockType
                        Case clsDefinition.enumBlockType.DetailBlock
                            entTable = CType(pobjAdvForm.pobjBlock(idx).pobjBlock, Entity.Block.clsBlockDetail)
                            ' A detail block with no columns has nothing to compare, so the scan
                            ' moves on to the next block.
                            If entTable.pobjColumn Is Nothing = True Then
                                Continue For
                            End If
                            'ラベル有無
                            For jdx As Integer = 1 To UBound(entTable.pobjColumn)
                                ' A detail column keeps its title one level down on pobjColumn,
                                ' whereas a multi-line item carries pstrTitle directly.
                                If vstrTitle = entTable.pobjColumn(jdx).pobjColumn.pstrTitle Then
                                    Return False
                                End If
                            Next
                        Case clsDefinition.enumBlockType.MultiLineBlock
                            entMulti = CType(pobjAdvForm.pobjBlock(idx).pobjBlock, Entity.Block.clsBlockMultiLine)
                            If entMulti.pobjLine Is Nothing = True Then
                                Continue For
                            End If
                            For jdx As Integer = 1 To UBound(entMulti.pobjLine)
                                ' Lines that have no item array are skipped.
                                If entMulti.pobjLine(jdx).pobjItem Is Nothing = True Then
                                    Continue For
                                End If
                                For kdx As Integer = 1 To UBound(entMulti.pobjLine(jdx).pobjItem)
                                    If vstrTitle = entMulti.pobjLine(jdx).pobjItem(kdx).pstrTitle Then
                                        Return False
                                    End If
                                Next
                            Next
                        ' Label blocks and any other kinds are ignored; label titles are covered
                        ' by CheckCtrlBlock, so form-wide uniqueness needs both checks to return
                        ' True.
                        Case Else
                            Continue For
                    End Select
                End If
            Next
        End If

        Return True
    End Function
#End Region

#Region " 合計が正しく設定されているかチェックするメソッド(CheckSubTotal) "
    ''' <summary>
    ''' 合計が正しく設定されているかチェックするメソッド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 　作成     2020/03/31
    ''' </history>
    Function CheckSubTotal() As Boolean

        Dim entColumn As Entity.Item.clsColumn
        ' Takes the control at the selected line of the selected block in pobjAdvBlockLayout,
        ' casts it to a detail-line control and reads its column entity; if the selection is not a
        ' detail line, the CType cast throws InvalidCastException.
        entColumn = CType(CType(pobjAdvBlockLayout.pobjBlock(pobjAdvSelect.pshtSelctBlock).pobjBlock.pobjCtrl(pobjAdvSelect.pshtSelectLine), View.Line.clsAdvDetailLineCtrl).pobjEntLine.pobjColumn, Entity.Item.clsColumn)
        ' The result is simply the column's pblnCalc flag.
        If entColumn.pblnCalc = True Then
            Return True
        End If

        Return False
    End Function
#End Region

#Region " コントロールの読み取り専用を設定するメソッド(mSetCtrlRW) "
    ''' - Title    : コントロールの読み取り専用を設定するメソッド(mSetCtrlRW)
    ''' - Function : コントロールの読み取り専用を設定する
    ''' - Argument : なし
    ''' - Return   : なし
    ''' - DATE     :   2012.05.01
    Sub mSetCtrlRW()
        Dim strRW As String
        Dim strTitle As String
        ' The selection indexes are copied once up front, so every write below targets the block
        ' and line that were selected on entry.
        Dim shtBIndex As Short = pobjAdvSelect.pshtSelctBlock
        Dim shtLIndex As Short = pobjAdvSelect.pshtSelectLine
        Dim shtLIIndex As Short = pobjAdvSelect.pshtSelectLineItem

        If pobjAdvForm.pobjBlock Is Nothing = False Then
            Select Case pobjAdvForm.pobjBlock(shtBIndex).penumBlockType
                Case clsDefinition.enumBlockType.MultiLineBlock
                    ' For a multi-line block only the selected line is synced; an empty line slot
                    ' means there is nothing to update.
                    If pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex) Is Nothing = True Then
                        Exit Sub
                    End If
                    For jdx As Integer = 1 To UBound(pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem)
                        If pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx) Is Nothing = True Then
                            Continue For
                        End If

                        strRW = pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx).pstrRight
                        strTitle = pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx).pstrTitle
                        ' Every control of the item receives the item's read/write value, but only
                        ' label controls also take the item title, so input controls keep their
                        ' own titles.
                        For idx As Integer = 1 To UBound(pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx).pobjControl)
                            If pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx).pobjControl(idx).pshtType = enumControlType.LabelControl Then
                                pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx).pobjControl(idx).pobjCtrl.pstrTitle = strTitle
                            End If
                            pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjLine(shtLIndex).pobjItem(jdx).pobjControl(idx).pobjCtrl.pstrRW = strRW
                        Next
                    Next

                Case clsDefinition.enumBlockType.DetailBlock
                    Dim lintS As Integer
                    Dim lintE As Integer
                    ' Line index 0 stands for the whole detail block. With 5 columns this gives
                    ' lintS=1 and lintE=5; with shtLIndex=3 it gives 3 to 3, a single column.
                    If shtLIndex = 0 Then
                        '一括選択＝最初から終了まで
                        lintS = 1
                        lintE = UBound(pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn)
                    Else
                        lintS = shtLIndex
                        lintE = shtLIndex
                    End If
                    For jdx As Integer = lintS To lintE
                        ' The column entity's right and title are pushed down into each of its
                        ' controls, using the same label rule as multi-line items.
                        strRW = pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn(jdx).pobjColumn.pstrRight
                        strTitle = pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn(jdx).pobjColumn.pstrTitle
                        For idx As Integer = 1 To UBound(pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn(jdx).pobjColumn.pobjControl)
                            If pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn(jdx).pobjColumn.pobjControl(idx).pshtType = enumControlType.LabelControl Then
                                pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn(jdx).pobjColumn.pobjControl(idx).pobjCtrl.pstrTitle = strTitle
                            End If
                            pobjAdvForm.pobjBlock(shtBIndex).pobjBlock.pobjColumn(jdx).pobjColumn.pobjControl(idx).pobjCtrl.pstrRW = strRW
                        Next
                    Next

            End Select
        End If
    End Sub
#End Region

#Region " SQLファイル登録 "
    ''' <summary>
    ''' Returns True when every entry registers, and also when the list is Nothing or empty. On the
    ''' first failure it stops and returns False, with rstrErrMsg as set by the failing call or by a
    ''' caught exception.
    ''' </summary>
    Public Function mRegistFileData(ByVal vobjHistoryArray As ArrayList, ByRef rstrErrMsg As String) As Boolean
        Dim blnExist As Boolean
        Dim blnRtn As Boolean = True
        Dim idx As Integer
        Dim objHistory As clsAdvEditHistoryData
        Dim objLayout As clsAdvEditLayoutRegistData
        Dim objSer As New clsSerializer

        blnExist = False
        Try
            If Not vobjHistoryArray Is Nothing Then
                For idx = 0 To vobjHistoryArray.Count - 1
                    objHistory = Nothing
                    objHistory = New clsAdvEditHistoryData
                    ' List elements are read late-bound, so each must expose pstrFormNo,
                    ' pstrFormName, pstrTable, pstrFileName and pstrRegDate; each value is trimmed
                    ' before it is stored.
                    objHistory.FormNo = Trim(vobjHistoryArray(idx).pstrFormNo)
                    objHistory.FormName = Trim(vobjHistoryArray(idx).pstrFormName)
                    objHistory.Table = Trim(vobjHistoryArray(idx).pstrTable)
                    objHistory.Aspx = Trim(vobjHistoryArray(idx).pstrFileName)
                    objHistory.RegDate = Trim(vobjHistoryArray(idx).pstrRegDate)

                    ' blnExist is handed to mRegistFormData and read afterwards; the layout files
                    ' are inserted only when it is True.
                    blnRtn = objHistory.mRegistFormData(blnExist, rstrErrMsg)
                    If blnRtn = False Then
                        Exit For
                    End If

                    'データが存在する場合はレイアウト情報も登録する
                    If blnExist Then
                        '通常状態のファイル
                        Dim pstrTargetfile As String = Application.StartupPath & "\FormInfo\" & objHistory.FormNo & ".afr"
                        ' The path is the start-up folder plus FormInfo\<FormNo>.afr, so FormNo
                        ' A001 gives ...\FormInfo\A001.afr. A missing file is simply skipped, and
                        ' blnRtn keeps the form registration result.
                        If System.IO.File.Exists(pstrTargetfile) Then
                            objLayout = New clsAdvEditLayoutRegistData
                            objLayout.FormNo = objHistory.FormNo
                            ' Regain 0 marks the normal layout and 1 marks the _Reg layout, so
                            ' both can be stored under one FormNo.
                            objLayout.Regain = 0
                            Dim pstrDese As String = objSer.DeSerializeFormStringChange(pstrTargetfile)
                            objLayout.LayoutFile = pstrDese
                            blnRtn = objLayout.mInsertData(rstrErrMsg)
                        End If
                        ' The _Reg file is tried only when the normal-layout step did not fail.
                        If blnRtn Then
                            '差戻状態のファイル
                            Dim pstrRegTargetFile As String = Application.StartupPath & "\FormInfo\" & objHistory.FormNo & "_Reg.afr"
                            ' This builds the same path as pstrRegTargetFile, for example
                            ' ...\FormInfo\A001_Reg.afr.
                            If System.IO.File.Exists(Application.StartupPath & "\FormInfo\" & objHistory.FormNo & "_Reg.afr") Then
                                objLayout = New clsAdvEditLayoutRegistData
                                objLayout.FormNo = objHistory.FormNo
                                objLayout.Regain = 1
                                Dim pstrDese As String = objSer.DeSerializeFormStringChange(pstrRegTargetFile)
                                objLayout.LayoutFile = pstrDese
                                blnRtn = objLayout.mInsertData(rstrErrMsg)
                            End If
                        End If
                        If blnRtn = False Then
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception, such as one from reading or deserialising a layout file, ends the
            ' whole run with False and the exception message.
            blnRtn = False
            rstrErrMsg = ex.Message
        End Try

        mRegistFileData = blnRtn

    End Function
#End Region

End Module
