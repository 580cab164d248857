' Holds one whole form being edited: its name, the array of editing blocks, style, per-stage
' condition lists, route-branch keys, print, attach and PDF options, and several counters. Clone
' builds an independent copy by serializing the form to a MemoryStream through clsSerializer and
' deserializing it back; the undo snapshots in clsAdvUndo rely on this. GetControls walks the
' block array and collects the controls of detail and multi-line blocks only. It can also append
' the document-attribute controls.
Imports AdvFormEditor.Logic.FormCommon
Imports System.IO
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control

Namespace Entity.Base
''' <summary>
'''　アドバンスドフォーム：フォームクラス
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> _
Public Class clsForm
#Region "プロパティ定義"

    ''' <summary>フォーム名</summary>
    Public Property pstrName() As String

    ''' <summary>編集領域クラス</summary>
    Public Property pobjBlock() As clsBlockCtrl()

    ''' <summary>フォームスタイル</summary>
    Public Property pobjStyle() As clsStyle

    ''' <summary>
    ''' Backing field for paobjStageCondition. The constructor never creates this list, so the
    ''' property returns Nothing until a list is assigned.
    ''' </summary>
    Private _pobjStageCondition As List(Of clsAdvConditionData)
    ''' <summary>各ステージ配列フィールド情報</summary>
    Public Property paobjStageCondition() As List(Of clsAdvConditionData)
        Get
            Return _pobjStageCondition
        End Get
        Set(ByVal value As List(Of clsAdvConditionData))
            _pobjStageCondition = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field for paobjRouteBranchKey. Like the stage-condition list, it stays Nothing until
    ''' a caller assigns a list.
    ''' </summary>
    Private _pobjRouteBranchKey As List(Of clsAdvBranchKeyData)
    ''' <summary>ルート分岐キー変数</summary>
    Public Property paobjRouteBranchKey() As List(Of clsAdvBranchKeyData)
        Get
            Return _pobjRouteBranchKey
        End Get
        Set(ByVal value As List(Of clsAdvBranchKeyData))
            _pobjRouteBranchKey = value
        End Set
    End Property
    ''' <summary> 申請フォーム印刷可否 </summary>
    Public Property pblnPrintPage() As Boolean
    ''' <summary> 申請フォーム署名可否 </summary>
    Public Property pblnSaveLoad() As Boolean
    ''' <summary> 申請フォーム宛先設定可否 </summary>
    Public Property pshtSeal() As Short
    ''' <summary> 申請フォーム添付ファイル可否 </summary>
    Public Property pblnAttach() As Boolean
    ''' <summary> 申請フォーム文書添付可否 </summary>
    Public Property pblnDocAttach() As Boolean
    ''' <summary> タイトル設定 </summary>
    Public Property pstrSetTitle() As String
    ''' <summary> AF担当者レジスタ名 </summary>
    Public Property pstrSetUserList1() As String
    ''' <summary> AF課長レジスタ名 </summary>
    Public Property pstrSetUserList2() As String
    ''' <summary> AF部長レジスタ名 </summary>
    Public Property pstrSetUserList3() As String

    ''' <summary>
    ''' Both counters start at 1 in the constructor, not 0.
    ''' </summary>
    Public Property pintControlIDCnt() As Integer
    Public Property pintControlCopyCnt() As Integer

    ''' <summary>保存用テーブル名</summary>
    Public Property pstrTableName() As String = "ADV_FORM_EDITOR"

    ''' <summary>レイアウト</summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pobjBlockLayout() As clsAdvBlockLayout

    Private _pintDetailRowCnt As Integer

    ''' <summary>
    ''' Key counters also start at 1 in the constructor; pblnTemporary starts False.
    ''' </summary>
    Public Property pintBlockKeyCount() As Integer
    Public Property pintCtrlKeyCount() As Integer
    Public Property pblnTemporary() As Boolean

    ''' <summary>文書添付ファイル入力制限取得項目</summary>
    Public Property pstrDocAttachRW() As String
    ''' <summary>文書添付ファイル複数選択可否</summary>
    Public Property pblnDocAttachDragDrop() As Boolean
    ''' <summary>表紙リンク使用</summary>
    Public Property pintVFLink() As Integer
    ''' <summary>表紙リンク使用項目</summary>
    Public Property pstrVFRW() As String

    ''' <summary>フォームバージョン</summary>
    Public Property pstrVersion() As String


    ''' <summary>
    ''' Backing field for pblnPdfOutput; the property only reads and writes it.
    ''' </summary>
    Private _pblnPdfOutPut As Boolean
    ''' <summary>PDF作成条件：変更PDFを作成(PDF出力機能)</summary>
    Public Property pblnPdfOutput() As Boolean
        Get
            Return _pblnPdfOutPut
        End Get
        Set(ByVal value As Boolean)
            _pblnPdfOutPut = value
        End Set
    End Property

    ''' <summary>PDF作成条件：最終承認まで進んだ時のみ作成(PDF出力機能)</summary>
    Public Property pblnPdfLastAppr() As Boolean

    ''' <summary>PDF作成条件：承認(審査)ステージ(PDF出力機能)</summary>
    Public Property pshtPdfStage() As Short

    ''' <summary>PDF作成条件：ステージ名(PDF出力機能)</summary>
    Public Property pstrPdfStageName() As String

    '2012/06/26 障害（アドバンスドフォーム）対応 START
    ''' <summary>Adobe、frm、ovwファイル作成処理中表示(0:初期状態　1:表示)</summary>
    Public Property pintCurrentTableIndex() As Integer = 1

    '2013/11/29 AF対応 START
    ''' <summary>PDF登録可否</summary>
    Public Property pblnDMRegisterPDF() As Boolean = False
    ''' <summary>起票済み画面登録方式</summary>
    Public Property pshtDMDisplayForm() As Short = 0
    ''' <summary>承認済み画面登録方式</summary>
    Public Property pshtDMDisplayPDF() As Short = 0
    ''' <summary>フォルダID</summary>
    Public Property pintDMFolderId() As Integer = 0
    ''' <summary>フォルダ名</summary>
    Public Property pstrDMFolderName() As String
    '2013/11/29 AF対応 END
#End Region

#Region "フォーム情報クリア"
    ''' <summary>
    ''' フォームのDeepCopy
    ''' </summary>
    ''' <returns>フォーム</returns>
    ''' <remarks>2008/02/04, 新規作成</remarks>
    Public Function Clone() As clsForm
        Dim mms As MemoryStream
        Dim wobjCSerializer As New clsSerializer
        ' Serializing the whole form and reading it back yields a separate object graph. Changes
        ' to the copy therefore do not reach the live form, which is what Undo and Redo need to
        ' keep their snapshots apart.
        mms = clsSerializer.SerializeForm(Me)
        Return clsSerializer.DeSerializeForm(mms)
    End Function

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New()
        'プロパティ初期化

        pstrName = "新規フォーム"
        '印刷可能
        pblnPrintPage = False
        '署名設定可能
        pblnSaveLoad = False
        '宛先設定可能
        pshtSeal = 2
        '添付ファイル
        pblnAttach = False
        '文書添付
        pblnDocAttach = False
        'タイトル
        pstrSetTitle = "なし（フォーム名）"
        'AF担当者
        pstrSetUserList1 = "なし"
        'AF課長
        pstrSetUserList2 = "なし"
        'AF部長
        pstrSetUserList3 = "なし"
        ' The form starts with no blocks; GetControls treats a Nothing block array as a form
        ' without controls.
        pobjBlock = Nothing
        ' The control, copy and key counters all begin at 1, so a new form's first numbers start
        ' from 1.
        pintControlIDCnt = 1
        pintControlCopyCnt = 1 '追加 2011/02/23
        pintBlockKeyCount = 1
        pintCtrlKeyCount = 1
        pblnTemporary = False  '追加 20110604
        pstrDocAttachRW = ""   '追加 20110606
        pblnDocAttachDragDrop = False '追加 20110606
        pintVFLink = 0         '追加 20111106
        pstrVFRW = ""          '追加 20111106

        'PDF作成条件初期化
        pblnPdfOutput = False
        ' PDF creation is off by default, with stage 0 and an empty stage name.
        pblnPdfLastAppr = False
        pshtPdfStage = 0
        pstrPdfStageName = ""

    End Sub
#End Region

    ''' <summary>
    ''' 編集領域に存在するフォームコントロールすべてを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetControls(ByVal vblnGetDMAttribute As Boolean) As clsControl()

        ' Controls are gathered into a growable list first and turned into an array at the end.
        Dim paobjControls As New List(Of clsControl)

        ' Both a missing block array and Nothing entries inside it are skipped rather than raising
        ' an error.
        If Me.pobjBlock IsNot Nothing Then
            For Each objBlock As AdvFormEditor.Entity.Block.clsBlockCtrl In Me.pobjBlock
                If Not objBlock Is Nothing Then
                    ' Only DetailBlock and MultiLineBlock contribute controls; blocks of any other
                    ' type are ignored.
                    Select Case objBlock.penumBlockType
                        Case clsDefinition.enumBlockType.DetailBlock, clsDefinition.enumBlockType.MultiLineBlock
                            Dim paobjCtrls As AdvFormEditor.Entity.Control.clsControl() = objBlock.GetControls()

                            ' A block may return Nothing from GetControls; that block then adds
                            ' nothing.
                            If paobjCtrls IsNot Nothing Then
                                paobjControls.AddRange(paobjCtrls)
                            End If
                    End Select
                End If
            Next
        End If

        '添付情報
        If vblnGetDMAttribute = True Then
            ' Document-attribute controls are appended after all block controls, so they always
            ' come last in the result.
            paobjControls.AddRange(Entity.Control.clsCtrlDMAttribute.CreateGetDMObject())
        End If

        ' The result is never Nothing: with no blocks and the flag False it is an empty array. For
        ' example, two detail blocks holding 3 and 2 controls give 5 entries in block order.
        Return paobjControls.ToArray
    End Function
End Class
End Namespace
