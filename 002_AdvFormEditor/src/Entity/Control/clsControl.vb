' Wraps one form control object (pobjCtrl) with its placement in the form and its mapping to a
' database table and column. The kind of control is found by comparing the runtime type name of
' pobjCtrl with the known control classes. That kind decides the HTML id prefix, the default
' column size, the block type and the column name prefix. The parent block and parent item are
' looked up through the shared pobjAdvForm on first access and cached until mResetMemory clears
' them. SetColumnID picks column names by testing candidates with CheckDBName; the column type and
' size values are filled lazily by mSetDBTableColumnInfo and reset by mClearDBTableColumnInfo.
Option Explicit On


Imports System.Xml.Serialization
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Line
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Logic.FormCtrl
Imports AdvFormEditor.Logic.FormCommon

Namespace Entity.Control

    <System.Serializable()> _
    Partial Public Class clsControl

#Region " Public Variables. "

        ''' <summary>
        ''' 項目キー
        ''' </summary>
        ''' <remarks></remarks>
        Private _pstrCtrlKeyID As String

        ''' <summary>
        ''' コントロール名称
        ''' </summary>
        ''' <remarks></remarks>
        Private _pstrName As String

        ''' <summary>
        ''' 貼付開始失敗ブロック
        ''' </summary>
        ''' <remarks></remarks>
        Private _pobjParentBlock As clsBlockCtrl = Nothing

        ''' <summary>
        ''' 貼付開始失敗アイテム
        ''' </summary>
        ''' <remarks></remarks>
        Private _pobjParentItem As clsItemBase = Nothing

        ''' <summary>
        ''' 対象カラムのデータ型。View処理に使用。
        ''' </summary>
        ''' <remarks></remarks>
        Private _penumColumnTypeName As ColumnType? = Nothing

#End Region

#Region " Public Function. "

        ''' <summary>
        ''' メモリクリア処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub mResetMemory()
            ' Drops the cached parent item and parent block. The next read of pobjParentItem or
            ' pobjParentBlock then searches pobjAdvForm again, which is needed after the control
            ' has been moved or the form's blocks have changed.
            _pobjParentItem = Nothing
            _pobjParentBlock = Nothing
        End Sub

#End Region

#Region " For Layout. "

        ''' <summary>
        ''' Default indexed property, so a clsControl can be indexed directly with the four
        ''' arguments to get its screen HTML. All rendering is delegated to the wrapped control.
        ''' </summary>
        Default Public ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String, _
                                                              ByVal vblnPreview As Boolean, _
                                                              ByVal venumBlockType As enumBlockType, _
                                                              ByVal vintDetailLine As Integer?) As String
            Get
                Return Me.pobjCtrl.GetHTMLLayoutControl(vstrTab, vblnPreview, venumBlockType, vintDetailLine)
            End Get
        End Property

        ''' <summary>
        ''' Print variant of the layout HTML. It takes the same arguments as the default property
        ''' and is likewise produced entirely by pobjCtrl.
        ''' </summary>
        Public ReadOnly Property GetHTMLPrintLayoutControl(ByVal vstrTab As String, _
                                                           ByVal vblnPreview As Boolean, _
                                                           ByVal venumBlockType As enumBlockType, _
                                                           ByVal vintDetailLine As Integer?) As String
            Get
                Return Me.pobjCtrl.GetHTMLPrintLayoutControl(vstrTab, vblnPreview, venumBlockType, vintDetailLine)
            End Get
        End Property

        ''' <summary>
        ''' PDF variant of the layout HTML, also delegated unchanged to pobjCtrl.
        ''' </summary>
        Public ReadOnly Property GetHTMLPdfLayoutControl(ByVal vstrTab As String, _
                                                         ByVal vblnPreview As Boolean, _
                                                         ByVal venumBlockType As enumBlockType, _
                                                         ByVal vintDetailLine As Integer?) As String
            Get
                Return Me.pobjCtrl.GetHTMLPdfLayoutControl(vstrTab, vblnPreview, venumBlockType, vintDetailLine)
            End Get
        End Property

#End Region

#Region " For DataBase. "

        ''' <summary>
        ''' DB保存用 ユニークキー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pstrCtrlKeyID() As String
            Get
                ' A key that was set explicitly, either by the constructor or through the setter,
                ' takes priority. Otherwise only DM attribute controls get a key, taken from fixed
                ' system IDs.
                Dim vstrBaseClassName As String

                '編集されてKey{}がある場合はキーを返す
                If String.IsNullOrEmpty(Me._pstrCtrlKeyID) = False Then
                    Return Me._pstrCtrlKeyID
                End If

                ' For folder and title attributes, the key is the integer value of a save-system
                ' enum member, converted implicitly to String on return.
                vstrBaseClassName = Me.pobjCtrl.GetType.Name
                If vstrBaseClassName = GetType(clsCtrlDMAttribute).Name Then
                    Dim vobjCtrl As clsCtrlDMAttribute = Me.pobjCtrl
                    Select Case vobjCtrl.penumDMAttributeType
                        Case enumDMAttributeType.FolderType             'フォルダ
                            Return CInt(clsDefinition.enumSaveSystemID.DmAttributeMeLevel)
                        Case enumDMAttributeType.TitleType              '件名
                            Return CInt(clsDefinition.enumSaveSystemID.DmAttributeTitle)
                        Case Else                                       '何もしない
                            ' A DM attribute of any other type gets an empty key. A control of any
                            ' other class with no stored key reaches End Get and so returns
                            ' Nothing.
                            Return ""
                    End Select
                End If

            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlKeyID = Value
            End Set
        End Property
        ''' <summary>コントロールタイプ。</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property pshtType() As enumControlType
            Get
                ' Maps the concrete class of pobjCtrl to its enumControlType by comparing type
                ' names. If no class matches, the enum's default value is returned. DetailSum,
                ' pintSize, SetHTMLControlID and SetColumnID all depend on this classification.
                Dim vstrBaseClassName As String = Me.pobjCtrl.GetType.Name
                If vstrBaseClassName = GetType(clsCtrlDummy).Name Then
                    Return enumControlType.DummyControl
                ElseIf vstrBaseClassName = GetType(clsCtrlTextBox).Name Then
                    Return enumControlType.TextBoxControl
                ElseIf vstrBaseClassName = GetType(clsCtrlTextArea).Name Then
                    Return enumControlType.TextAreaControl
                ElseIf vstrBaseClassName = GetType(clsCtrlDrop).Name Then
                    Return enumControlType.DropDownListControl
                ElseIf vstrBaseClassName = GetType(clsCtrlDate).Name Then
                    Return enumControlType.DateControl
                ElseIf vstrBaseClassName = GetType(clsCtrlCheck).Name Then
                    Return enumControlType.CheckBoxControl
                ElseIf vstrBaseClassName = GetType(clsCtrlRadioGroup).Name Then
                    Return enumControlType.RadioButtonControl
                ElseIf vstrBaseClassName = GetType(clsCtrlCalc).Name Then
                    Return enumControlType.CalcControl
                ElseIf vstrBaseClassName = GetType(clsCtrlLabel).Name Then
                    Return enumControlType.LabelControl
                ElseIf vstrBaseClassName = GetType(clsCtrlJobNo).Name Then
                    Return enumControlType.JobNoControl
                ElseIf vstrBaseClassName = GetType(clsCtrlRouteFinder).Name Then
                    Return enumControlType.RouteControl
                ElseIf vstrBaseClassName = GetType(clsCtrlMasterRefer).Name Then
                    Return enumControlType.MasterReferControl
                ElseIf vstrBaseClassName = GetType(clsCtrlDetailTally).Name Then
                    Return enumControlType.DetailSum
                ElseIf vstrBaseClassName = GetType(clsCtrlDetailCalc).Name Then
                    Return enumControlType.DetailCalc
                ElseIf vstrBaseClassName = GetType(clsCtrlDMAttribute).Name Then
                    Return enumControlType.DMAttribute
                ElseIf vstrBaseClassName = GetType(clsCtrlReference).Name Then
                    Return enumControlType.ReferenceControl
                End If
            End Get

        End Property
        ''' <summary>コントロール</summary>
        ''' <remarks></remarks>
        Public Property pobjCtrl() As clsCtrlBase
        ''' <summary>コントロールを持っているブロック情報を返却。</summary>
        ''' <remarks></remarks>
        <XmlIgnore()> _
        Public Property pobjParentBlock() As clsBlockCtrl
            Get
                ' Lazy lookup: the first read searches all blocks of the shared pobjAdvForm for
                ' the block that holds this control and caches the result. A value assigned
                ' through the setter is returned as is.
                If Me._pobjParentBlock Is Nothing Then
                    Me._pobjParentBlock = clsBlockCtrl.GetParentBlock(pobjAdvForm.pobjBlock, Me)
                End If
                Return Me._pobjParentBlock
            End Get
            Set(ByVal Value As clsBlockCtrl)
                Me._pobjParentBlock = Value
            End Set
        End Property

        ''' <summary>コントロールを持っているアイテム情報を返却。</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property pobjParentItem(Optional ByVal vobjBlock() As clsBlockCtrl = Nothing) As clsItemBase
            Get
                Dim vobjBlockTarget() As clsBlockCtrl

                ' The parent item is resolved only once. The block array passed on that first
                ' call, or pobjAdvForm's blocks when none is passed, decides the cached result.
                ' Later calls ignore their argument until mResetMemory clears the cache.
                If Me._pobjParentItem Is Nothing Then
                    '2014/08/05 リンク用 コントロール複数指定対応 start
                    vobjBlockTarget = CType(IIf(vobjBlock Is Nothing, pobjAdvForm.pobjBlock, vobjBlock), clsBlockCtrl())
                    '2014/08/05 リンク用 コントロール複数指定対応 end
                    Me._pobjParentItem = clsItemBase.GetParentItem(vobjBlockTarget, Me)
                End If
                Return Me._pobjParentItem
            End Get
        End Property

#Region " For Html.Layout. "

        ''' <summary>
        ''' ラベルコントロール取得。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property pobjLabelControl() As clsControl
            Get
                ' Returns the entry at index 1 of the parent item's control collection, and only
                ' when that item holds more than one control; otherwise Nothing. The parent item
                ' must be resolvable, because its control collection is read without a null check.
                Dim vobjParentItem As clsItemBase = Me.pobjParentItem()
                If vobjParentItem.pobjControl.Count > 1 Then
                    Return vobjParentItem.pobjControl(1)
                Else
                    Return Nothing
                End If
            End Get
        End Property

#End Region

        ''' <summary>デザイン上の立ち位置</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property penumBlockType() As enumBlockType
            Get
                ' DM attribute controls are always reported as multi-line without looking up a
                ' parent block. Every other control takes the block type of its parent block, so
                ' that block must be found in pobjAdvForm.
                Dim vstrBaseClassName As String = Me.pobjCtrl.GetType.Name
                If vstrBaseClassName = GetType(clsCtrlDMAttribute).Name Then
                    Return enumBlockType.MultiLineBlock
                Else
                    Return Me.pobjParentBlock.penumBlockType
                End If
            End Get
        End Property
        ''' <summary>
        ''' DBのテーブル名称
        ''' </summary>
        ''' <param name="vobjForm"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property pstrDBTableName(Optional ByVal vobjForm As clsForm = Nothing) As String
            Get
                '2014/11/19 データ集計機能追加 start

                If Me.pshtType = enumControlType.DetailSum Then
                    ' Detail-sum controls store their data in the form's own table, taken from the
                    ' form passed in or, if none is given, from the shared pobjAdvForm.
                    If vobjForm Is Nothing Then
                        Return pobjAdvForm.pstrTableName
                    Else
                        Return vobjForm.pstrTableName
                    End If
                Else

                    '2014/11/19 データ集計機能追加 end

                    Select Case Me.penumBlockType
                        ' Other controls use the table of their block. A multi-line block may
                        ' resolve its table against the given form, while a detail block always
                        ' uses its own table. Any other block type has no table and returns an
                        ' empty string.
                        Case enumBlockType.MultiLineBlock
                            Return CType(Me.pobjParentBlock.pobjBlock, clsBlockMultiLine).pstrTableName(vobjForm)
                        Case enumBlockType.DetailBlock
                            Return CType(Me.pobjParentBlock.pobjBlock, clsBlockDetail).pstrTableName()
                        Case Else
                            Return ""
                    End Select

                End If

            End Get

        End Property
        ''' <summary>
        ''' DBのカラム名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property pstrDBColumnName() As String
            Get
                Return Me._pstrDBColumnName
            End Get
            Set(ByVal Value As String)
                Me._pstrDBColumnName = Value
            End Set
        End Property
        Private _pstrDBColumnName As String

        ''' <summary>
        ''' Second database column. Only master-reference controls fill it with a real name, which
        ''' holds the hidden value; for every other kind SetColumnID leaves it as Nothing.
        ''' </summary>
        Public Property pstrDBSubColumnName() As String
            Get
                Return Me._pstrDBSubColumnName
            End Get
            Set(ByVal Value As String)
                Me._pstrDBSubColumnName = Value
            End Set
        End Property
        Private _pstrDBSubColumnName As String

        ''' <summary>コントロールのサイズを返却。</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property pintSize() As Integer
            Get
                ' Default column width per control kind. Text controls use their max length; job
                ' numbers ask their numbering setting; fixed widths apply to lists, dates, checks,
                ' radios, calculations, routes, tallies and references. Labels, dummies and
                ' unmatched kinds such as DM attributes give 0.
                Dim vstrBaseClassName As String = Me.pobjCtrl.GetType.Name
                If vstrBaseClassName = GetType(clsCtrlDummy).Name Then
                    Return 0
                ElseIf vstrBaseClassName = GetType(clsCtrlTextBox).Name Then
                    Return CType(Me.pobjCtrl, clsCtrlTextBox).pintMaxLength
                ElseIf vstrBaseClassName = GetType(clsCtrlTextArea).Name Then
                    Return CType(Me.pobjCtrl, clsCtrlTextArea).pintMaxLength
                ElseIf vstrBaseClassName = GetType(clsCtrlDrop).Name Then
                    Return 50
                ElseIf vstrBaseClassName = GetType(clsCtrlDate).Name Then
                    Return 10
                ElseIf vstrBaseClassName = GetType(clsCtrlCheck).Name Then
                    Return 50
                ElseIf vstrBaseClassName = GetType(clsCtrlRadioGroup).Name Then
                    Return 50
                ElseIf vstrBaseClassName = GetType(clsCtrlCalc).Name Then
                    Return 13
                ElseIf vstrBaseClassName = GetType(clsCtrlLabel).Name Then
                    Return 0
                ElseIf vstrBaseClassName = GetType(clsCtrlJobNo).Name Then
                    Dim vobjJobNoControl As clsCtrlJobNo = CType(Me.pobjCtrl, clsCtrlJobNo)
                    Return vobjJobNoControl.pobjJobNoSetting.GetColumnSize
                ElseIf vstrBaseClassName = GetType(clsCtrlRouteFinder).Name Then
                    Return 13
                ElseIf vstrBaseClassName = GetType(clsCtrlMasterRefer).Name Then
                    Dim vobjMasterRefer As clsCtrlMasterRefer = CType(Me.pobjCtrl, clsCtrlMasterRefer)
                    ' A master reference stores both the displayed and the hidden value, so its
                    ' width is the sum of the two. For example, display 20 plus hidden 10 gives
                    ' 30.
                    Return vobjMasterRefer.pintDisplayMaxLength + vobjMasterRefer.pintHiddenMaxLength
                ElseIf vstrBaseClassName = GetType(clsCtrlDetailTally).Name Then
                    Return 12
                ElseIf vstrBaseClassName = GetType(clsCtrlDetailCalc).Name Then
                    Return 13
                    '2015/01/13   明細の参考項目追加対応   start
                ElseIf vstrBaseClassName = GetType(clsCtrlReference).Name Then
                    Return 100
                    '2015/01/13   明細の参考項目追加対応   END
                End If
            End Get
        End Property

#Region " Clone. "
        ''' <summary>
        ''' Controlをクローン化
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As clsControl
            ' Builds a copy by serializing this control into a memory stream and deserializing a
            ' new clsControl from it. The result is a separate instance, not a reference to this
            ' one.
            Dim vobjMemoryStream As System.IO.MemoryStream
            vobjMemoryStream = clsSerializer.SerializeObject(Me)
            Return clsSerializer.DeSerializeObject(Of clsControl)(vobjMemoryStream)
        End Function
#End Region

#End Region

#Region " Public Constructor. "

        ''' <summary>Constructor.</summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The type code selects both the initial name and the concrete control class. Codes 0 to
        ''' 13 and 15 create a control; any other code leaves pobjCtrl unset. The shared pobjAdvForm
        ''' must exist, because its copy counter and key counter may be read and advanced here.
        ''' </summary>
        Public Sub New(ByVal vshtType As Int16, Optional ByVal vstrLabelName As String = "")
            Dim vobjFormControls As clsAdvFormControl  'フォームコントローラー
            Dim vblnNameExists As Boolean '..ラベル名重複フラグ

            'フォームコントローラーインスタンス化
            vobjFormControls = New clsAdvFormControl

            'ラベル名重複フラグ
            vblnNameExists = False

            '❖ コントロールのタイトル
            If vstrLabelName = "" And vshtType <> 0 Then

                '名前セット
                If vobjFormControls.GetLineTitle() IsNot Nothing Then

                    'タイトルの置換
                    Dim vstrLineTitle As String = vobjFormControls.GetLineTitle.Replace("|", "")

                    ' The line title, with "|" characters removed, is cut by mLeftB so that a
                    ' suffix number still fits in 20. For example, if GetLineCtrlLength is 12, the
                    ' suffix is 10, which has two digits, so the title is limited to 18 and the
                    ' name becomes title_10.
                    vstrLineTitle = mLeftB(vstrLineTitle, 20 - (vobjFormControls.GetLineCtrlLength - 2).ToString.Length)
                    ' A detail calculation uses GetLineCtrlLength − 1 as its suffix, one more than
                    ' the other kinds. With a length of 12, it would get title_11 instead of
                    ' title_10.
                    If vshtType = enumControlType.DetailCalc Then
                        Me._pstrName = vstrLineTitle & "_" & (vobjFormControls.GetLineCtrlLength - 1).ToString
                    Else
                        Me._pstrName = vstrLineTitle & "_" & (vobjFormControls.GetLineCtrlLength - 2).ToString
                    End If

                End If

                ' Keeps changing the name until clsMethod.CheckCtrlTitle accepts it. Each rejected
                ' name is replaced with a copy name numbered from pobjAdvForm's copy counter, and
                ' the counter is advanced so the next attempt uses a different number.
                Do Until vblnNameExists = True
                    If clsMethod.CheckCtrlTitle(Me._pstrName) = False Then
                        ' If no line title was available, the name is still Nothing at this point,
                        ' and the name check alone decides whether a copy name is used.
                        Me._pstrName = "コピー" & pobjAdvForm.pintControlCopyCnt.ToString
                        pobjAdvForm.pintControlCopyCnt = pobjAdvForm.pintControlCopyCnt + 1
                    Else
                        vblnNameExists = True
                    End If
                Loop

            ElseIf vshtType = 0 Then

                Me._pstrName = "Dummy"

            Else
                Me._pstrName = vstrLabelName
            End If

            '❖ コントロール作成
            Select Case vshtType
                ' Most control classes receive the chosen name in their constructor. The tally for
                ' code 13 is created without one, and the dummy for code 0 has only the fixed name
                ' Dummy.
                Case 0
                    Me._pobjCtrl = New clsCtrlDummy              'ダミー
                Case 1
                    Me._pobjCtrl = New clsCtrlTextBox(Me._pstrName)         '一行テキスト
                Case 2
                    Me._pobjCtrl = New clsCtrlTextArea(Me._pstrName)        '複数行テキスト
                Case 3
                    Me._pobjCtrl = New clsCtrlDrop(Me._pstrName)            'ドロップダウンリスト
                Case 4
                    Me._pobjCtrl = New clsCtrlDate(Me._pstrName)            '日付
                Case 5
                    Me._pobjCtrl = New clsCtrlCheck(Me._pstrName)           'チェックボックス
                Case 6
                    Me._pobjCtrl = New clsCtrlRadioGroup(Me._pstrName)        'ラジオボタン
                Case 7
                    Me._pobjCtrl = New clsCtrlCalc(Me._pstrName)            '計算機能
                Case 8
                    Me._pobjCtrl = New clsCtrlLabel(Me._pstrName)           'ラベル
                Case 9
                    Me._pobjCtrl = New clsCtrlJobNo(Me._pstrName)           '採番
                Case 10
                    Me._pobjCtrl = New clsCtrlRouteFinder(Me._pstrName)           '経路
                Case 11
                    Me._pobjCtrl = New clsCtrlMasterRefer(Me._pstrName)           'マスター参照
                ' Codes 13 and 12 appear out of numeric order here. The code-to-class mapping must
                ' stay consistent with the numbering in enumControlType used elsewhere, such as
                ' the DetailCalc check above.
                Case 13
                    Me._pobjCtrl = New clsCtrlDetailTally()                   '明細合計
                Case 12
                    Me._pobjCtrl = New clsCtrlDetailCalc(Me._pstrName)        '明細計算
                Case 15
                    Me._pobjCtrl = New clsCtrlReference(Me._pstrName)        '参考項目

            End Select

            ' Every non-dummy control takes the next number from the form-wide key counter as its
            ' key, so keys increase in creation order. Dummies get no key and leave the counter
            ' unchanged.
            If vshtType <> 0 Then
                '項目キー作成
                Me._pstrCtrlKeyID = pobjAdvForm.pintCtrlKeyCount.ToString
                '項目キー連番インクリメント
                pobjAdvForm.pintCtrlKeyCount = pobjAdvForm.pintCtrlKeyCount + 1
            End If

        End Sub

#End Region

#Region " ID. "

        ''' <summary>
        ''' Sets the wrapped control's HTML id as a kind prefix, plus "Col" inside a detail block,
        ''' plus the index padded to at least three digits. For example, a text box in a detail
        ''' block with index 7 gets txtCol007, and index 1234 keeps all four digits.
        ''' </summary>
        Public Sub SetHTMLControlID(ByVal vintIndex As Integer)
            Dim vstrBaseClassName As String = Me.pobjCtrl.GetType.Name
            If vstrBaseClassName = GetType(clsCtrlDummy).Name Then
                ' A dummy gets no prefix, so its id is just the optional "Col" and the number.
                ' Controls matching none of the branches, such as DM attributes, keep their
                ' current id.
                Me.pobjCtrl.pstrID = IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlTextBox).Name Then
                Me.pobjCtrl.pstrID = "txt" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlTextArea).Name Then
                Me.pobjCtrl.pstrID = "tar" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlDrop).Name Then
                Me.pobjCtrl.pstrID = "ddl" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlDate).Name Then
                Me.pobjCtrl.pstrID = "date" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlCheck).Name Then
                Me.pobjCtrl.pstrID = "chk" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlRadioGroup).Name Then
                Me.pobjCtrl.pstrID = "rdo" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlCalc).Name Then
                Me.pobjCtrl.pstrID = "calc" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlLabel).Name Then
                Me.pobjCtrl.pstrID = "tdLabel" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlJobNo).Name Then
                Me.pobjCtrl.pstrID = "apl" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlRouteFinder).Name Then
                Me.pobjCtrl.pstrID = "rut" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlMasterRefer).Name Then
                Me.pobjCtrl.pstrID = "mst" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlReference).Name Then
                Me.pobjCtrl.pstrID = "ref" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlDetailTally).Name Then
                ' A detail-sum id never gets "Col" and does not consult the block type, so tally
                ' ids stay in the form tal007 wherever the control sits.
                Me.pobjCtrl.pstrID = "tal" & String.Format("{0:000}", vintIndex)

            ElseIf vstrBaseClassName = GetType(clsCtrlDetailCalc).Name Then
                Me.pobjCtrl.pstrID = "dcal" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", vintIndex)

            End If
        End Sub
#End Region

#Region " DB. "

        ''' <summary>
        ''' DB_Fieldの設定
        ''' </summary>
        ''' <param name="rintIndex"></param>
        ''' <remarks></remarks>
        Public Sub SetColumnID(ByRef rintIndex As Integer)
            ' Chooses free database column names for this control. The ByRef index is the first
            ' number to try, and it is left at the number finally used, so the caller can continue
            ' numbering from there.
            Dim vstrBaseClassName As String
            Dim vblnAlredyExistsColumnName As Boolean = False
            Dim vstrDBColName As String = Nothing
            Dim vstrDBSubColName As String = Nothing

            vstrBaseClassName = Me.pobjCtrl.GetType.Name
            ' Names that are already set are kept, so calling this again is harmless. A master
            ' reference skips the work only when both its main and sub columns are set; every
            ' other kind needs only the main column.
            If vstrBaseClassName = GetType(clsCtrlMasterRefer).Name Then

                'マスター参照の場合、既に両カラムが設定されている場合、処理を抜ける
                If Not String.IsNullOrEmpty(Me.pstrDBColumnName) And Not String.IsNullOrEmpty(Me.pstrDBSubColumnName) Then
                    Exit Sub
                End If

            Else

                'マスター参照以外は主カラムだけ存在すればいいので設定されているとき処理を抜ける
                If Not String.IsNullOrEmpty(Me.pstrDBColumnName) Then
                    Exit Sub
                End If

            End If

            ' Candidate names use the same prefixes and "Col" rule as the HTML ids. Only master
            ' references also produce a sub column, named mstHdn with the same number, such as
            ' mst005 and mstHdn005.
            Do
                vstrBaseClassName = Me.pobjCtrl.GetType.Name
                If vstrBaseClassName = GetType(clsCtrlDummy).Name Then
                    vstrDBColName = IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlTextBox).Name Then
                    vstrDBColName = "txt" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlTextArea).Name Then
                    vstrDBColName = "tar" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlDrop).Name Then
                    vstrDBColName = "ddl" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlDate).Name Then
                    vstrDBColName = "date" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlCheck).Name Then
                    vstrDBColName = "chk" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlRadioGroup).Name Then
                    vstrDBColName = "rdo" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlCalc).Name Then
                    vstrDBColName = "calc" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlLabel).Name Then
                    vstrDBColName = "tdLabel" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlJobNo).Name Then
                    vstrDBColName = "apl" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlRouteFinder).Name Then
                    vstrDBColName = "rut" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlMasterRefer).Name Then
                    vstrDBColName = "mst" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = "mstHdn" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)

                ElseIf vstrBaseClassName = GetType(clsCtrlReference).Name Then
                    vstrDBColName = "ref" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                ElseIf vstrBaseClassName = GetType(clsCtrlDetailTally).Name Then
                    ' Tally columns never get "Col" and do not depend on the block type.
                    vstrDBColName = "tal" & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing
                ElseIf vstrBaseClassName = GetType(clsCtrlDetailCalc).Name Then
                    vstrDBColName = "dcal" & IIf(Me.penumBlockType = enumBlockType.DetailBlock, "Col", "") & String.Format("{0:000}", rintIndex)
                    vstrDBSubColName = Nothing

                End If

                'DBカラム存在チェック
                vblnAlredyExistsColumnName = Me.CheckDBName(Me.pstrDBTableName, vstrDBColName, vstrDBSubColName)
                ' CheckDBName returns True when the candidate is free, which ends the loop. A
                ' collision moves to the next number. For example, if txt005 is already used in
                ' the same table, the next try is txt006.
                If vblnAlredyExistsColumnName = False Then
                    rintIndex = rintIndex + 1
                End If

            Loop Until vblnAlredyExistsColumnName = True

            ' Only empty slots are filled. A master reference that already had a main column keeps
            ' it and takes only the newly found sub name, whose number may then differ from the
            ' main one.
            If String.IsNullOrEmpty(Me.pstrDBColumnName) Then
                Me.pstrDBColumnName = vstrDBColName
            End If

            If String.IsNullOrEmpty(Me.pstrDBSubColumnName) Then
                Me.pstrDBSubColumnName = vstrDBSubColName
            End If

        End Sub
        ''' <summary>
        ''' DBカラムチェック
        ''' </summary>
        ''' <param name="vstrDBTableName">DBテーブル名称</param>
        ''' <param name="vstrColumnName">カラム名</param>
        ''' <param name="vstrSubColumnName">サブカラム名(MasterReferのみのカラム)</param>
        ''' <returns>True:重複していない, False:重複している</returns>
        ''' <remarks></remarks>
        Public Function CheckDBName(ByVal vstrDBTableName As String, ByVal vstrColumnName As String, Optional ByVal vstrSubColumnName As String = Nothing) As Boolean
            ' Returns True when no control in the shared form, other than labels and dummies being
            ' included as returned by GetControls(False), already uses either name in the given
            ' table. False means at least one clash.
            Dim vobjTargetControls As IEnumerable(Of clsControl)

            ' Only controls whose computed table name equals the target are considered, so the
            ' same column name can be reused in different tables. This controls table name is
            ' worked out for each control in the form during the check.
            vobjTargetControls = pobjAdvForm.GetControls(False).Where( _
                Function(p As clsControl) _
                    p.pstrDBTableName() = vstrDBTableName)

            ' Without a sub name, the candidate is compared against both columns of every control
            ' in the table. With a sub name, both candidates are compared against both columns, so
            ' a master reference's hidden column cannot clash with any column either.
            If String.IsNullOrEmpty(vstrSubColumnName) = True Then

                'サブカラムが未設定
                vobjTargetControls = vobjTargetControls.Where( _
                    Function(p As clsControl) _
                        p.pstrDBColumnName() = vstrColumnName _
                        Or p.pstrDBSubColumnName() = vstrColumnName)

            Else

                'サブカラムが存在している時点でマスター参照
                vobjTargetControls = vobjTargetControls.Where( _
                    Function(p As clsControl) _
                        p.pstrDBColumnName() = vstrColumnName _
                        Or p.pstrDBSubColumnName() = vstrColumnName _
                        Or p.pstrDBColumnName() = vstrSubColumnName _
                        Or p.pstrDBSubColumnName() = vstrSubColumnName)

            End If

            '既に存在しているコントロールあり。
            If vobjTargetControls.Count > 0 Then Return False

            ' No matching control was found, so the names are free to use.
            Return True
        End Function

        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public ReadOnly Property pstrColumnTypeName As String
            Get
                ' The first read fills all cached column values from the controls defaults.
                ' Because mSetDBTableColumnInfo overwrites the type, size, sub type and sub size
                ' together, any values set earlier through the setters are replaced as well.
                If Me._penumColumnTypeName Is Nothing Then
                    Call mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If
                Return Me._penumColumnTypeName.ToString
            End Get
        End Property
        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public Property penumColumnTypeName() As ColumnType
            Get
                ' A missing value, or the enums zero value, is treated as unset and triggers a
                ' refill from the controls defaults.
                If Me._penumColumnTypeName Is Nothing Then
                    Call mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                ' Assigning Nothing to this non-nullable property stores the enums zero value
                ' rather than a null. This check is what lets mClearDBTableColumnInfo force a
                ' later recalculation.
                If Me._penumColumnTypeName = 0 Then
                    Call mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                Return Me._penumColumnTypeName
            End Get
            Set(ByVal value As ColumnType)
                ' The value is stored as a nullable, so once it is non-zero it is returned without
                ' recalculation.
                Me._penumColumnTypeName = value
            End Set
        End Property

        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public ReadOnly Property pstrColumnSize() As String
            Get
                ' A size is shown only for varchar columns. For every other type the text is
                ' empty, even when a numeric size is cached.
                If Me._pintColumnSize Is Nothing Then
                    Call Me.mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                ' Reading penumColumnTypeName here may itself trigger a refill if the type was
                ' reset to zero.
                If Me.penumColumnTypeName = ColumnType.varcharType Then
                    Return Me._pintColumnSize.ToString
                Else
                    Return ""
                End If

            End Get

        End Property

        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public Property pintColumnSize() As Integer?
            Get
                If Me._pintColumnSize Is Nothing Then
                    Call Me.mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                Return Me._pintColumnSize

            End Get
            Set(ByVal value As Integer?)
                Me._pintColumnSize = value
            End Set
        End Property
        Private _pintColumnSize As Integer?

        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public ReadOnly Property pstrSubColumnTypeName() As String
            Get
                ' Shares the same lazy fill as the main column values; a missing sub type triggers
                ' a recalculation of all four cached values.
                If Me._penumSubColumnTypeName Is Nothing Then
                    Call Me.mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                Return Me._penumSubColumnTypeName.ToString
            End Get
        End Property
        ''' <summary>対象サブカラムのデータ型。View処理に使用。</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public Property penumSubColumnTypeName() As ColumnType
            Get
                If Me._penumSubColumnTypeName Is Nothing Then
                    Call Me.mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                Return Me._penumSubColumnTypeName
            End Get
            Set(ByVal value As ColumnType)
                Me._penumSubColumnTypeName = value
            End Set
        End Property
        Private _penumSubColumnTypeName As ColumnType?

        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public ReadOnly Property pstrSubColumnSize() As String
            Get
                ' As with the main column, the sub size is shown only when the sub type is
                ' varchar, which is the default for a recalculated sub column.
                If Me._pintSubColumnSize Is Nothing Then
                    Call Me.mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                If Me.penumSubColumnTypeName = ColumnType.varcharType Then
                    Return Me._pintSubColumnSize.ToString
                Else
                    Return ""
                End If

            End Get

        End Property

        ''' <summary>対象カラムのデータ型。View処理に使用。</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlIgnore()> 
        Public Property pintSubColumnSize() As Nullable(Of Integer)
            Get
                If Me._pintSubColumnSize Is Nothing Then
                    Call Me.mSetDBTableColumnInfo(Nothing, Nothing, Nothing, -1)
                End If

                Return Me._pintSubColumnSize
            End Get
            Set(ByVal value As Integer?)
                Me._pintSubColumnSize = value
            End Set
        End Property
        Private _pintSubColumnSize As Integer?

        ''' <summary>
        ''' <para>コントロールのDBカラムのタイプを返却。</para>
        ''' <para>Memo(OK)：ここで定義される文字列はaspxファイルによって使用される可能性がある為、</para>
        ''' <para>列挙体から判断せず、基底クラスから判断する。</para>
        ''' </summary>
        ''' <remarks></remarks>
        Public Function mGetHTMLControlTypeName() As String
            ' pshtType is converted to its numeric text, parsed and cast back, so the same enum
            ' value reaches mGetControlTypeName. The name therefore follows the concrete class of
            ' pobjCtrl through pshtType.
            Return mGetControlTypeName(CType(Integer.Parse(CStr(Me.pshtType)), enumControlType))
        End Function

#End Region

#Region " Column Info. "

        ''' <summary>
        ''' 対象カラム・サブカラムのデータ型とサイズを保持します。Nothing（サイズは -1）を渡した項目は
        ''' コントロールの設定から求めます：データ型はコントロールの列型、サイズは pintSize、
        ''' サブカラム（マスタ参照の隠し項目）は文字型で、サイズは隠し項目の最大長です。
        ''' </summary>
        Public Sub mSetDBTableColumnInfo(ByVal venumColumnType As ColumnType?, ByVal venumSubColumnType As ColumnType?, ByVal vintSubColumnSize As Integer?, ByVal vintColumnSize As Integer)
            ' The If operator falls back to the controls own column type whenever the type passed
            ' in has no value.
            Me._penumColumnTypeName = If(venumColumnType, Me.pobjCtrl.penumColumnTypeName)
            ' -1 is the marker for no size given. Any other value, including 0, is stored as
            ' given.
            Me._pintColumnSize = If(vintColumnSize = -1, Me.pintSize, vintColumnSize)
            Me._penumSubColumnTypeName = If(venumSubColumnType, ColumnType.varcharType)
            ' A master reference with a hidden max length of 10 gets a sub size of 10 when none is
            ' passed; every other control kind gets 0.
            Me._pintSubColumnSize = If(vintSubColumnSize, If(TypeOf Me.pobjCtrl Is clsCtrlMasterRefer, CType(Me.pobjCtrl, clsCtrlMasterRefer).pintHiddenMaxLength, 0))
        End Sub

        ''' <summary>
        ''' Resets the cached main column type and size on every data control of a form. Later reads
        ''' then rebuild them from the current control settings. Sub column values are not reset
        ''' here.
        ''' </summary>
        Public Shared Sub mClearDBTableColumnInfo(Optional ByRef robjForm As clsForm = Nothing)
            Dim vobjControls() As clsControl
            ' Uses the form passed in, or the shared pobjAdvForm when none is given.
            Dim vobjFunc As clsForm = CType(IIf(robjForm Is Nothing, pobjAdvForm, robjForm), clsForm)

            ' Label and dummy controls are excluded before the loop and keep their cached values.
            vobjControls = clsMethod.RemoveControl(vobjFunc.GetControls(False), enumControlType.LabelControl, enumControlType.DummyControl)

            For Each vobjContreol As clsControl In vobjControls
                With vobjContreol

                    ' The type becomes the enums zero value and the size becomes null. Both values
                    ' are treated as unset by the getters, which then call mSetDBTableColumnInfo
                    ' again.
                    .penumColumnTypeName = Nothing
                    .pintColumnSize = Nothing
                End With
            Next
        End Sub


#End Region

    End Class

End Namespace
