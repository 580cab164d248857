' Defines the wrapper for one block of a form layout, plus the style settings for label blocks.
' clsBlockCtrl holds the concrete block object (pobjBlock), a key string taken from the form-wide
' counter pobjAdvForm.pintBlockKeyCount, and a name generated on first need. Its block type comes
' from the class of the wrapped object. Its Get methods flatten the block's lines into arrays of
' lines, print controls or items, and the shared GetParentBlock overloads search those arrays to
' find which detail or multi-line block holds a given control, item or line. clsStyleBlockLabel
' keeps label border, font, colour and link settings for a property grid, and converts border
' keywords to Japanese display labels. Both classes copy themselves by serializing to a memory
' stream and reading it back.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Line
Imports AdvFormEditor.Logic.FormCommon
Imports AdvFormEditor.Logic.FormControl

Namespace Entity.Block
    ''' <summary>
    ''' Wraps one clsBlockBase subclass instance. The class of that instance, not a stored field,
    ''' decides penumBlockType, so pobjBlock must be set before the type or a generated name is
    ''' read.
    ''' </summary>
    <Serializable()> _
    Public Class clsBlockCtrl
        ''' <summary>
        '''   Key（画面内で一意に発行するブロックID。ブロックの追加順）
        '''   前提：構造に変更がない限り全ブロックにおいて一意であること
        '''   　　　前回値より大きい（最終番号に1プラスしていく）
        '''   キーが更新される場合：
        '''   １：印刷対象となるコントロールのPrintNoの開始位置を更新するとき
        '''   ２：編集によって行が増減し全体の構造が変わるとき（ブロックが増減した場合）
        '''       （ブロックの分離を含む）
        ''' </summary>
        Public Property pstrBlockKeyID() As String
        ''' <summary>ブロック保持クラス名</summary>
        Private _pstrName As String
        ''' <summary>ブロック名</summary>
        Public Property pstrName(Optional ByVal vobjForm As clsForm = Nothing) As String
            Get
                ' A name is generated only when the field is empty, and it is then cached, so
                ' later reads ignore vobjForm. Assigning Nothing or an empty string makes the next
                ' read generate a name again.
                If String.IsNullOrEmpty(_pstrName) Then _pstrName = clsMethod.GetNewBlockName(penumBlockType, vobjForm)
                Return _pstrName
            End Get
            Set(ByVal value As String)
                _pstrName = value
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the raw field without generating anything, so it can return Nothing
        ''' where pstrName would create a name.
        ''' </summary>
        Public Property pstrGetName As String
            Get
                Return _pstrName
            End Get
            Set(ByVal value As String)
                _pstrName = value
            End Set
        End Property
        ''' <summary>ブロックタイトル（ブロック名）</summary>
        Default Public ReadOnly Property pstrBlockTitle(ByVal vobjForm As clsForm) As String
            Get
                ' As the default property, obj(form) reads the title, and the form is passed
                ' through so that a missing name is generated with it.
                Return pstrName(vobjForm)
            End Get
        End Property
        ''' <summary>明細ブロックの行見出し（ブロック名）</summary>
        <XmlIgnore()> Public ReadOnly Property DetailBlockHeadID As String
            Get
                ' Calls pstrName without a form, so a name generated through this path gets
                ' Nothing as its form argument.
                Return pstrName
            End Get
        End Property
        ''' <summary>
        ''' Class names are compared as strings, so a subclass of one of these four types does not
        ''' match. Any other class, such as clsBlockLine, reaches End Get without a Return and
        ''' yields the enum's default value. After the parameterless constructor pobjBlock is
        ''' Nothing, and reading this property then throws.
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property penumBlockType As clsDefinition.enumBlockType
            Get
                Dim type = Me.pobjBlock.GetType.Name
                If type = GetType(clsBlockDummy).Name Then

                    Return clsDefinition.enumBlockType.DummyBlock
                ElseIf type = GetType(clsBlockMultiLine).Name Then

                    Return clsDefinition.enumBlockType.MultiLineBlock
                ElseIf type = GetType(clsBlockDetail).Name Then

                    Return clsDefinition.enumBlockType.DetailBlock
                ElseIf type = GetType(clsBlockLabel).Name Then

                    Return clsDefinition.enumBlockType.LabelBlock
                End If
            End Get
        End Property
        ''' <summary>インスタンス化</summary>
        Public Function Clone() As clsBlockCtrl
            Dim serializer As clsSerializer = New clsSerializer
            Dim objMstream As IO.MemoryStream
            ' The copy is made by writing this block to a memory stream and reading a new instance
            ' back, so only what the serializer writes is carried into the copy.
            objMstream = AdvFormEditor.Logic.FormCommon.clsSerializer.SerializeBlock(Me)
            Return AdvFormEditor.Logic.FormCommon.clsSerializer.DeSerializeBlock(objMstream)
        End Function
        Public Property pobjBlock() As clsBlockBase
        ''' <summary>
        ''' Leaves the block, key and name unset, so callers must assign pobjBlock before reading
        ''' penumBlockType or pstrName.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal vshtType As Short, _
                       Optional ByVal vshtLine As Short = 0)
            Dim blnRet As Boolean
            Dim blnExit As Boolean = False
            Dim strCtrlName As String = ""
            blnRet = True
            ' A vshtType outside these five cases leaves pobjBlock as Nothing.
            Select Case vshtType
                Case clsDefinition.enumBlockType.DummyBlock
                    _pobjBlock = New clsBlockDummy()
                Case clsDefinition.enumBlockType.LineBlock
                    _pobjBlock = New clsBlockLine(3)
                Case clsDefinition.enumBlockType.LabelBlock
                    strCtrlName = "ラベル" & pobjAdvForm.pintControlIDCnt.ToString
                    ' The counter advances while CheckCtrlBlock returns False (the candidate name
                    ' is taken by a label block). For example, with the count at 3 and "ラベル3" already taken but "ラベル4"
                    ' free, the label is named "ラベル4".
                    Do While Not blnExit
                        blnRet = CheckCtrlBlock(strCtrlName)
                        If Not blnRet Then
                            pobjAdvForm.pintControlIDCnt = pobjAdvForm.pintControlIDCnt + 1
                            strCtrlName = "ラベル" & pobjAdvForm.pintControlIDCnt.ToString
                        Else
                            '追加成功
                            blnExit = True
                        End If
                    Loop
                    ' Once a free name is found, the counter moves one past it, so the next label
                    ' starts its search at the following number. For example, taking ラベル4 leaves
                    ' the count at 5.
                    _pstrName = strCtrlName
                    pobjAdvForm.pintControlIDCnt = pobjAdvForm.pintControlIDCnt + 1
                    ' The label block is built with the unique label name found above.
                    _pobjBlock = New clsBlockLabel(_pstrName)
                Case clsDefinition.enumBlockType.DetailBlock
                    '明細
                    _pobjBlock = New clsBlockDetail(5)
                Case clsDefinition.enumBlockType.MultiLineBlock
                    _pobjBlock = New clsBlockMultiLine(3)
            End Select
            ' Dummy blocks get no key, so their pstrBlockKeyID stays Nothing. Every other block
            ' gets the counter's current value as a string and the counter advances, so keys rise
            ' in creation order: a count of 7 gives key "7" and leaves the count at 8.
            If vshtType <> clsDefinition.enumBlockType.DummyBlock Then
                '印刷ブロックの場合はこのタイミングでキーが更新される(Formは対象外)
                _pstrBlockKeyID = pobjAdvForm.pintBlockKeyCount.ToString
                pobjAdvForm.pintBlockKeyCount = pobjAdvForm.pintBlockKeyCount + 1
            End If
            ' This runs for every type and must come after pobjBlock is assigned, because
            ' penumBlockType reads it. For a label block it replaces the ラベルn name set above as
            ' this object's name, while the clsBlockLabel keeps the name it was built with.
            _pstrName = clsMethod.GetNewBlockName(penumBlockType, Nothing)
        End Sub
        ''' <summary>
        ''' ブロック内にある印刷コントロールリストを返却します
        ''' </summary>
        Public Function GetControls() As clsControl()
            ' Controls are gathered line by line in line order, and a detail block's tally control
            ' is added last.
            Dim objDic As New List(Of clsControl)
            If Me.pobjBlock.pobjLine IsNot Nothing Then
                For Each objLineCtrlBase As clsLineCtrlBase In Me.pobjBlock.pobjLine
                    ' Nothing entries and dummy lines are skipped, and a line that returns Nothing
                    ' adds nothing. With no controls the result is an empty array, not Nothing.
                    If objLineCtrlBase Is Nothing OrElse objLineCtrlBase.penumLineType = clsDefinition.enumLineType.DummyLine Then Continue For

                    Dim objCtrls() As clsControl = objLineCtrlBase.GetControls
                    If objCtrls IsNot Nothing Then
                        objDic.AddRange(objCtrls)
                    End If
                Next
            End If
            ' The type check makes the CType to clsBlockDetail succeed. The tally is a property of
            ' the detail block rather than of a line, so it is added separately.
            If penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                Dim objDetailBlock = CType(Me.pobjBlock, clsBlockDetail)
                If objDetailBlock.pobjDetailTally IsNot Nothing Then
                    objDic.Add(objDetailBlock.pobjDetailTally)
                End If
            End If
            Return objDic.ToArray
        End Function
        ''' <summary>
        ''' ブロック内にある項目コントロールリストを返却します
        ''' </summary>
        Public Function GetItems() As clsItemBase()
            Dim objDic As New List(Of clsItemBase)
            ' Unlike GetControls, this also tolerates a wrapper with no block object. No tally is
            ' included, because only the items of lines are gathered.
            If Me.pobjBlock IsNot Nothing AndAlso Me.pobjBlock.pobjLine IsNot Nothing Then
                For Each objLineCtrlBase As clsLineCtrlBase In Me.pobjBlock.pobjLine
                    If objLineCtrlBase Is Nothing OrElse objLineCtrlBase.penumLineType = clsDefinition.enumLineType.DummyLine Then
                        Continue For
                    End If
                    Dim objItems() As clsItemBase = objLineCtrlBase.GetItems
                    If objItems IsNot Nothing Then
                        objDic.AddRange(objItems)
                    End If
                Next
            End If
            Return objDic.ToArray
        End Function
        ''' <summary>
        ''' ブロック内にある印刷コントロールを含む行コントロール.pobjLinesCtrlList
        ''' </summary>
        Public Function GetLines() As clsLineCtrlBase()
            ' objDic starts as Nothing and is filled only through mArrayAdd. If no line qualifies
            ' it stays Nothing, which is why the line overload of GetParentBlock replaces a
            ' Nothing result with an empty array.
            Dim objDic() As clsLineCtrlBase
            For Each objLineCtrlBase As clsLineCtrlBase In Me.pobjBlock.pobjLine
                If objLineCtrlBase Is Nothing OrElse objLineCtrlBase.penumLineType = clsDefinition.enumLineType.DummyLine Then Continue For
                afCommon.AdvCommonFunction.mArrayAdd(objDic, objLineCtrlBase)
            Next
            Return objDic
        End Function
        ''' <summary>
        ''' Returns the first detail or multi-line block whose controls include this exact instance,
        ''' compared by reference. Other block types and Nothing entries are skipped, and Nothing is
        ''' returned when no block matches. Each block's control array is rebuilt on every call.
        ''' </summary>
        Public Shared Function GetParentBlock(ByVal vaobjSearchBlock() As clsBlockCtrl, ByVal vobjTargetControl As clsControl) As clsBlockCtrl
            For Each objBlock As clsBlockCtrl In vaobjSearchBlock
                If objBlock Is Nothing Then Continue For
                Select Case objBlock.penumBlockType
                    Case clsDefinition.enumBlockType.DetailBlock, clsDefinition.enumBlockType.MultiLineBlock
                        If objBlock.GetControls.Where(Function(p) p Is vobjTargetControl).Any Then
                            Return objBlock
                        End If
                End Select
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Same search as the control overload, but the item instance is matched against each
        ''' block's GetItems.
        ''' </summary>
        Public Shared Function GetParentBlock(ByVal vaobjSearchBlock() As clsBlockCtrl, ByVal vobjTargetItem As clsItemBase) As clsBlockCtrl
            For Each objBlock As clsBlockCtrl In vaobjSearchBlock
                If objBlock Is Nothing Then Continue For
                Select Case objBlock.penumBlockType
                    Case clsDefinition.enumBlockType.DetailBlock, clsDefinition.enumBlockType.MultiLineBlock
                        If objBlock.GetItems.Where(Function(p) p Is vobjTargetItem).Any Then
                            Return objBlock
                        End If
                End Select
            Next
            Return Nothing
        End Function
        Public Shared Function GetParentBlock(ByVal vaobjSearchBlock() As clsBlockCtrl, ByVal vobjTargetLine As clsLineCtrlBase) As clsBlockCtrl
            For Each objBlock As clsBlockCtrl In vaobjSearchBlock
                If objBlock Is Nothing Then Continue For
                Select Case objBlock.penumBlockType
                    Case clsDefinition.enumBlockType.DetailBlock, clsDefinition.enumBlockType.MultiLineBlock
                        ' GetLines can return Nothing, so an empty array is put in its place
                        ' before the LINQ search.
                        If If(objBlock.GetLines, New clsLineCtrlBase() {}).Where(Function(p) p Is vobjTargetLine).Any Then
                            Return objBlock
                        End If
                End Select
            Next
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' Style settings for a label block, shown in a property grid under the ラベルブロック category.
    ''' Border thickness and border kind are stored as CSS-style keywords and shown as Japanese
    ''' labels.
    ''' </summary>
    <Serializable()> _
    <XmlRoot("clsStyleBlockLabel")> _
    <TypeConverter(GetType(PropertyDisplayConverter))> _
    Public Class clsStyleBlockLabel
        Private _pstrLblBorderThickness As String
        Private _pstrLblBorderKind As String
        <Xml.Serialization.XmlElement("pstrLblBorderColor")> <PropertyDisplayName("枠線の色")> <Category("ラベルブロック")> Public Property pstrLblBorderColor() As String
        ''' <summary>
        ''' With blnMakeStyle True the getter returns the stored keyword; otherwise it maps the
        ''' keyword to a display label, so a stored "medium" reads as "中". A stored value outside
        ''' the three keywords, including Nothing, yields Nothing.
        ''' </summary>
        <Xml.Serialization.XmlElement("pstrLblBorderThickness")> <PropertyDisplayName("枠線の太さ")> <Category("ラベルブロック")> Public Property pstrLblBorderThickness(Optional ByVal blnMakeStyle As Boolean = False) As String
            Get
                If blnMakeStyle Then
                    Return _pstrLblBorderThickness
                Else
                    If _pstrLblBorderThickness = "thin" Then
                        Return "細"
                    ElseIf _pstrLblBorderThickness = "medium" Then
                        Return "中"
                    ElseIf _pstrLblBorderThickness = "thick" Then
                        Return "太"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' The setter accepts only the display labels. A keyword such as "thick", or any
                ' other text, is ignored and the previous value is kept. Setting "太" stores
                ' "thick".
                If Value = "太" Then
                    _pstrLblBorderThickness = "thick"
                ElseIf Value = "中" Then
                    _pstrLblBorderThickness = "medium"
                ElseIf Value = "細" Then
                    _pstrLblBorderThickness = "thin"
                End If
            End Set
        End Property
        ''' <summary>
        ''' Uses the same two-way mapping as the thickness property, over nine border styles. For
        ''' example, a stored "groove" reads as "凹線", and setting "凹線（立体）" stores "inset".
        ''' </summary>
        <System.Xml.Serialization.XmlElement("pstrLblBorderKind")> <PropertyDisplayName("枠線の種類")> <Category("ラベルブロック")> Public Property pstrLblBorderKind(Optional ByVal blnMakeStyle As Boolean = False) As String
            Get
                If blnMakeStyle Then
                    Return _pstrLblBorderKind
                Else
                    If _pstrLblBorderKind = "none" Then
                        Return "なし"
                    ElseIf _pstrLblBorderKind = "solid" Then
                        Return "1本線"
                    ElseIf _pstrLblBorderKind = "double" Then
                        Return "2本線"
                    ElseIf _pstrLblBorderKind = "dashed" Then
                        Return "破線"
                    ElseIf _pstrLblBorderKind = "dotted" Then
                        Return "点線"
                    ElseIf _pstrLblBorderKind = "inset" Then
                        Return "凹線（立体）"
                    ElseIf _pstrLblBorderKind = "outset" Then
                        Return "凸線（立体）"
                    ElseIf _pstrLblBorderKind = "groove" Then
                        Return "凹線"
                    ElseIf _pstrLblBorderKind = "ridge" Then
                        Return "凸線"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' Only the nine display labels are accepted; any other value leaves the stored
                ' keyword unchanged.
                If Value = "なし" Then
                    _pstrLblBorderKind = "none"
                ElseIf Value = "1本線" Then
                    _pstrLblBorderKind = "solid"
                ElseIf Value = "2本線" Then
                    _pstrLblBorderKind = "double"
                ElseIf Value = "破線" Then
                    _pstrLblBorderKind = "dashed"
                ElseIf Value = "点線" Then
                    _pstrLblBorderKind = "dotted"
                ElseIf Value = "凹線（立体）" Then
                    _pstrLblBorderKind = "inset"
                ElseIf Value = "凸線（立体）" Then
                    _pstrLblBorderKind = "outset"
                ElseIf Value = "凹線" Then
                    _pstrLblBorderKind = "groove"
                ElseIf Value = "凸線" Then
                    _pstrLblBorderKind = "ridge"
                End If
            End Set
        End Property
        <System.Xml.Serialization.XmlElement("pstrLblBgColor")> <PropertyDisplayName("背景色")> <Category("ラベルブロック")> Public Property pstrLblBgColor() As String
        <System.Xml.Serialization.XmlElement("pstrLblFontSize")> <PropertyDisplayName("文字サイズ")> <Category("ラベルブロック")> Public Property pstrLblFontSize() As String
        <System.Xml.Serialization.XmlElement("pstrLblFontColor")> <PropertyDisplayName("文字色")> <Category("ラベルブロック")> Public Property pstrLblFontColor() As String
        <System.Xml.Serialization.XmlElement("pstrLblFontDecoration")> <PropertyDisplayName("文字装飾")> <Category("ラベルブロック")> Public Property pstrLblFontDecoration() As String
        <System.Xml.Serialization.XmlElement("pstrLblFontFace")> <PropertyDisplayName("使用するフォント")> <Category("ラベルブロック")> Public Property pstrLblFontFace() As String
        <System.Xml.Serialization.XmlElement("pstrLblAlign")> <PropertyDisplayName("文字寄せ")> <Category("ラベルブロック")> Public Property pstrLblAlign() As String
        <System.Xml.Serialization.XmlElement("pblnLblLinkable")> <PropertyDisplayName("URLリンク有無")> <Category("ラベルブロック")> Public Property pblnLblLinkable() As Boolean
        ''' <summary>
        ''' The URL is stored independently of pblnLblLinkable; nothing in this class clears it when
        ''' linking is turned off.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("pstrLblLinkURL")> <PropertyDisplayName("リンク先URL")> <Category("ラベルブロック")> Public Property pstrLblLinkURL() As String
        ''' <summary>インスタンス化</summary>
        Public Function Clone() As clsStyleBlockLabel
            Dim serializer As clsSerializer = New clsSerializer
            Dim objMstream As IO.MemoryStream
            ' Copies through SerializeLabel and DeSerializeLabel, the label counterpart of the
            ' stream round trip in clsBlockCtrl.Clone.
            objMstream = AdvFormEditor.Logic.FormCommon.clsSerializer.SerializeLabel(Me)
            Return AdvFormEditor.Logic.FormCommon.clsSerializer.DeSerializeLabel(objMstream)
        End Function
    End Class
End Namespace
