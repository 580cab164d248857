' Defines the line layer of a detail block. The abstract base keeps an item array whose slot 0
' holds a dummy placeholder and whose real items start at index 1. The subclasses are a column
' line, a dummy line and a multi-line row. The base reads its line type from the runtime class
' name. GetItems and GetControls flatten the array while skipping Nothing and dummy entries. The
' shared GetParentLine overloads first use clsBlockCtrl.GetParentBlock to find the block, then
' search that block's lines for the exact control or item instance. Multi-line rows render HTML by
' delegating to each clsMultiLine item. Clones are made by a serializer round trip.
Option Explicit On

Imports System.Text
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Block

Namespace Entity.Line

    ''' <summary>
    ''' 明細の列を示すクラス
    ''' </summary>
    <Serializable()> _
    <Xml.Serialization.XmlRoot("clsColumnCtrl")> _
    <ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
    Public Class clsColumnCtrl

        Inherits clsLineCtrlBase

        ''' <summary>
        ''' Name shown in the property grid; the constructor below does not set it.
        ''' </summary>
        Private _pstrName As String

        Private _pshtType As Short

        <Xml.Serialization.XmlElement("pstrName")> _
        <ComponentModel.Category("列")> _
        <Logic.FormControl.PropertyDisplayName("列名")> _
        Public Property pstrName() As String
            Get
                Return _pstrName
            End Get
            Set(ByVal value As String)
                _pstrName = value
            End Set
        End Property

        <Logic.FormControl.PropertyDisplayName("列の種類")> _
        <ComponentModel.Category("列")> _
        <Xml.Serialization.XmlElement("pshtType")> _
        Public Property pshtType() As Short
            Get
                Return _pshtType
            End Get
            Set(ByVal value As Short)
                _pshtType = value
            End Set
        End Property

        Public Sub New()
        End Sub

        Public Sub New(ByVal vstrName As String, _
                        ByVal vshtType As Short)

            ' Only the type is stored here. vstrName goes into the new clsColumn, not into
            ' pstrName. Assigning pobjColumn also creates the item array and its dummy slot 0. A
            ' type matching neither test leaves the item array Nothing.
            Me._pshtType = vshtType
            If vshtType = clsDefinition.enumLineType.DetailColumn Then
                pobjColumn = New clsColumn(vstrName)
            ElseIf vshtType = basAdvEditCommon.enumControlType.DummyControl Then
                pobjColumn = New clsItemDummy()
            End If

        End Sub

    End Class

    ''' <summary>
    ''' ライン単位<br/>
    ''' 明細のライン情報を保持する
    ''' </summary>
    <Serializable()> _
    <Xml.Serialization.XmlRoot("clsLineCtrl")> _
    <ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
    Public Class clsLineCtrl
        Inherits clsLineCtrlBase

        Private _pstrName As String

        Private _pshtType As Short

        ''' <summary>
        ''' Untyped holder, so any object can be assigned to it.
        ''' </summary>
        Private _pobjLine As Object

        <Xml.Serialization.XmlElement("pstrName")> _
        <ComponentModel.Category("行")> _
        <Logic.FormControl.PropertyDisplayName("行名")> _
        Public Property pstrName() As String
            Get
                Return _pstrName
            End Get
            Set(ByVal value As String)
                _pstrName = value
            End Set
        End Property

        <Logic.FormControl.PropertyDisplayName("行の種類")> _
        <ComponentModel.Category("行")> _
        <Xml.Serialization.XmlElement("pshtType")> _
        Public Property pshtType() As Short
            Get
                Return _pshtType
            End Get
            Set(ByVal value As Short)
                _pshtType = value
            End Set
        End Property

        <Xml.Serialization.XmlElement("pobjLine")> _
        <Logic.FormControl.PropertyDisplayName("行オブジェクト")> _
        <ComponentModel.Category("行")> _
        Public Property pobjLine() As Object
            Get
                Return _pobjLine
            End Get
            Set(ByVal value As Object)
                _pobjLine = value
            End Set
        End Property

        ''' <summary>
        ''' クローンオブジェクトを作成します。
        ''' </summary>
        ''' <returns>クローン</returns>
        Public Function Clone() As clsLineCtrl

            Dim objSerialize As New Logic.FormCommon.clsSerializer
            ' The copy comes from writing the line to a memory stream with SerializeLine and
            ' reading it back with DeSerializeLine.
            Dim ms As System.IO.MemoryStream = Logic.FormCommon.clsSerializer.SerializeLine(Me)
            Return Logic.FormCommon.clsSerializer.DeSerializeLine(ms)

        End Function

        Public Sub New()
        End Sub

        Public Sub New(ByVal vstrName As String, _
                        ByVal vshtType As Short)

            ' Only the type is kept; pstrName stays unset until it is assigned.
            Me._pshtType = vshtType

        End Sub

    End Class

    ''' <summary>
    ''' ライン単位<br/>
    ''' 明細のライン情報を保持する
    ''' </summary>
    <Serializable()> _
    <Xml.Serialization.XmlInclude(GetType(clsLineCtrlDummy))> _
    <Xml.Serialization.XmlInclude(GetType(clsColumnCtrl))> _
    <Xml.Serialization.XmlInclude(GetType(clsMultiLineCtrl))> _
    Public MustInherit Class clsLineCtrlBase


        ''' <summary>項目</summary>
        Private _pobjItem() As clsItemBase

        Public Sub New()

        End Sub

        ''' <summary>行のタイプ</summary>
        Public ReadOnly Property penumLineType() As clsDefinition.enumLineType
            Get
                ' Left at the enumeration's default value. It is returned for any class not
                ' matched below, clsLineCtrl included.
                Dim registeredType As clsDefinition.enumLineType
                Dim strType As String = Me.GetType().Name

                ' Matching is by exact class name, so a class derived from one of these three also
                ' falls through to the default.
                Select Case strType

                    Case GetType(clsLineCtrlDummy).Name
                        Return clsDefinition.enumLineType.DummyLine

                    Case GetType(clsMultiLineCtrl).Name
                        Return clsDefinition.enumLineType.MultiLine

                    Case GetType(clsColumnCtrl).Name
                        Return clsDefinition.enumLineType.DetailColumn

                End Select

                Return registeredType

            End Get
        End Property

        ''' <summary>項目のコントロールエリア</summary>
        <Xml.Serialization.XmlIgnore()> _
        Public Property pobjColumn() As clsItemBase
            Get
                ' This reads slot 1 directly, so reading it before any item is set throws, because
                ' the array is still Nothing.
                Return _pobjItem(1)
            End Get
            Set(ByVal value As clsItemBase)

                ' On first assignment, a two-slot array (indices 0 and 1) is created with a dummy
                ' at 0. An existing array is kept as it is, so on a longer array only slot 1 is
                ' replaced.
                If _pobjItem Is Nothing Then
                    ReDim _pobjItem(1)
                    _pobjItem(0) = New clsItemDummy
                End If

                _pobjItem(1) = value
            End Set
        End Property

        ''' <summary>
        ''' These entries name the concrete item types the XML serializer may meet inside the array.
        ''' </summary>
        <Xml.Serialization.XmlArrayItem(GetType(clsItemDummy))> _
        <Xml.Serialization.XmlArrayItem(GetType(clsColumn))> _
        <Xml.Serialization.XmlArrayItem(GetType(clsMultiLine))> _
        Public Property pobjItem() As clsItemBase()
            Get
                Return _pobjItem
            End Get
            Set(ByVal value As clsItemBase())
                _pobjItem = value
            End Set
        End Property

        Public Function Clone(Of T)() As T

            Dim objSerialize As New Logic.FormCommon.clsSerializer
            ' The object is written as the base type and read back as T, so T must fit the object
            ' actually stored, for example Clone(Of clsColumnCtrl) on a column line.
            Dim ms As System.IO.MemoryStream = Logic.FormCommon.clsSerializer.SerializeObject(Of clsLineCtrlBase)(Me)
            Return Logic.FormCommon.clsSerializer.DeSerializeObject(Of T)(ms)

        End Function

        ''' <summary>
        ''' コントロール取得関数
        ''' </summary>
        ''' <returns>全てのコントロール配列</returns>
        Public Function GetControls() As clsControl()

            Dim aobjControls() As clsControl
            Dim objItem As clsItemBase
            Dim objCtrl As clsControl

            ' For Each over a Nothing item array throws, so the line must have items before this
            ' is called.
            For Each objItem In pobjItem

                If objItem IsNot Nothing Then
                    ' Items are skipped by their penumType, which is compared with the line-type
                    ' DummyLine value.
                    If objItem.penumType <> clsDefinition.enumLineType.DummyLine Then

                        For Each objCtrl In objItem.pobjControl
                            If objCtrl IsNot Nothing Then
                                If objCtrl.pshtType <> basAdvEditCommon.enumControlType.DummyControl Then

                                    ' Controls accumulate through mArrayAdd, starting from an
                                    ' unassigned array. If no control qualifies, the function
                                    ' returns Nothing instead of an empty array.
                                    afCommon.AdvCommonFunction.mArrayAdd(aobjControls, objCtrl)

                                End If
                            End If
                        Next
                    End If
                End If
            Next

            Return aobjControls

        End Function

        ''' <summary>
        ''' 項目取得関数
        ''' </summary>
        ''' <returns>全ての項目配列</returns>
        Public Function GetItems() As clsItemBase()

            Dim aobjItems() As clsItemBase
            Dim objItem As clsItemBase

            For Each objItem In pobjItem

                If objItem IsNot Nothing _
                AndAlso objItem.penumType <> clsDefinition.enumLineType.DummyLine Then

                    ' As in GetControls, the result stays Nothing when no item qualifies.
                    afCommon.AdvCommonFunction.mArrayAdd(aobjItems, objItem)

                End If

            Next

            Return aobjItems

        End Function

        Public Shared Function GetParentLine(ByVal vaobjSearchBlock() As clsBlockCtrl, _
                          ByVal vobjTargetControl As clsControl) As clsLineCtrlBase
            Dim objLine As clsLineCtrlBase
            Dim aobjItems() As clsItemBase
            Dim objItem As clsItemBase

            ' The block lookup must find a block; a Nothing result makes the loop below throw.
            Dim objParent As clsBlockCtrl = clsBlockCtrl.GetParentBlock(vaobjSearchBlock, vobjTargetControl)

            For Each objLine In objParent.pobjBlock.pobjLine
                If objLine IsNot Nothing Then
                    ' Only multi-line and column lines are searched. Dummy lines are skipped, and
                    ' so is clsLineCtrl, which reports the default type.
                    Select Case objLine.penumLineType
                        Case clsDefinition.enumLineType.MultiLine, clsDefinition.enumLineType.DetailColumn

                            aobjItems = objLine.GetItems
                            If aobjItems IsNot Nothing Then
                                For Each objItem In aobjItems
                                    '見つかったら終了
                                    If objItem.pobjControl.Where(Function(ctrl) ctrl Is vobjTargetControl).Any Then
                                        Return objLine
                                    End If
                                Next
                            End If
                    End Select

                End If
            Next


            ' Nothing is returned when no line in the parent block holds the control.
            Return Nothing
        End Function

        Public Shared Function GetParentLine(ByVal vaobjSearchBlock() As clsBlockCtrl, _
                          ByVal vobjTargetItem As clsItemBase) As clsLineCtrlBase
            Dim objLine As clsLineCtrlBase

            Dim objParent As clsBlockCtrl = clsBlockCtrl.GetParentBlock(vaobjSearchBlock, vobjTargetItem)

            For Each objLine In objParent.pobjBlock.pobjLine
                If objLine IsNot Nothing Then
                    Select Case objLine.penumLineType
                        Case clsDefinition.enumLineType.MultiLine, clsDefinition.enumLineType.DetailColumn

                            ' GetItems runs twice here, building the filtered array each time. The
                            ' match is again by instance.
                            If objLine.GetItems IsNot Nothing AndAlso objLine.GetItems.Where(Function(item) item Is vobjTargetItem).Any Then
                                Return objLine
                            End If
                    End Select
                End If
            Next
            Return Nothing
        End Function

    End Class


    ''' <summary>ダミーのブロッククラス</summary>
    <Serializable()> _
    Public Class clsLineCtrlDummy
        Inherits clsLineCtrlBase

        ''' <summary>ダミーの明細を作成する</summary>
        Public Sub New()
            MyBase.New()

            'ダミー行生成
            Dim objItems(1) As clsItemBase

            ' Two slots are created: slot 0 gets a dummy and slot 1 stays Nothing. GetItems and
            ' GetControls skip Nothing, so this line yields no items.
            pobjItem = objItems
            pobjItem(0) = New clsItemDummy

        End Sub

    End Class

    ''' <summary>複数行項目クラス</summary>
    <Serializable()> _
    <Xml.Serialization.XmlRoot("clsMultiLineCtrl")> _
    <ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
    Public Class clsMultiLineCtrl
        Inherits clsLineCtrlBase

#Region " HTML作成関連 "

        Public ReadOnly Property GetHTMLLayoutLine( _
                    ByVal vstrTab As String, _
                    ByVal vblnPreview As Boolean) As String

            Get
                Dim sbHTML As New StringBuilder
                Dim intChIndex As Integer
                Dim objItemBase As clsMultiLine

                ' The loop starts at 1 to skip the slot 0 placeholder, and it skips items of any
                ' other type. Each item is indented one tab deeper than the line. A Nothing array
                ' makes UBound throw.
                For intChIndex = 1 To UBound(pobjItem)
                    If pobjItem(intChIndex).penumType = clsDefinition.enumLineType.MultiLine Then
                        objItemBase = CType(pobjItem(intChIndex), clsMultiLine)

                        sbHTML.Append(objItemBase.GetHTMLLayoutItem(vstrTab & vbTab, vblnPreview))
                    End If
                Next intChIndex

                Return sbHTML.ToString

            End Get

        End Property

        Public ReadOnly Property GetHTMLPrintLayoutLine( _
                    ByVal vstrTab As String, _
                    ByVal vblnPreview As Boolean, _
                    ByVal vaintTitleWidth() As Short, _
                    ByVal vintMaxItem As Integer) As String

            Get
                ' No markup is produced for print layouts.
                Dim sbHTML As New StringBuilder

                Return sbHTML.ToString

            End Get

        End Property

        Public ReadOnly Property GetHTMLPdfLayoutLine( _
                    ByVal vstrTab As String, _
                    ByVal vblnPreview As Boolean, _
                    ByVal vintMaxItem As Integer) As String

            Get
                ' No markup is produced for PDF layouts.
                Dim sbHTML As New StringBuilder

                Return sbHTML.ToString

            End Get

        End Property

#End Region

        ''' <summary>空の複数行項目を作成する</summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal vstrName As String, _
                    ByVal vshtType As clsDefinition.enumLineType, _
                    ByVal vshtItem As Short)

            Dim intIndex As Integer

            ' ReDim to vshtItem gives vshtItem + 1 slots. For example, 3 gives indices 0 to 3,
            ' filled with three items at 1 to 3 that all share vstrName. Any line type other than
            ' the two tested leaves slots 1 and up as Nothing.
            ReDim Me.pobjItem(vshtItem)
            For intIndex = 1 To vshtItem

                If vshtType = clsDefinition.enumLineType.MultiLine Then
                    Me.pobjItem(intIndex) = New clsMultiLine(vstrName)
                ElseIf vshtType = clsDefinition.enumLineType.DummyLine Then
                    Me.pobjItem(intIndex) = New clsItemDummy
                End If

            Next intIndex

            ' Slot 0 is set last, for every type. With vshtItem 0, the line holds only this dummy.
            pobjItem(0) = New clsItemDummy

        End Sub

    End Class

End Namespace
